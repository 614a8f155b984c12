// Stand-in for the data framework's entity base (BaseEntity): SelectByPKeys loads the row whose
// primary key the entity holds into its column properties.
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;

namespace Solverio
{
    public class BaseEntity
    {
        protected void SelectByPKeys()
        {
            List<object> values = new List<object>();
            string sql = "SELECT * FROM " + NDEntityCtl.Table(this) + NDEntityCtl.KeyFilter(this, values);
            DataTable dt = NDDBAccess.Fill(sql, values.ToArray());
            if (dt.Rows.Count == 0)
            {
                return;
            }
            foreach (PropertyInfo p in NDEntityCtl.Columns(this))
            {
                object value = dt.Rows[0][NDEntityCtl.Mark<ColumnNameAttribute>(p).Name];
                if (value != DBNull.Value)
                {
                    p.SetValue(this, Convert.ChangeType(value, p.PropertyType), null);
                }
            }
        }
    }
}
