// Stand-in for the data framework's entity control (NDEntityCtl): inserts, updates and deletes an
// entity's row, found through its TableName, ColumnName, ColumnPrimaryKey and ColumnAutoIncrement marks.
using System;
using System.Collections.Generic;
using System.Reflection;
using Mono.Data.Sqlite;

namespace Solverio
{
    public static class NDEntityCtl
    {
        /// <summary>
        /// Leaves the auto-increment column out and sets its property to the new key afterwards.
        /// </summary>
        public static void Insert(BaseEntity entity)
        {
            List<string> names = new List<string>();
            List<string> marks = new List<string>();
            List<object> values = new List<object>();
            PropertyInfo auto = null;
            foreach (PropertyInfo p in Columns(entity))
            {
                ColumnAutoIncrementAttribute a = Mark<ColumnAutoIncrementAttribute>(p);
                if (a != null && a.Value)
                {
                    auto = p;
                    continue;
                }
                names.Add(Mark<ColumnNameAttribute>(p).Name);
                marks.Add("@p" + values.Count);
                values.Add(p.GetValue(entity, null));
            }
            string sql = "INSERT INTO " + Table(entity) + " (" + string.Join(", ", names) + ") VALUES (" + string.Join(", ", marks) + ")";
            using (SqliteConnection conn = NDDBAccess.Open())
            {
                using (SqliteCommand cmd = NDDBAccess.Command(conn, sql, values.ToArray()))
                {
                    cmd.ExecuteNonQuery();
                }
                if (auto != null)
                {
                    using (SqliteCommand cmd = NDDBAccess.Command(conn, "SELECT last_insert_rowid()", new object[0]))
                    {
                        auto.SetValue(entity, Convert.ChangeType(cmd.ExecuteScalar(), auto.PropertyType), null);
                    }
                }
            }
        }

        public static void Update(BaseEntity entity)
        {
            List<string> sets = new List<string>();
            List<object> values = new List<object>();
            foreach (PropertyInfo p in Columns(entity))
            {
                if (!IsKey(p))
                {
                    sets.Add(Mark<ColumnNameAttribute>(p).Name + " = @p" + values.Count);
                    values.Add(p.GetValue(entity, null));
                }
            }
            string sql = "UPDATE " + Table(entity) + " SET " + string.Join(", ", sets) + KeyFilter(entity, values);
            NDDBAccess.ExecuteNonQuery(sql, values.ToArray());
        }

        public static void Delete(BaseEntity entity)
        {
            List<object> values = new List<object>();
            string sql = "DELETE FROM " + Table(entity) + KeyFilter(entity, values);
            NDDBAccess.ExecuteNonQuery(sql, values.ToArray());
        }

        internal static string Table(BaseEntity entity)
        {
            return Mark<TableNameAttribute>(entity.GetType()).Name;
        }

        internal static List<PropertyInfo> Columns(BaseEntity entity)
        {
            List<PropertyInfo> columns = new List<PropertyInfo>();
            foreach (PropertyInfo p in entity.GetType().GetProperties())
            {
                if (Mark<ColumnNameAttribute>(p) != null)
                {
                    columns.Add(p);
                }
            }
            return columns;
        }

        /// <summary>
        /// " WHERE key = @pN AND ..." over the primary-key columns; their values are added to values.
        /// </summary>
        internal static string KeyFilter(BaseEntity entity, List<object> values)
        {
            List<string> keys = new List<string>();
            foreach (PropertyInfo p in Columns(entity))
            {
                if (IsKey(p))
                {
                    keys.Add(Mark<ColumnNameAttribute>(p).Name + " = @p" + values.Count);
                    values.Add(p.GetValue(entity, null));
                }
            }
            return " WHERE " + string.Join(" AND ", keys);
        }

        private static bool IsKey(PropertyInfo p)
        {
            ColumnPrimaryKeyAttribute key = Mark<ColumnPrimaryKeyAttribute>(p);
            return key != null && key.Value;
        }

        internal static T Mark<T>(MemberInfo member) where T : Attribute
        {
            return (T)Attribute.GetCustomAttribute(member, typeof(T));
        }
    }
}
