/*
 * Exercises the category, survey, group, right, code, menu and column rules and queries against
 * the rebuilt database. Each test adds rows through the rules or raw SQL, then reads them back. In
 * the paged GetAllData calls here, Tables[0] holds the total row count and Tables[1] the requested
 * page, with the second and third arguments as page number and page size.
 */
using System.Data;
using System.Linq;
using Solverio;
using Xunit;

namespace BLL.Tests
{
    public class RuleTests : Database
    {
        /// <summary>
        /// Returns one column's values as strings in row order, so assertions compare against plain
        /// string arrays.
        /// </summary>
        private static string[] Column(DataTable dt, string name)
        {
            return dt.Rows.Cast<DataRow>().Select(r => r[name].ToString()).ToArray();
        }

        [Fact]
        public void Categories_AreAddedUpdatedListedAndDeleted()
        {
            WebInfoCategoryRule rule = new WebInfoCategoryRule();
            // Builds the chain a → b → c. With three rows, GetAllData(0, 2, 2) asks for page 2 of
            // size 2 and gets only c, while the children query of a finds both lower levels.
            long a = Category("a"), b = Category("b", a), c = Category("c", b);
            WebInfoCategoryEntity entity = new WebInfoCategoryEntity(b);
            entity.InfoCategoryName = "b2";
            rule.Update(entity);
            Assert.Equal(new[] { "a", "b2", "c" }, Column(rule.GetAllData(), "InfoCategoryName"));
            Assert.Equal(new[] { "c" }, Column(rule.GetAllData(0, 2, 2).Tables[1], "InfoCategoryName"));
            Assert.Equal(new[] { b.ToString(), c.ToString() }, Column(new WebInfoCategoryQuery().GetInfoCategoryOfChildren(a), "InfoCategoryID"));
            // Deleting a by entity does not remove b, so b2 is left after c goes by ID. The
            // deleted name then resolves to 0, and its ID list to "0".
            rule.Delete(new WebInfoCategoryEntity(a));
            rule.Delete(new[] { c });
            Assert.Equal(new[] { "b2" }, Column(rule.GetAllData(), "InfoCategoryName"));
            Assert.Equal(0, WebInfoCategoryQuery.GetCategoryID("a"));
            Assert.Equal("0", WebInfoCategoryQuery.GetCategoryAndChildID("a"));
        }

        [Fact]
        public void Surveys_AreListedAndCheckedAtTheirThresholds()
        {
            OnlineResearchQuery query = new OnlineResearchQuery();
            // The positional parameters @p0 to @p3 take the values passed after the SQL, in order.
            string insert = "INSERT INTO UT_Info_OnlineResearch (Title, Status, IsIndex, IsDeleted) VALUES (@p0, @p1, @p2, @p3)";
            NDDBAccess.ExecuteNonQuery(insert, "closed", 2, 0, 0);
            NDDBAccess.ExecuteNonQuery(insert, "deleted", 1, 0, 1);
            // Both checks stay true with the closed survey, the deleted one and a single online
            // survey, and turn false once a second online survey, "home", is added.
            Assert.True(OnlineResearchQuery.GetOnlineStatus());
            Assert.True(OnlineResearchQuery.IsIndexTrue());
            NDDBAccess.ExecuteNonQuery(insert, "inner", 1, 1, 0);
            Assert.True(OnlineResearchQuery.GetOnlineStatus());
            Assert.True(OnlineResearchQuery.IsIndexTrue());
            NDDBAccess.ExecuteNonQuery(insert, "home", 1, 0, 0);
            Assert.False(OnlineResearchQuery.GetOnlineStatus());
            Assert.False(OnlineResearchQuery.IsIndexTrue());
            // The deleted row is left out, status 2 reads as 关闭 and status 1 as 在线. Only "home",
            // which has IsIndex 0, is picked for the index list.
            Assert.Equal(new[] { "关闭", "在线", "在线" }, Column(query.GetOnlineResearchAll(), "StatusName"));
            Assert.Equal(new[] { "inner", "home" }, Column(query.GetOnlineResearch(), "Title"));
            Assert.Equal(new[] { "home" }, Column(query.GetOnlineResearchIndex(), "Title"));
        }

        [Fact]
        public void GroupMembers_AreListedAndCleared()
        {
            GroupDetailQuery query = new GroupDetailQuery();
            foreach (long[] pair in new[] { new long[] { 1, 10 }, new long[] { 1, 11 }, new long[] { 2, 10 } })
            {
                NDDBAccess.ExecuteNonQuery("INSERT INTO UT_SYS_GroupDetail (GroupID, UserID) VALUES (@p0, @p1)", pair[0], pair[1]);
            }
            // Members are looked up both ways: by group 1 and by user 10.
            Assert.Equal(new[] { "10", "11" }, Column(query.GetGroupUser(1), "UserID"));
            Assert.Equal(new[] { "1", "2" }, Column(query.GetGroup(10), "GroupID"));
            // Clearing group 1 leaves user 10's membership in group 2.
            query.DeleteGroupUser(1);
            Assert.Empty(query.GetGroupUser(1).Rows);
            Assert.Equal(new[] { "2" }, Column(query.GetGroup(10), "GroupID"));
        }

        [Fact]
        public void GroupRights_AreGrantedListedAndCleared()
        {
            RightRule rule = new RightRule();
            GroupRightQuery query = new GroupRightQuery();
            RightEntity right = new RightEntity { GroupID = 1, MenuID = 5 };
            rule.Add(right);
            rule.Add(new RightEntity { GroupID = 1, MenuID = 6 });
            rule.Add(new RightEntity { GroupID = 2, MenuID = 5 });
            Assert.Equal(new[] { "5", "6" }, Column(query.GetGroupRight(1), "MenuID"));
            // Removing one right by RightID leaves menu 6 for group 1. Clearing the group then
            // leaves only group 2's right in the whole table.
            rule.Delete(new[] { right.RightID });
            Assert.Equal(new[] { "6" }, Column(query.GetGroupRight(1), "MenuID"));
            query.DeleteGroupRight(1);
            Assert.Empty(query.GetGroupRight(1).Rows);
            Assert.Single(rule.GetAllData().Rows);
        }

        [Fact]
        public void Codes_AndTheirDetails_AreKept()
        {
            CodeRule codes = new CodeRule();
            CodeDetailRule details = new CodeDetailRule();
            CodeEntity code = new CodeEntity { CodeName = "性别" };
            codes.Add(code);
            CodeDetailEntity male = new CodeDetailEntity { CodeID = code.CodeID, CodeDetailName = "男" };
            details.Add(male);
            details.Add(new CodeDetailEntity { CodeID = code.CodeID, CodeDetailName = "女" });
            male.CodeDetailName = "男性";
            details.Update(male);
            Assert.Equal(new[] { "男性", "女" }, Column(details.GetAllData(), "CodeDetailName"));
            // Loading by key brings back the stored CodeID.
            Assert.Equal(code.CodeID, new CodeDetailEntity(male.CodeDetailID).CodeID);
            details.Delete(new[] { male.CodeDetailID });
            // Tables[0] of the paged call carries the count of detail rows left, here 1.
            Assert.Equal("1", details.GetAllData(0, 1, 10).Tables[0].Rows[0][0].ToString());
            codes.Delete(code);
            Assert.Empty(codes.GetAllData().Rows);
        }

        [Fact]
        public void MenuFunctions_AreKept()
        {
            MenuFunctionRule rule = new MenuFunctionRule();
            MenuFunctionEntity menu = new MenuFunctionEntity { MenuFunctionName = "栏目管理" };
            rule.Add(menu);
            rule.Add(new MenuFunctionEntity { MenuFunctionName = "信息管理" });
            menu.MenuFunctionName = "栏目";
            rule.Update(menu);
            // Page 2 with one row per page returns the second of the two menus.
            Assert.Equal(new[] { "信息管理" }, Column(rule.GetAllData(0, 2, 1).Tables[1], "MenuFunctionName"));
            rule.Delete(new[] { menu.MenuFunctionID });
            Assert.Equal(new[] { "信息管理" }, Column(rule.GetAllData(), "MenuFunctionName"));
        }

        [Fact]
        public void ColumnFunctions_AreKept()
        {
            ColumnFunctionRule rule = new ColumnFunctionRule();
            ColumnFunctionEntity column = new ColumnFunctionEntity { ColumnFunctionName = "发布" };
            rule.Add(column);
            column.ColumnFunctionName = "审核";
            rule.Update(column);
            // A freshly loaded entity shows the renamed value, so Update wrote it.
            Assert.Equal("审核", new ColumnFunctionEntity(column.ColumnFunctionID).ColumnFunctionName);
            rule.Delete(new[] { column.ColumnFunctionID });
            Assert.Empty(rule.GetAllData().Rows);
        }

        [Fact]
        public void CounterAndDownLinkTypes_LoadByIdAndSave()
        {
            CountEntity count = new CountEntity { CountNum = 41 };
            // NDEntityCtl inserts and updates entities directly, without a rule class. The counter
            // goes from 41 to 42 through a load, an increment and an update.
            NDEntityCtl.Insert(count);
            CountEntity loaded = new CountEntity(count.CountID);
            loaded.CountNum++;
            NDEntityCtl.Update(loaded);
            Assert.Equal(42, new CountEntity(count.CountID).CountNum);
            DownLinkTypeEntity type = new DownLinkTypeEntity { DownLinkTypeName = "文档" };
            NDEntityCtl.Insert(type);
            Assert.Equal("文档", new DownLinkTypeEntity(type.DownLinkTypeID).DownLinkTypeName);
        }
    }
}
