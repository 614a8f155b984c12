/*
 * Reads UT_Info_OnlineResearch rows with IsDeleted = 0, filtering on the numbers that CommonEnum
 * gives for Status and IsIndex. Two static checks count matching rows and turn the count into a
 * yes/no answer.
 */
using System;
using Solverio;
using System.Data;

namespace BLL
{
    /// <summary>
    /// 在线调研查询数据访问
    /// </summary>
    public class OnlineResearchQuery
    {
        /// <summary>
        /// 在线调查列表
        /// </summary>
        /// <returns></returns>
        public DataTable GetOnlineResearchAll()
        {
            // StatusName and IsIndexName add display labels: Status 1 shows as online, and IsIndex
            // 0 shows as yes and 1 as no, matching IsIndexShow.Index = 0.
            string strQuery = @"SELECT *,CASE Status WHEN 1 THEN '在线' WHEN '2' THEN '关闭' END AS StatusName,CASE IsIndex WHEN 0 THEN '是' WHEN 1 THEN '否' END AS IsIndexName FROM UT_Info_OnlineResearch WHERE IsDeleted = 0";
            return NDDBAccess.Fill(strQuery);
        }

        public static bool GetOnlineStatus()
        {
            string strQuery = @"SELECT Count(*) FROM UT_Info_OnlineResearch WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.ResearchStatus.Online + "";


            DataTable dt = NDDBAccess.Fill(strQuery);
            // COUNT(*) always yields one row, so Rows[0][0] exists. The result is true when at
            // most one research is online, so a count of 1 gives true and 2 gives false.
            if (NDConvert.ToInt32(dt.Rows[0][0].ToString()) < 2)
            {
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// 正常状态在线调查列表
        /// </summary>
        /// <returns></returns>
        public DataTable GetOnlineResearch()
        {
            string strQuery = @"SELECT * FROM UT_Info_OnlineResearch WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.ResearchStatus.Online;
            return NDDBAccess.Fill(strQuery);
        }

        /// <summary>
        /// 获取首页调研列表
        /// </summary>
        /// <returns></returns>
        public DataTable GetOnlineResearchIndex()
        {
            string strQuery = @"SELECT * FROM UT_Info_OnlineResearch WHERE IsDeleted = 0 AND IsIndex = " + (int)CommonEnum.IsIndexShow.Index + " AND Status = " + (int)CommonEnum.ResearchStatus.Online + @"";


            return NDDBAccess.Fill(strQuery);
        }

        /// <summary>
        /// 是否不存在首页显示的调研
        /// </summary>
        /// <returns></returns>
        public static bool IsIndexTrue()
        {
            string strQuery = @"SELECT COUNT(*) FROM UT_Info_OnlineResearch WHERE IsDeleted = 0 AND Status = " + (int)CommonEnum.ResearchStatus.Online + " AND IsIndex = " + (int)CommonEnum.IsIndexShow.Index + @"";
            DataTable dt = NDDBAccess.Fill(strQuery);
            // True only when no online research is marked for the front page: a count of 0 gives
            // true, and any count of 1 or more gives false.
            if (NDConvert.ToInt32(dt.Rows[0][0].ToString()) < 1)
            {
                return true;
            }
            else
                return false;
        }
    }
}
