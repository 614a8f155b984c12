// Stand-in for the data framework's database access (NDDBAccess): runs SQL on the SQLite file that
// the connection string "Solverio" of the application's config file names, through Mono.Data.Sqlite.
using System.Configuration;
using System.Data;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Solverio
{
    public static class NDDBAccess
    {
        /// <summary>
        /// Runs a query; values bind in order to the parameters @p0, @p1, ...
        /// </summary>
        public static DataTable Fill(string sql, params object[] values)
        {
            using (SqliteConnection conn = Open())
            using (SqliteCommand cmd = Command(conn, sql, values))
            {
                DataTable dt = new DataTable();
                new SqliteDataAdapter(cmd).Fill(dt);
                return dt;
            }
        }

        public static int ExecuteNonQuery(string sql, params object[] values)
        {
            using (SqliteConnection conn = Open())
            using (SqliteCommand cmd = Command(conn, sql, values))
            {
                return cmd.ExecuteNonQuery();
            }
        }

        internal static SqliteConnection Open()
        {
            SqliteConnection conn = new SqliteConnection(ConfigurationManager.ConnectionStrings["Solverio"].ConnectionString);
            conn.Open();
            return conn;
        }

        internal static SqliteCommand Command(SqliteConnection conn, string sql, object[] values)
        {
            SqliteCommand cmd = new SqliteCommand(ToSqlite(sql), conn);
            for (int i = 0; i < values.Length; i++)
            {
                cmd.Parameters.AddWithValue("@p" + i, values[i]);
            }
            return cmd;
        }

        /// <summary>
        /// Rewrites the SQL Server forms that SQLite lacks: SELECT TOP n, DATEDIFF(day, a, b) and
        /// DELETE without FROM.
        /// </summary>
        private static string ToSqlite(string sql)
        {
            Match top = Regex.Match(sql, @"^\s*SELECT\s+TOP\s+(\d+)\s+(.*?)\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (top.Success)
            {
                sql = "SELECT " + top.Groups[2].Value + " LIMIT " + top.Groups[1].Value;
            }
            string arg = @"('(?:[^']|'')*'|[\w.]+)";
            sql = Regex.Replace(sql, @"DATEDIFF\s*\(\s*day\s*,\s*" + arg + @"\s*,\s*" + arg + @"\s*\)",
                "CAST(julianday(date($2)) - julianday(date($1)) AS INTEGER)", RegexOptions.IgnoreCase);
            return Regex.Replace(sql, @"^\s*DELETE\s+(?!FROM\b)", "DELETE FROM ", RegexOptions.IgnoreCase);
        }
    }
}
