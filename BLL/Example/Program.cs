// The business layer's example: what a site page does, on a new SQLite file made from the schema.
using System;
using System.Configuration;
using System.Data;
using System.Data.Common;
using System.IO;
using BLL;
using Solverio;

class Program
{
    static void Main()
    {
        // Deletes the SQLite file named by the "Solverio" connection string and rebuilds it from
        // schema.sql beside the executable, so each run starts empty.
        DbConnectionStringBuilder database = new DbConnectionStringBuilder();
        database.ConnectionString = ConfigurationManager.ConnectionStrings["Solverio"].ConnectionString;
        File.Delete((string)database["Data Source"]);
        NDDBAccess.ExecuteNonQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")));

        WebInfoCategoryRule categories = new WebInfoCategoryRule();
        WebInfoCategoryEntity news = new WebInfoCategoryEntity { InfoCategoryName = "文化动态" };
        categories.Add(news);
        // The child needs the parent's InfoCategoryID, which is read after Add, so the parent must
        // be added first.
        WebInfoCategoryEntity local = new WebInfoCategoryEntity { InfoCategoryName = "本地动态", ParentInfoCategoryID = news.InfoCategoryID };
        categories.Add(local);

        WebInfoRule articles = new WebInfoRule();
        string[] titles = { "文化节开幕", "图书馆新馆<br/>开放", "非遗展演", "文化讲座预告" };
        for (int i = 0; i < titles.Length; i++)
        {
            articles.Add(new WebInfoEntity
            {
                Title = titles[i],
                InfoCategoryID = i % 2 == 0 ? news.InfoCategoryID : local.InfoCategoryID,
                Publisher = "编辑部",
                AddDate = DateTime.Now.AddDays(-i),
                PubDate = DateTime.Now.AddDays(-i),
                Status = i == 3 ? 1 : 2
            });
        }

        WebInfoQuery query = new WebInfoQuery();
        // Each block prints the rows of one query, from the category list through search to the
        // last week's statistics.
        Print("Category list with children, page 1 (GetInfoLinkXB)", query.GetInfoLinkXB(news.InfoCategoryID, 1, 10).Tables[1]);
        Print("Home-page block, top 2 (GetTopInfo)", query.GetTopInfo(news.InfoCategoryID, 2));
        Print("Search for 文化 (GetInfoSearch)", query.GetInfoSearch("文化", "", "", "", "", "", 1, 10).Tables[1]);
        Print("Statistics by category, last 7 days (CountByColumn)", query.CountByColumn(DateTime.Today.AddDays(-7).ToString("yyyy-MM-dd"), DateTime.Today.ToString("yyyy-MM-dd")));
    }

    static void Print(string title, DataTable dt)
    {
        Console.WriteLine(title);
        foreach (DataRow dr in dt.Rows)
        {
            // Each row prints indented, with its values joined by " | ".
            Console.WriteLine("  " + string.Join(" | ", dr.ItemArray));
        }
    }
}
