/*
 * Builds SQL text over UT_Info_WebInfo for admin lists, public search, front-page and category
 * listings, previous/next navigation and statistics reports, then runs it. Each method adds its
 * optional filters as AND clauses after a fixed base query and appends the ORDER BY last. Paged
 * methods hand the finished text to NDHelperWebControl.GetDataByPagerSP; the others fill one
 * DataTable through NDDBAccess.Fill. Text inputs go through SqlEscape, and some listings pass
 * their rows through ReplaceTitle to strip line-break tags from titles. The class has no fields,
 * so calls share no state and need no set order.
 */
using System;
using System.Data;
using Solverio.Helper;
using Solverio;

namespace BLL
{
    /// <summary>
    /// Stateless query class: every method builds its own SQL string and returns a new DataSet or
    /// DataTable, so one instance can serve any number of calls.
    /// </summary>
    public class WebInfoQuery
    {
        #region 获部资源

        /// <summary>
        /// 查询部门所有
        /// </summary>
        /// <param name="Title">标题</param>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="StartDate">起始日期</param>
        /// <param name="EndDate">结束日期</param>
        /// <param name="Status">信息状态</param>
        /// <param name="IsTop">是否置顶</param>
        /// <param name="IsMiniature">是否有缩略图</param>
        /// <param name="UserID">发布人ID</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns>信息列表数据集</returns>
        public DataSet GetInfo(string Title, long InfoCategoryID, string StartDate, string EndDate, int Status, int IsTop, int IsMiniature, long UserID, int PageIndex, int PageSize)
        {
            // Base query for a single publisher's items. It shows only statuses 1 to 4 and turns
            // the codes into labels: 1 submitted, 2 reviewed, 3 disabled, 4 returned. It skips
            // deleted items and items whose category is deleted, and keeps only rows whose
            // PublishID equals UserID. UserID is a long, so it is written into the text as plain
            // digits.
            string sqlstr = "SELECT UT_Info_WebInfo.InfoID, UT_Info_WebInfo.Title, " +
                "UT_Info_WebInfoCategory.InfoCategoryID, UT_Info_WebInfoCategory.InfoCategoryName, UT_Info_WebInfo.InfoSource, " +
                "CASE UT_Info_WebInfo.IsTop WHEN 1 THEN '是' ELSE '否' END AS IsSetTop, " +
                "CASE UT_Info_WebInfo.IsMiniature WHEN 1 THEN '有' ELSE '无' END AS HasMiniature, UT_Info_WebInfo.AddDate,UT_Info_WebInfo.Publisher, " +
                "UT_Info_WebInfo.Status, CASE UT_Info_WebInfo.Status WHEN 1 THEN '提交' WHEN 2 THEN '已审核' WHEN 3 THEN '禁用' WHEN 4 THEN '退回' END AS StatusName " +
                "FROM UT_Info_WebInfo INNER JOIN UT_Info_WebInfoCategory ON UT_Info_WebInfo.InfoCategoryID = UT_Info_WebInfoCategory.InfoCategoryID " +
                "WHERE UT_Info_WebInfo.IsDeleted = 0 AND UT_Info_WebInfoCategory.IsDeleted = 0 AND UT_Info_WebInfo.Status IN (1,2,3,4) " +
                "AND PublishID = " + UserID + " ";

            // A null or empty Title adds no filter. Any other title is matched as a substring, and
            // single quotes in it are doubled so it stays inside the quoted literal.
            if (!string.IsNullOrEmpty(Title))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Title LIKE '%" + SqlEscape(Title) + "%'";
            }

            // Zero acts as "all categories"; any other ID restricts the list to that one category.
            if (InfoCategoryID != 0)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfoCategory.InfoCategoryID = " + InfoCategoryID + "";
            }

            // The date range applies only when both ends are given; one date on its own is
            // ignored. DATEDIFF with day units compares calendar days, so both ends are inclusive:
            // an item added at any time on EndDate's day gives 0 and still passes.
            if (!string.IsNullOrEmpty(StartDate) && !string.IsNullOrEmpty(EndDate))
            {
                sqlstr = sqlstr + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',UT_Info_WebInfo.AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',UT_Info_WebInfo.AddDate) <= 0  ";
            }

            // Zero means no status filter, which leaves the base query's 1 to 4.
            if (Status != 0)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Status = " + Status + "";
            }

            // -1 means either value; any other number must equal IsTop exactly.
            if (IsTop != -1)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.IsTop = " + IsTop + "";
            }

            // Same -1 sentinel as IsTop: 0 or 1 selects items without or with a miniature.
            if (IsMiniature != -1)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.IsMiniature = " + IsMiniature + "";
            }

            // The ORDER BY has to come after every optional AND clause, because the filters are
            // appended to the end of the string. Newest AddDate comes first.
            sqlstr = sqlstr + " ORDER BY UT_Info_WebInfo.AddDate DESC";

            // Paging is delegated with PageIndex and PageSize passed through unchanged. The two
            // trailing arguments are empty strings.
            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        #endregion

        #region 社区资源

        /// <summary>
        /// 查询社区所有
        /// </summary>
        /// <param name="Title">标题</param>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="Status">信息状态</param>
        /// <param name="IsTop">是否置顶</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns>信息列表数据集</returns>
        public DataSet GetInfo(string Title, long InfoCategoryID, int Status, int IsTop, int PageIndex, int PageSize)
        {
            // Same columns and status labels as the publisher query, but with no PublishID
            // restriction and no date or miniature filter.
            string sqlstr = "SELECT UT_Info_WebInfo.InfoID, UT_Info_WebInfo.Title, " +
                "UT_Info_WebInfoCategory.InfoCategoryID, UT_Info_WebInfoCategory.InfoCategoryName, UT_Info_WebInfo.InfoSource, " +
                "CASE UT_Info_WebInfo.IsTop WHEN 1 THEN '是' ELSE '否' END AS IsSetTop, " +
                "CASE UT_Info_WebInfo.IsMiniature WHEN 1 THEN '有' ELSE '无' END AS HasMiniature, UT_Info_WebInfo.AddDate, UT_Info_WebInfo.Publisher, " +
                "UT_Info_WebInfo.Status, CASE UT_Info_WebInfo.Status WHEN 1 THEN '提交' WHEN 2 THEN '已审核' WHEN 3 THEN '禁用' WHEN 4 THEN '退回' END AS StatusName " +
                "FROM UT_Info_WebInfo INNER JOIN UT_Info_WebInfoCategory ON UT_Info_WebInfo.InfoCategoryID = UT_Info_WebInfoCategory.InfoCategoryID " +
                "WHERE UT_Info_WebInfo.IsDeleted = 0 AND UT_Info_WebInfoCategory.IsDeleted = 0 AND UT_Info_WebInfo.Status IN (1,2,3,4) ";

            // A null or empty title skips the filter; otherwise it is a quote-escaped substring
            // match.
            if (!string.IsNullOrEmpty(Title))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Title LIKE '%" + SqlEscape(Title) + "%'";
            }

            // Zero keeps all categories.
            if (InfoCategoryID != 0)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfoCategory.InfoCategoryID = " + InfoCategoryID + "";
            }

            // Zero keeps statuses 1 to 4.
            if (Status != 0)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Status = " + Status + "";
            }

            // -1 keeps both pinned and unpinned items.
            if (IsTop != -1)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.IsTop = " + IsTop + "";
            }

            // The ORDER BY is appended after all filters: newest AddDate first.
            sqlstr = sqlstr + " ORDER BY UT_Info_WebInfo.AddDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        #endregion

        #region 网站管理

        /// <summary>
        /// 后台查询
        /// </summary>
        /// <param name="Title">标题</param>
        /// <param name="StartDate">起始日期</param>
        /// <param name="EndDate">结束日期</param>
        /// <param name="Status">信息状态</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns>信息列表数据集</returns>
        public DataSet GetInfo(string Title, string StartDate, string EndDate, int Status, int PageIndex, int PageSize)
        {
            // Back-office query over all publishers and all categories. It can filter only by
            // title, date range and status.
            string sqlstr = "SELECT UT_Info_WebInfo.InfoID, UT_Info_WebInfo.Title, " +
                "UT_Info_WebInfoCategory.InfoCategoryID, UT_Info_WebInfoCategory.InfoCategoryName, UT_Info_WebInfo.InfoSource, " +
                "CASE UT_Info_WebInfo.IsTop WHEN 1 THEN '是' ELSE '否' END AS IsSetTop, " +
                "CASE UT_Info_WebInfo.IsMiniature WHEN 1 THEN '有' ELSE '无' END AS HasMiniature, UT_Info_WebInfo.AddDate, UT_Info_WebInfo.Publisher, " +
                "UT_Info_WebInfo.Status, CASE UT_Info_WebInfo.Status WHEN 1 THEN '提交' WHEN 2 THEN '已审核' WHEN 3 THEN '禁用' WHEN 4 THEN '退回' END AS StatusName " +
                "FROM UT_Info_WebInfo INNER JOIN UT_Info_WebInfoCategory ON UT_Info_WebInfo.InfoCategoryID = UT_Info_WebInfoCategory.InfoCategoryID " +
                "WHERE UT_Info_WebInfo.IsDeleted = 0 AND UT_Info_WebInfoCategory.IsDeleted = 0 AND UT_Info_WebInfo.Status IN (1,2,3,4) ";

            if (!string.IsNullOrEmpty(Title))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Title LIKE '%" + SqlEscape(Title) + "%'";
            }

            // Both dates are needed for the range to apply. Day-level DATEDIFF makes both ends
            // inclusive.
            if (!string.IsNullOrEmpty(StartDate) && !string.IsNullOrEmpty(EndDate))
            {
                sqlstr = sqlstr + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',UT_Info_WebInfo.AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',UT_Info_WebInfo.AddDate) <= 0  ";
            }

            if (Status != 0)
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Status = " + Status + "";
            }

            // Rows are sorted by status code first, so every status 1 item comes before status 2,
            // and so on. Within one status the newest AddDate comes first.
            sqlstr = sqlstr + " ORDER BY UT_Info_WebInfo.Status, UT_Info_WebInfo.AddDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        #endregion

        #region 信息搜索

        /// <summary>
        /// 查询信息
        /// </summary>
        /// <param name="Title">标题</param>
        /// <param name="Publisher">作者</param>
        /// <param name="InfoSource">信息来源</param>
        /// <param name="InfoContent">信息内容</param>
        /// <param name="StartDate">起始时间</param>
        /// <param name="EndDate">结束时间</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns>信息列表数据集</returns>
        public DataSet GetInfoSearch(string Title, string Publisher, string InfoSource, string InfoContent, string StartDate, string EndDate, int PageIndex, int PageSize)
        {
            // Public search covers only published, non-deleted items. The list from
            // GetCategoryAndChildID is placed directly inside NOT IN (...), so it must be
            // comma-separated numeric IDs. Items in that named category and its descendants never
            // appear in search results.
            string sqlstr = "SELECT InfoID, Title, UT_Info_WebInfo.InfoSource,IsTop,ClickRate, UT_Info_WebInfo.PubDate, UT_Info_WebInfo.Publisher  FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID NOT IN (" + WebInfoCategoryQuery.GetCategoryAndChildID("会务动态") + ") ";

            // The filters below are independent and combine with AND, so each non-empty field
            // narrows the result further.
            if (!string.IsNullOrEmpty(Title))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Title LIKE '%" + SqlEscape(Title) + "%'";
            }

            // Substring match on Publisher, with quotes escaped.
            if (!string.IsNullOrEmpty(Publisher))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.Publisher LIKE '%" + SqlEscape(Publisher) + "%'";
            }

            // Substring match on InfoSource.
            if (!string.IsNullOrEmpty(InfoSource))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.InfoSource LIKE '%" + SqlEscape(InfoSource) + "%'";
            }

            // Substring match over the full InfoContent column.
            if (!string.IsNullOrEmpty(InfoContent))
            {
                sqlstr = sqlstr + " AND UT_Info_WebInfo.InfoContent LIKE '%" + SqlEscape(InfoContent) + "%'";
            }

            // Unlike the admin queries, this range is tested against PubDate rather than AddDate.
            // Both dates are required and both ends are inclusive at day level.
            if (!string.IsNullOrEmpty(StartDate) && !string.IsNullOrEmpty(EndDate))
            {
                sqlstr = sqlstr + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',UT_Info_WebInfo.PubDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',UT_Info_WebInfo.PubDate) <= 0  ";
            }

            // Pinned items sort ahead of the rest, then newest PubDate first.
            sqlstr = sqlstr + " ORDER BY IsTop DESC, PubDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        #endregion

        #region 规范信息列表展示

        /// <summary>
        /// 查询规范信息
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns></returns>
        public DataSet GetInfo(long InfoCategoryID, int PageIndex, int PageSize)
        {
            // Published, non-deleted items of one category, pinned first. InfoCategoryID is a long
            // written in as digits.
            string sqlstr = "SELECT InfoID, Title, IsTop, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";

            DataSet ds = NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");

            // The second table in the paged result holds the rows whose Title column ReplaceTitle
            // cleans.
            DataTable dt =  ReplaceTitle(ds.Tables[1]);
            // Removing table 1 and adding the cleaned table puts it at the end of the set. With
            // exactly two tables it ends up at index 1 again, where callers of this method expect
            // the rows.
            ds.Tables.RemoveAt(1);
            ds.Tables.Add(dt);

            return ds;
        }
        #endregion

        #region 信息列表展示带分页连接

        /// <summary>
        /// 查询规范信息
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns></returns>
        public DataSet GetInfoLink(long InfoCategoryID, int PageIndex, int PageSize)
        {
            // Same filter and order as GetInfo(long, int, int), but it adds ClickRate and
            // MiniatureFileName and returns titles without ReplaceTitle cleaning.
            string sqlstr = "SELECT InfoID, Title, IsTop, PubDate,ClickRate,MiniatureFileName FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        /// <summary>
        /// 栏目及其子栏目的信息列表
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <param name="PageIndex"></param>
        /// <param name="PageSize"></param>
        /// <returns></returns>
        public DataSet GetInfoLinkXB(long InfoCategoryID, int PageIndex, int PageSize)
        {
            //查找所有子栏目
            WebInfoCategoryQuery ICQ = new WebInfoCategoryQuery();
            //查找所有子类
            DataTable dt = ICQ.GetInfoCategoryOfChildren(InfoCategoryID);
            // Collects the child IDs as "id," pieces, so children 5 and 7 give "5,7,".
            string InfoCategoryIDS = "";
            for(int i=0;i<dt.Rows.Count;i++)
            {
                InfoCategoryIDS+=dt.Rows[i]["InfoCategoryID"].ToString()+",";
            }
            string sqlstr = "SELECT InfoID, Title, IsTop, PubDate,ClickRate,MiniatureFileName FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " ";
            // An empty string means no child rows came back, and only the parent ID is used.
            if (InfoCategoryIDS != "")
            {
                // Dropping the trailing comma turns "5,7," into "5,7". With parent 3 the clause
                // reads (InfoCategoryID = 3 OR InfoCategoryID IN (5,7)).
                InfoCategoryIDS = InfoCategoryIDS.Substring(0, InfoCategoryIDS.Length - 1);
                sqlstr = sqlstr + " AND (InfoCategoryID = " + InfoCategoryID + " OR InfoCategoryID IN (" + InfoCategoryIDS + ")) ";
            }
            else
            {
                // Without children the parent alone is matched, which also avoids an empty IN ()
                // list.
                sqlstr = sqlstr + " AND InfoCategoryID = " + InfoCategoryID + "";
            }

            sqlstr += " ORDER BY IsTop DESC, PubDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        /// <summary>
        /// 图片新闻
        /// </summary>
        /// <param name="PageIndex"></param>
        /// <param name="PageSize"></param>
        /// <returns></returns>
        public DataSet GetInfoLinkPic(int PageIndex, int PageSize)
        {
            // Paged list of published items whose IsMiniature is 1, from every category.
            string sqlstr = "SELECT InfoID, Title, IsTop, PubDate,ClickRate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND IsMiniature = 1 ORDER BY IsTop DESC, PubDate DESC";

            return NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");
        }

        #endregion

        #region 新闻发布

        #region 首页

        /// <summary>
        /// 栏目信息
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <param name="top"></param>
        /// <returns></returns>
        public DataTable GetInfoPublish(long InfoCategoryID, int top)
        {
            // top is written straight after TOP, so it must be a non-negative integer. For
            // example, top 5 returns the five highest-ranked items of the category, and 0 returns
            // no rows.
            string sqlstr = "SELECT TOP " + top + " InfoID, Title, MiniatureFileName, InfoIntroduce, InfoContent, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";
            DataTable dt = NDDBAccess.Fill(sqlstr);
            // Titles are cleaned before returning.
            return ReplaceTitle(dt);
        }

        /// <summary>
        /// 图片新闻
        /// </summary>
        /// <returns></returns>
        public DataTable GetPicNews()
        {
            // A fixed six published items that have a miniature, from any category. Titles are
            // returned as stored.
            string sqlstr = "SELECT top 6 InfoID, Title, MiniatureFileName, InfoIntroduce, InfoContent, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND IsMiniature = 1 ORDER BY IsTop DESC, PubDate DESC ";
            return NDDBAccess.Fill(sqlstr);
        }

        /// <summary>
        /// 滚动新闻
        /// </summary>
        /// <returns></returns>
        public DataTable GetGDXW()
        {
            // Every published item whose IsGun is 1, with no row limit. Pinned items come first.
            string sqlstr = "SELECT InfoID, Title FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND IsGun = 1 ORDER BY IsTop DESC, PubDate DESC";
            return NDDBAccess.Fill(sqlstr);
        }

        /// <summary>
        /// 滚动公告栏
        /// </summary>
        /// <returns></returns>
        public DataTable GetGGL(long InfoCategoryID)
        {
            // All published items of one category, with no row limit.
            string sqlstr = "SELECT InfoID, Title,PubDate,ClickRate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";
            return NDDBAccess.Fill(sqlstr);
        }

        /// <summary>
        /// 民营经济
        /// </summary>
        /// <returns></returns>
        public DataTable GetMYJJ()
        {
            // The two top-ranked published items of the category whose ID GetCategoryID returns
            // for the given name. The ID is concatenated directly, so it must be numeric.
            string sqlstr = "SELECT top 2 InfoID, Title,PubDate,ClickRate,NoteDescribe,MiniatureFileName FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + WebInfoCategoryQuery.GetCategoryID("《苏州民营经济》") + " ORDER BY IsTop DESC, PubDate DESC";
            return NDDBAccess.Fill(sqlstr);
        }

        /// <summary>
        /// 最近更新
        /// </summary>
        /// <returns></returns>
        public DataTable GetZJGX()
        {
            // The seven most recently published items across all categories. Here IsTop does not
            // affect the order.
            string sqlstr = "SELECT top 7 InfoID, Title,PubDate,ClickRate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " ORDER BY PubDate DESC";
            return NDDBAccess.Fill(sqlstr);
        }

        /// <summary>
        /// 栏目下的热点资讯
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <param name="top"></param>
        /// <returns></returns>
        public DataTable GetTopInfo(long InfoCategoryID, int top)
        {
            //查找所有子栏目
            WebInfoCategoryQuery ICQ = new WebInfoCategoryQuery();
            //查找所有子类
            DataTable dt = ICQ.GetInfoCategoryOfChildren(InfoCategoryID);
            // Same ID-list building as GetInfoLinkXB: children 5 and 7 become "5,7,".
            string InfoCategoryIDS = "";
            for (int i = 0; i < dt.Rows.Count; i++)
            {
                InfoCategoryIDS += dt.Rows[i]["InfoCategoryID"].ToString() + ",";
            }
            string sqlstr = "SELECT TOP " + top + " InfoID, Title, PubDate,ClickRate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " ";
            // The trailing comma is trimmed only when at least one child was found; otherwise only
            // the parent ID is matched.
            if (InfoCategoryIDS != "")
            {
                InfoCategoryIDS = InfoCategoryIDS.Substring(0, InfoCategoryIDS.Length - 1);
                sqlstr = sqlstr + " AND (InfoCategoryID = " + InfoCategoryID + " OR InfoCategoryID IN (" + InfoCategoryIDS + ")) ";
            }
            else
            {
                sqlstr = sqlstr + " AND InfoCategoryID = " + InfoCategoryID + "";
            }
            // The ORDER BY is applied before TOP picks its rows, so pinned and newer items are the
            // ones kept.
            sqlstr += " ORDER BY IsTop DESC, PubDate DESC";
            DataTable dta = NDDBAccess.Fill(sqlstr);

            return ReplaceTitle(dta);
        }
        #endregion

        #region 信息发布列表

        /// <summary>
        /// 查询规范信息
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="top">条数</param>
        /// <param name="IsMiniature">缩略图</param>
        /// <returns>数据集</returns>
        public DataTable GetInfoPublish(long InfoCategoryID, int top, int IsMiniature)
        {
            // IsMiniature must match exactly here. There is no -1 "either" value as in the first
            // GetInfo.
            string sqlstr = "SELECT TOP " + top + " InfoID, Title, MiniatureFileName, InfoIntroduce, InfoContent, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " AND IsMiniature = " + IsMiniature + " ORDER BY IsTop DESC, PubDate DESC";
            DataTable dt = NDDBAccess.Fill(sqlstr);

            return ReplaceTitle(dt);
        }

        /// <summary>
        /// 查询规范信息
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <returns>数据集</returns>
        public DataTable GetInfoPublish(long InfoCategoryID)
        {
            // Every published item of the category with cleaned titles. It has no row limit and no
            // InfoIntroduce column.
            string sqlstr = "SELECT InfoID, Title, MiniatureFileName, InfoContent, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";
            DataTable dt = NDDBAccess.Fill(sqlstr);

            return ReplaceTitle(dt);
        }

        /// <summary>
        /// 获得栏目下的信息数量
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <returns></returns>
        public static int GetInfoPublishNum(long InfoCategoryID)
        {
            // Counts only published, non-deleted items of the category.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ";
            DataTable dt = NDDBAccess.Fill(sqlstr);
            // COUNT(*) always yields one row, so reading cell [0][0] is safe in every case.
            return NDConvert.ToInt32(dt.Rows[0][0].ToString());
        }

        /// <summary>
        /// 获得栏目下排在首位的信息ID
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <returns></returns>
        public static long GetInfoPublishID(long InfoCategoryID)
        {
            // Uses the same ranking as the listings, so row 0 is the item shown first in the
            // category.
            string sqlstr = "SELECT InfoID,IsTop,PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";
            DataTable dt = NDDBAccess.Fill(sqlstr);
            // Requires at least one published item: with none, Rows[0] throws instead of returning
            // a value.
            return NDConvert.ToInt64(dt.Rows[0]["InfoID"].ToString());
        }

        /// <summary>
        ///  查询规范信息
        /// </summary>
        /// <param name="InfoCategoryID">栏目ID</param>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">页数</param>
        /// <returns>数据集</returns>
        public DataSet GetInfoPublishOfDataSet(long InfoCategoryID, int PageIndex, int PageSize)
        {
            // Paged published items of one category, with IsTop included so callers can mark
            // pinned items.
            string sqlstr = "SELECT InfoID, Title, MiniatureFileName, InfoContent, PubDate, IsTop FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + " ORDER BY IsTop DESC, PubDate DESC";

            DataSet ds = NDHelperWebControl.GetDataByPagerSP(sqlstr, PageIndex, PageSize, "", "");

            // Cleans the titles of the page's row table, which is at index 1.
            DataTable dt = ReplaceTitle(ds.Tables[1]);
            ds.Tables.RemoveAt(1);
            // Re-adding after removal puts the cleaned table at the end of the set.
            ds.Tables.Add(dt);

            return ds;
        }

        /// <summary>
        /// 详细
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <param name="InfoID"></param>
        /// <param name="IsNext"></param>
        /// <returns></returns>
        public DataTable GetInfoPublish(long InfoCategoryID, long InfoID, int IsNext)
        {
            // Loads the category's whole published list in display order, so a neighbour can be
            // chosen by position.
            string sqlstr = "SELECT InfoID, Title, MiniatureFileName, PubDate FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.InfoStatus.Publish + " AND InfoCategoryID = " + InfoCategoryID + "  ORDER BY IsTop DESC, PubDate DESC";
            DataTable dtr1 = NDDBAccess.Fill(sqlstr);

            // If InfoID is not in the list, index stays 0. "Next" then yields the second row and
            // "previous" yields no neighbour.
            int index = 0;
            // Linear scan for InfoID. The first match fixes the index.
            for (int i = 0; i < dtr1.Rows.Count; i++)
            {
                long currentID = NDConvert.ToInt64(dtr1.Rows[i]["InfoID"].ToString());
                if (currentID == InfoID)
                {
                    index = i;
                    break;
                }
            }

            // IsNext 1 steps forward. Any other value steps backward.
            if (IsNext == 1)
            {
                index = index + 1;
            }
            else
            {
                index = index - 1;
            }

            long InfoidIndex = 0;
            // Worked example: the list is 9, 7, 4 and InfoID is 7. Next gives index 2, which is
            // item 4; previous gives index 0, which is item 9. For InfoID 9, previous gives -1,
            // which is out of range, so InfoidIndex stays 0.
            if (index >= 0 && index < dtr1.Rows.Count)
            {
                InfoidIndex = NDConvert.ToInt64(dtr1.Rows[index]["InfoID"].ToString());
            }

            // The detail row is fetched by ID only, with no category, status or deletion filter.
            // When no neighbour exists, the query looks up InfoID 0.
            sqlstr = "SELECT InfoID, Title, MiniatureFileName, PubDate FROM UT_Info_WebInfo WHERE InfoID = " + InfoidIndex;

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return ReplaceTitle(dt);
        }

        /// <summary>
        /// 去掉换行
        /// </summary>
        /// <param name="dt">数据表</param>
        /// <returns>数据表</returns>
        private DataTable ReplaceTitle(DataTable dt)
        {
            // Rewrites Title in place in each row and returns the same table instance.
            foreach (DataRow dr in dt.Rows)
            {
                // Folds the mixed-case spellings of "<BR" to "<br", so the removals below need to
                // match only lowercase tags.
                string t = dr["Title"].ToString().Replace("<BR", "<br").Replace("<Br", "<br").Replace("<bR", "<br");
                string t1 = t.Replace(" ", "");
                // ts1 is the number of space characters in the title. It is an upper bound on how
                // many spaces any tag inside the title can hold.
                int ts1 = t.Length - t1.Length;
                // For every gap width from 0 to ts1 spaces, both "<br…>" and "<br…/>" are removed.
                // For example, "A<br />B" has one space, and pass i = 1 removes "<br />" to give
                // "AB".
                for (int i = 0; i <= ts1; i++)
                {
                    string s = "";
                    for (int j = 0; j < i; j++)
                    {
                        s += " ";
                    }
                    t = t.Replace("<br" + s + ">", "").Replace("<br" + s + "/>", "");
                }
                dr["Title"] = t;
            }
            return dt;
        }

        /// <summary>
        /// 转义单引号
        /// </summary>
        /// <param name="value">文本</param>
        /// <returns>转义后的文本</returns>
        private static string SqlEscape(string value)
        {
            // Doubles each single quote, so O'Neil becomes O''Neil inside the quoted literal. Null
            // is returned as null.
            return value == null ? null : value.Replace("'", "''");
        }

        #endregion

        /// <summary>
        /// 栏目下有没有发布
        /// </summary>
        /// <param name="InfoCategoryID"></param>
        /// <returns></returns>
        public static bool IsExists(long InfoCategoryID)
        {
            // Counts every non-deleted item in the category whatever its status, so unpublished
            // items also count as existing.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND InfoCategoryID = " + InfoCategoryID + "";
            DataTable dt = NDDBAccess.Fill(sqlstr);
            // Compares the count's text against "0", so any positive count returns true.
            if (dt.Rows[0][0].ToString() != "0")
            {
                return true;
            }

            return false;
        }

        #endregion

        #region 统计

        #region 按栏目统计

        /// <summary>
        /// 按栏目统计
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <returns></returns>
        public DataTable CountByColumn(string StartDate, string EndDate)
        {
            // Lists each category with at least one item of status 1 or 2 whose AddDate falls
            // inside the inclusive day range. One report row is produced per category.
            string sqlstr = "SELECT distinct InfoCategoryID " +
                "FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status IN (1,2) AND DATEDIFF(day,'"
                + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            // The statistics reports share this six-column layout. Each one fills only its own
            // label column and leaves the others empty. All counts are stored as strings.
            DataTable dtsum = new DataTable();
            dtsum.Columns.Add("ColumnName", typeof(string));
            dtsum.Columns.Add("UserName", typeof(string));
            dtsum.Columns.Add("OUName", typeof(string));
            dtsum.Columns.Add("CountAll", typeof(string));
            dtsum.Columns.Add("CountPass", typeof(string));
            dtsum.Columns.Add("CountStay", typeof(string));

            // Each category costs up to three entity loads plus three COUNT queries.
            for (int i = 0; i < dt.Rows.Count; i++)
            {
                DataRow drm = dtsum.NewRow();
                string ColumnName = "";
                WebInfoCategoryEntity ENTd = new WebInfoCategoryEntity(NDConvert.ToInt64(dt.Rows[i]["InfoCategoryID"].ToString()));
                // Builds a path of up to three levels: a root category shows its own name, and a
                // child shows "Parent>>Child".
                if (ENTd.ParentInfoCategoryID == 0)
                {
                    ColumnName = ENTd.InfoCategoryName;
                }
                else
                {
                    // The parent is loaded to check whether it is itself a root.
                    WebInfoCategoryEntity ENTs = new WebInfoCategoryEntity(ENTd.ParentInfoCategoryID);
                    if (ENTs.ParentInfoCategoryID == 0)
                    {
                        ColumnName = ENTs.InfoCategoryName + ">>" + ENTd.InfoCategoryName;
                    }
                    else
                    {
                        // A third level gives "Grand>>Parent>>Child". A category four or more
                        // levels deep falls through every branch and keeps an empty ColumnName.
                        WebInfoCategoryEntity ENTb = new WebInfoCategoryEntity(ENTs.ParentInfoCategoryID);
                        if (ENTb.ParentInfoCategoryID == 0)
                        {
                            ColumnName = ENTb.InfoCategoryName + ">>" + ENTs.InfoCategoryName + ">>" + ENTd.InfoCategoryName;
                        }
                    }
                }
                drm["ColumnName"] = ColumnName;
                drm["UserName"] = "";
                drm["OUName"] = "";
                // CountAll covers statuses 1 and 2, CountPass only 2 and CountStay only 1. For the
                // same range and category, CountAll therefore equals CountPass plus CountStay.
                drm["CountAll"] = GetCountAll(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["InfoCategoryID"].ToString()));
                drm["CountPass"] = GetCountPass(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["InfoCategoryID"].ToString()));
                drm["CountStay"] = GetCountStay(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["InfoCategoryID"].ToString()));
                dtsum.Rows.Add(drm);
            }

            return dtsum;
        }

        /// <summary>
        /// 信息总数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="CategoryID"></param>
        /// <returns></returns>
        private string GetCountAll(string StartDate, string EndDate, long CategoryID)
        {
            // Total of submitted and reviewed items in the category within the inclusive day
            // range.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status IN (1,2) AND InfoCategoryID = " + CategoryID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 审核数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="CategoryID"></param>
        /// <returns></returns>
        private string GetCountPass(string StartDate, string EndDate, long CategoryID)
        {
            // Reviewed items only, that is status 2.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 2 AND InfoCategoryID = " + CategoryID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 未审数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="CategoryID"></param>
        /// <returns></returns>
        private string GetCountStay(string StartDate, string EndDate, long CategoryID)
        {
            // Submitted items that have not yet been reviewed, that is status 1.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 1 AND InfoCategoryID = " + CategoryID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        #endregion

        #region 按作者统计

        /// <summary>
        /// 按作者统计
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <returns></returns>
        public DataTable CountByUser(string StartDate, string EndDate)
        {
            // Lists each distinct publisher with a status 1 or 2 item in the range. One report row
            // is produced per PublishID.
            string sqlstr = "SELECT distinct PublishID " +
            "FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status IN (1,2) AND DATEDIFF(day,'"
            + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            DataTable dtsum = new DataTable();
            dtsum.Columns.Add("ColumnName", typeof(string));
            dtsum.Columns.Add("UserName", typeof(string));
            dtsum.Columns.Add("OUName", typeof(string));
            dtsum.Columns.Add("CountAll", typeof(string));
            dtsum.Columns.Add("CountPass", typeof(string));
            dtsum.Columns.Add("CountStay", typeof(string));

            for (int i = 0; i < dt.Rows.Count; i++)
            {
                DataRow drm = dtsum.NewRow();
                // The user's name is loaded by PublishID for the UserName column.
                UserEntity ENTu = new UserEntity(NDConvert.ToInt64(dt.Rows[i]["PublishID"].ToString()));
                drm["ColumnName"] = "";
                drm["UserName"] = ENTu.UserName;
                drm["OUName"] = "";
                // Same three-way split as the category report, counted per publisher. CountAll
                // equals CountPass plus CountStay.
                drm["CountAll"] = GetCountAllUser(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["PublishID"].ToString()));
                drm["CountPass"] = GetCountPassUser(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["PublishID"].ToString()));
                drm["CountStay"] = GetCountStayUser(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["PublishID"].ToString()));
                dtsum.Rows.Add(drm);
            }

            return dtsum;
        }

        /// <summary>
        /// 信息总数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="UserID"></param>
        /// <returns></returns>
        private string GetCountAllUser(string StartDate, string EndDate, long UserID)
        {
            // Status 1 and 2 items of one publisher within the inclusive day range.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status IN (1,2) AND PublishID = " + UserID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 审核数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="UserID"></param>
        /// <returns></returns>
        private string GetCountPassUser(string StartDate, string EndDate, long UserID)
        {
            // Status 2 items of one publisher.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 2 AND PublishID = " + UserID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 未审数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="UserID"></param>
        /// <returns></returns>
        private string GetCountStayUser(string StartDate, string EndDate, long UserID)
        {
            // Status 1 items of one publisher.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 1 AND PublishID = " + UserID + " AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        #endregion

        #region 按部门统计

        /// <summary>
        /// 按部门统计
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <returns></returns>
        public DataTable CountByOU(string StartDate, string EndDate)
        {
            // Finds the departments of non-deleted publishers who have status 1 or 2 items in the
            // range. Items whose publisher is deleted or missing from UT_SYS_User produce no
            // department row.
            string sqlstr = "SELECT distinct UT_SYS_User.OUID FROM UT_Info_WebInfo INNER JOIN UT_SYS_User ON UT_Info_WebInfo.PublishID = UT_SYS_User.UserID " +
                "WHERE UT_Info_WebInfo.IsDeleted = 0 AND UT_SYS_User.IsDeleted = 0 AND UT_Info_WebInfo.Status IN (1,2) AND DATEDIFF(day,'"
                + SqlEscape(StartDate) + "',UT_Info_WebInfo.AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',UT_Info_WebInfo.AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            DataTable dtsum = new DataTable();
            dtsum.Columns.Add("ColumnName", typeof(string));
            dtsum.Columns.Add("UserName", typeof(string));
            dtsum.Columns.Add("OUName", typeof(string));
            dtsum.Columns.Add("CountAll", typeof(string));
            dtsum.Columns.Add("CountPass", typeof(string));
            dtsum.Columns.Add("CountStay", typeof(string));

            for (int i = 0; i < dt.Rows.Count; i++)
            {
                DataRow drm = dtsum.NewRow();
                // The department name is loaded by OUID for the OUName column.
                OUEntity ENTo = new OUEntity(NDConvert.ToInt64(dt.Rows[i]["OUID"].ToString()));
                drm["ColumnName"] = "";
                drm["UserName"] = "";
                drm["OUName"] = ENTo.OUName;
                drm["CountAll"] = GetCountAllOU(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["OUID"].ToString()));
                drm["CountPass"] = GetCountPassOU(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["OUID"].ToString()));
                drm["CountStay"] = GetCountStayOU(StartDate, EndDate, NDConvert.ToInt64(dt.Rows[i]["OUID"].ToString()));
                dtsum.Rows.Add(drm);
            }

            return dtsum;
        }

        /// <summary>
        /// 信息总数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="OUID"></param>
        /// <returns></returns>
        private string GetCountAllOU(string StartDate, string EndDate, long OUID)
        {
            // Counts items whose publisher is a non-deleted user of the department. The subquery
            // gathers every such user, so one department row sums all its members.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status IN (1,2) AND PublishID IN (SELECT UserID FROM UT_SYS_User WHERE IsDeleted = 0 AND OUID = " + OUID + ") AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 审核数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="OUID"></param>
        /// <returns></returns>
        private string GetCountPassOU(string StartDate, string EndDate, long OUID)
        {
            // Status 2 items of the department's non-deleted users.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 2 AND PublishID IN (SELECT UserID FROM UT_SYS_User WHERE IsDeleted = 0 AND OUID = " + OUID + ") AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        /// <summary>
        /// 未审数
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <param name="OUID"></param>
        /// <returns></returns>
        private string GetCountStayOU(string StartDate, string EndDate, long OUID)
        {
            // Status 1 items of the department's non-deleted users.
            string sqlstr = "SELECT COUNT(*) FROM UT_Info_WebInfo WHERE IsDeleted = 0 AND Status = 1 AND PublishID IN (SELECT UserID FROM UT_SYS_User WHERE IsDeleted = 0 AND OUID = " + OUID + ") AND DATEDIFF(day,'" + SqlEscape(StartDate) + "',AddDate) >= 0 AND DATEDIFF(day,'" + SqlEscape(EndDate) + "',AddDate) <= 0";

            DataTable dt = NDDBAccess.Fill(sqlstr);

            return dt.Rows[0][0].ToString();
        }

        #endregion

        #endregion
    }
}
