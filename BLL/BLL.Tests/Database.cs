/*
 * Gives every test class a database rebuilt from schema.sql, plus helpers that insert categories
 * and articles through the business rules. xUnit builds a new test-class instance for each test,
 * so the constructor runs before every test. Parallel runs are switched off because all tests
 * share the one database file named in the "Solverio" connection string.
 */
using System;
using System.Configuration;
using System.Data.Common;
using System.IO;
using BLL;
using Solverio;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BLL.Tests
{
    /// <summary>
    /// Each test starts on a new SQLite file made from the schema.
    /// </summary>
    public abstract class Database
    {
        /// <summary>
        /// Read once per run, so Article and Day work from the same day even if a run crosses
        /// midnight.
        /// </summary>
        protected static readonly DateTime Today = DateTime.Today;

        protected Database()
        {
            DbConnectionStringBuilder database = new DbConnectionStringBuilder();
            database.ConnectionString = ConfigurationManager.ConnectionStrings["Solverio"].ConnectionString;
            File.Delete((string)database["Data Source"]);
            // The path climbs four directories from the build output to reach the schema script.
            NDDBAccess.ExecuteNonQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../schema.sql")));
        }

        protected static long Category(string name, long parent = 0)
        {
            WebInfoCategoryEntity entity = new WebInfoCategoryEntity { InfoCategoryName = name, ParentInfoCategoryID = parent };
            new WebInfoCategoryRule().Add(entity);
            return entity.InfoCategoryID;
        }

        /// <summary>
        /// AddDate falls at 23:00 and PubDate at noon of the chosen day, so a date range only finds
        /// the article if it covers its end day wholly.
        /// </summary>
        protected static long Article(string title, long category, int status = 2, int daysAgo = 0, int isTop = 0, long publishID = 1)
        {
            WebInfoEntity entity = new WebInfoEntity
            {
                Title = title, InfoCategoryID = category, Status = status, IsTop = isTop, PublishID = publishID,
                AddDate = Today.AddDays(-daysAgo).AddHours(23), PubDate = Today.AddDays(-daysAgo).AddHours(12)
            };
            new WebInfoRule().Add(entity);
            return entity.InfoID;
        }

        protected static string Day(int daysAgo)
        {
            return Today.AddDays(-daysAgo).ToString("yyyy-MM-dd");
        }
    }
}
