/*
 * Resolves categories by name and walks the category tree downward, skipping rows with IsDeleted
 * set in each query. GetCategoryAndChildID chains the other two methods: a name lookup, then the
 * descendant walk, joined into one comma-separated ID string.
 */
using System.Data;
using Solverio;

namespace BLL
{
    /// <summary>
    /// 栏目查询
    /// </summary>
    public class WebInfoCategoryQuery
    {
        /// <summary>
        /// 所有子栏目（任意层级，不含本身）
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <returns>InfoCategoryID 列</returns>
        public DataTable GetInfoCategoryOfChildren(long InfoCategoryID)
        {
            // Finds the children of one parent only; the loop below reuses this query for every
            // row found.
            string sqlstr = "SELECT InfoCategoryID FROM UT_Info_WebInfoCategory WHERE IsDeleted = 0 AND ParentInfoCategoryID = @p0";
            DataTable dt = NDDBAccess.Fill(sqlstr, InfoCategoryID);
            // Rows merged in are visited in turn, so each level's children are added below it.
            for (int i = 0; i < dt.Rows.Count; i++)
            {
                // For a → b → c, the first fill returns b, row 0 merges in c, and row 1 finds
                // nothing, giving b, c. With no children the loop never runs and the table stays
                // empty.
                dt.Merge(NDDBAccess.Fill(sqlstr, NDConvert.ToInt64(dt.Rows[i]["InfoCategoryID"].ToString())));
            }
            return dt;
        }

        /// <summary>
        /// 按名称查找栏目ID，没有时为 0
        /// </summary>
        public static long GetCategoryID(string InfoCategoryName)
        {
            DataTable dt = NDDBAccess.Fill("SELECT InfoCategoryID FROM UT_Info_WebInfoCategory WHERE IsDeleted = 0 AND InfoCategoryName = @p0", InfoCategoryName);
            if (dt.Rows.Count == 0)
            {
                return 0;
            }
            // With duplicate names, the first row's ID is used.
            return NDConvert.ToInt64(dt.Rows[0]["InfoCategoryID"].ToString());
        }

        /// <summary>
        /// 栏目及其所有子栏目的ID，以逗号分隔；没有该栏目时为 "0"
        /// </summary>
        public static string GetCategoryAndChildID(string InfoCategoryName)
        {
            long InfoCategoryID = GetCategoryID(InfoCategoryName);
            string InfoCategoryIDS = InfoCategoryID.ToString();
            if (InfoCategoryID != 0)
            {
                foreach (DataRow dr in new WebInfoCategoryQuery().GetInfoCategoryOfChildren(InfoCategoryID).Rows)
                {
                    // For category 1 with child 2 and grandchild 3, the result is "1,2,3".
                    InfoCategoryIDS += "," + dr["InfoCategoryID"].ToString();
                }
            }
            return InfoCategoryIDS;
        }
    }
}
