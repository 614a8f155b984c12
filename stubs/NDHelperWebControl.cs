// Stand-in for the data framework's pager (NDHelperWebControl.GetDataByPagerSP): Tables[0] holds one
// row with the record count, Tables[1] the rows of page pageIndex (the first is 1) in the SQL's order.
using System.Data;

namespace Solverio.Helper
{
    public static class NDHelperWebControl
    {
        public static DataSet GetDataByPagerSP(string sql, int pageIndex, int pageSize, string unused1, string unused2)
        {
            DataSet ds = new DataSet();
            ds.Tables.Add(NDDBAccess.Fill("SELECT COUNT(*) AS RecordCount FROM (" + sql + ")"));
            ds.Tables.Add(NDDBAccess.Fill(sql + " LIMIT @p0 OFFSET @p1", pageSize, (pageIndex - 1) * pageSize));
            return ds;
        }
    }
}
