/*
 * Checks the article queries behind the site pages and the back office, seeding categories and
 * articles through the base helpers and comparing titles in row order. The paged queries return
 * the total count in Tables[0] and the page in Tables[1]. The expectations pin down which
 * statuses, categories, pinned flags and date ranges each list lets through, and the order it
 * sorts them in.
 */
using System.Data;
using System.Linq;
using Solverio;
using Xunit;

namespace BLL.Tests
{
    public class WebInfoQueryTests : Database
    {
        /// <summary>
        /// xUnit makes a new instance per test, so each test gets its own query object over the
        /// rebuilt database.
        /// </summary>
        private readonly WebInfoQuery query = new WebInfoQuery();

        private static string[] Titles(DataTable dt)
        {
            return dt.Rows.Cast<DataRow>().Select(r => r["Title"].ToString()).ToArray();
        }

        [Fact]
        public void Articles_AreAddedUpdatedListedAndDeleted()
        {
            WebInfoRule rule = new WebInfoRule();
            long c = Category("新闻");
            long a = Article("a", c), b = Article("b", c), d = Article("d", c);
            WebInfoEntity entity = new WebInfoEntity(a);
            entity.Title = "a2";
            rule.Update(entity);
            Assert.Equal(new[] { "a2", "b", "d" }, Titles(rule.GetAllData()));
            // Three articles in pages of two: the total is 3 and page 2 holds only d.
            DataSet page = rule.GetAllData(0, 2, 2);
            Assert.Equal("3", page.Tables[0].Rows[0][0].ToString());
            Assert.Equal(new[] { "d" }, Titles(page.Tables[1]));
            rule.Delete(new WebInfoEntity(b));
            rule.Delete(new[] { a });
            Assert.Equal(new[] { "d" }, Titles(rule.GetAllData()));
        }

        [Fact]
        public void BackOfficeLists_FilterByPublisherCategoryAndStatus()
        {
            long c = Category("新闻"), other = Category("公告");
            Article("mine", c, status: 1, publishID: 7);
            Article("theirs", c, status: 2, publishID: 8);
            Article("elsewhere", other, status: 2, publishID: 7);
            Article("saved", c, status: 5, publishID: 7);
            // Publisher 7 in category c leaves only "mine": "theirs" has another publisher,
            // "elsewhere" another category and "saved" status 5.
            Assert.Equal(new[] { "mine" }, Titles(query.GetInfo("", c, "", "", 0, -1, -1, 7, 1, 10).Tables[1]));
            Assert.Equal(new[] { "theirs" }, Titles(query.GetInfo("", c, 2, -1, 1, 10).Tables[1]));
            // A one-day range with no category leaves out only the status-5 article, and status 1
            // reads as 提交.
            DataTable all = query.GetInfo("", Day(0), Day(0), 0, 1, 10).Tables[1];
            Assert.Equal(new[] { "mine", "theirs", "elsewhere" }, Titles(all));
            Assert.Equal("提交", all.Rows[0]["StatusName"]);
        }

        [Fact]
        public void Filters_MinusOneAndZeroMeanAny()
        {
            long c = Category("新闻"), other = Category("公告");
            Article("top", c, isTop: 1);
            Article("plain", other, status: 1);
            // With 0 and -1, both articles come through. Setting the third argument to 1 keeps
            // only the status-1 article, setting the fourth to 1 keeps only the pinned one, and a
            // category ID keeps only that category's article.
            Assert.Equal(2, query.GetInfo("", 0, 0, -1, 1, 10).Tables[1].Rows.Count);
            Assert.Equal(new[] { "top" }, Titles(query.GetInfo("", 0, 0, 1, 1, 10).Tables[1]));
            Assert.Equal(new[] { "plain" }, Titles(query.GetInfo("", 0, 1, -1, 1, 10).Tables[1]));
            Assert.Equal(new[] { "plain" }, Titles(query.GetInfo("", other, 0, -1, 1, 10).Tables[1]));
            Assert.Equal(new[] { "plain" }, Titles(query.GetInfo("", 0, "", "", 0, 0, -1, 1, 1, 10).Tables[1]));
        }

        [Fact]
        public void DayRange_IncludesBothEndDaysWholly()
        {
            long c = Category("新闻");
            Article("today", c, daysAgo: 0);
            Article("yesterday", c, daysAgo: 1);
            Article("older", c, daysAgo: 3);
            // Yesterday to today finds two articles, two days ago to yesterday finds one, and two
            // days ago alone finds none; this only holds if both end days count whole.
            Assert.Equal(new[] { "today", "yesterday" }, Titles(query.GetInfo("", Day(1), Day(0), 0, 1, 10).Tables[1]));
            Assert.Equal(new[] { "yesterday" }, Titles(query.GetInfoSearch("", "", "", "", Day(2), Day(1), 1, 10).Tables[1]));
            Assert.Empty(query.GetInfo("", c, Day(2), Day(2), 0, -1, -1, 1, 1, 10).Tables[1].Rows);
        }

        [Fact]
        public void Search_LeavesOutMeetingNewsAndItsChildren()
        {
            // The meeting category and its descendants at any depth are left out of search, so
            // only two of the five 文化 titles come back.
            long meeting = Category("会务动态"), child = Category("年会", meeting), grandchild = Category("分会", child);
            Article("文化会务", meeting);
            Article("文化年会", child);
            Article("文化分会", grandchild);
            Article("文化新闻", Category("新闻"));
            Article("O'Brien 文化", Category("人物"));
            Assert.Equal(new[] { "文化新闻", "O'Brien 文化" }, Titles(query.GetInfoSearch("文化", "", "", "", "", "", 1, 10).Tables[1]));
            // A term holding an apostrophe must still match.
            Assert.Equal(new[] { "O'Brien 文化" }, Titles(query.GetInfoSearch("O'Brien", "", "", "", "", "", 1, 10).Tables[1]));
        }

        [Fact]
        public void CategoryLists_ArePagedAndCoverChildren()
        {
            long c = Category("新闻"), child = Category("本地", c), grandchild = Category("市区", child);
            Article("older", c, daysAgo: 2);
            Article("pinned<br>", c, daysAgo: 3, isTop: 1);
            Article("child", child, daysAgo: 1);
            Article("grandchild", grandchild);
            // Added without dates, "pic" keeps DateTime.MinValue and so sorts after the dated
            // rows.
            new WebInfoRule().Add(new WebInfoEntity { Title = "pic", InfoCategoryID = child, Status = 2, IsMiniature = 1 });
            // GetInfo counts only c's own two articles and puts the pinned one first with its <br>
            // removed. GetInfoLinkXB also takes child and grandchild rows and keeps the raw title.
            DataSet ds = query.GetInfo(c, 1, 1);
            Assert.Equal("2", ds.Tables[0].Rows[0][0].ToString());
            Assert.Equal(new[] { "pinned" }, Titles(ds.Tables[1]));
            Assert.Equal(new[] { "older" }, Titles(query.GetInfoLink(c, 2, 1).Tables[1]));
            Assert.Equal(new[] { "pinned<br>", "grandchild", "child", "older", "pic" }, Titles(query.GetInfoLinkXB(c, 1, 10).Tables[1]));
            // The picture list spans all categories and takes only the row with IsMiniature 1.
            Assert.Equal(new[] { "pic" }, Titles(query.GetInfoLinkPic(1, 10).Tables[1]));
            Assert.Equal(new[] { "older" }, Titles(query.GetInfoPublishOfDataSet(c, 2, 1).Tables[1]));
        }

        [Fact]
        public void Titles_AreCleanedOfEveryLineBreakForm()
        {
            long c = Category("新闻");
            Article("a<BR>b<Br />c<br  >d<bR/>e f", c);
            // Every case and spacing of <br> is removed, while ordinary spaces stay.
            Assert.Equal("abcde f", query.GetInfoPublish(c).Rows[0]["Title"]);
        }

        [Fact]
        public void HomePageBlocks_PickTheirArticles()
        {
            long c = Category("新闻"), child = Category("本地", c), economy = Category("《苏州民营经济》");
            Article("first", c, isTop: 1, daysAgo: 5);
            long second = Article("second", c, daysAgo: 1);
            Article("child", child);
            Article("economy", economy, daysAgo: 2);
            // Setting IsMiniature and IsGun on "second" puts it in both the picture news and
            // GetGDXW.
            WebInfoEntity pic = new WebInfoEntity(second);
            pic.IsMiniature = 1;
            pic.IsGun = 1;
            new WebInfoRule().Update(pic);
            Assert.Equal(new[] { "first" }, Titles(query.GetInfoPublish(c, 1)));
            Assert.Equal(new[] { "second" }, Titles(query.GetInfoPublish(c, 5, 1)));
            Assert.Equal(new[] { "first", "second" }, Titles(query.GetInfoPublish(c)));
            Assert.Equal(new[] { "second" }, Titles(query.GetPicNews()));
            Assert.Equal(new[] { "second" }, Titles(query.GetGDXW()));
            Assert.Equal(new[] { "child" }, Titles(query.GetGGL(child)));
            Assert.Equal(new[] { "economy" }, Titles(query.GetMYJJ()));
            // GetZJGX takes all four articles across categories strictly newest first, ignoring
            // the pinned flag. GetTopInfo keeps pinning and reaches into child categories.
            Assert.Equal(new[] { "child", "second", "economy", "first" }, Titles(query.GetZJGX()));
            Assert.Equal(new[] { "first", "child" }, Titles(query.GetTopInfo(c, 2)));
        }

        [Fact]
        public void Detail_FindsNeighboursCountAndFirst()
        {
            long c = Category("新闻"), empty = Category("空");
            long a = Article("a", c, isTop: 1, daysAgo: 3), b = Article("b", c, daysAgo: 1), d = Article("d", c, daysAgo: 2);
            Article("draft", c, status: 1);
            // The published list runs a (pinned), b, d, with the draft left out. Argument 1 gives
            // the next article and 0 the previous one, so a has no previous and d has no next.
            Assert.Equal(new[] { "b" }, Titles(query.GetInfoPublish(c, a, 1)));
            Assert.Equal(new[] { "a" }, Titles(query.GetInfoPublish(c, b, 0)));
            Assert.Empty(query.GetInfoPublish(c, a, 0).Rows);
            Assert.Empty(query.GetInfoPublish(c, d, 1).Rows);
            // The count and the first ID come from that same list: three rows, with a first.
            Assert.Equal(3, WebInfoQuery.GetInfoPublishNum(c));
            Assert.Equal(a, WebInfoQuery.GetInfoPublishID(c));
            Assert.True(WebInfoQuery.IsExists(c));
            Assert.False(WebInfoQuery.IsExists(empty));
        }

        [Fact]
        public void Statistics_CountByCategoryPathPublisherAndDepartment()
        {
            long top = Category("文化"), mid = Category("动态", top), low = Category("本地", mid), deep = Category("市区", low);
            OUEntity ou = new OUEntity { OUName = "宣传部" };
            NDEntityCtl.Insert(ou);
            UserEntity user = new UserEntity { UserName = "张三", OUID = ou.OUID };
            NDEntityCtl.Insert(user);
            Article("a", top, publishID: user.UserID);
            Article("b", low, publishID: user.UserID);
            Article("c", low, status: 1, publishID: user.UserID);
            Article("d", deep, publishID: user.UserID);
            Article("old", low, daysAgo: 9, publishID: user.UserID);
            Article("returned", low, status: 4, publishID: user.UserID);
            // Within yesterday to today, "old" is out of range and "returned" (status 4) is not
            // counted. Here CountAll counts the status 1 and 2 rows, CountPass the status 2 rows
            // and CountStay the status 1 rows.
            DataTable byColumn = query.CountByColumn(Day(1), Day(0));
            // Each category row shows its name path joined by >>. The article in the fourth-level
            // category comes back with an empty ColumnName.
            Assert.Equal(new[] { "文化|1|1|0", "文化>>动态>>本地|2|1|1", "|1|1|0" },
                byColumn.Rows.Cast<DataRow>().Select(r => r["ColumnName"] + "|" + r["CountAll"] + "|" + r["CountPass"] + "|" + r["CountStay"]).ToArray());
            DataRow byUser = query.CountByUser(Day(1), Day(0)).Rows[0];
            // The user and the department count the same four articles: three with status 2 and
            // one with status 1.
            Assert.Equal("张三|4|3|1", byUser["UserName"] + "|" + byUser["CountAll"] + "|" + byUser["CountPass"] + "|" + byUser["CountStay"]);
            DataRow byOU = query.CountByOU(Day(1), Day(0)).Rows[0];
            Assert.Equal("宣传部|4|3|1", byOU["OUName"] + "|" + byOU["CountAll"] + "|" + byOU["CountPass"] + "|" + byOU["CountStay"]);
        }
    }
}
