using System;

namespace BLL
{
    /// <summary>
    /// Shared integer codes. OnlineResearchQuery writes the ResearchStatus and IsIndexShow values
    /// straight into its SQL, so renumbering them changes which survey rows it matches.
    /// IsIndexShow.Index is 0 (shown on the home page) and NotIndex is 1.
    /// </summary>
    public class CommonEnum
    {
        /// <summary>
        /// Uses the same 1/2 numbering as OUType.
        /// </summary>
        public enum MenuType
        {
            /// <summary>
            /// 内部管理菜单
            /// </summary>
            Inner = 1,

            /// <summary>
            /// 外部用户菜单
            /// </summary>
            Outer = 2
        }

        /// <summary>
        /// Values are explicit and none is 0, so default(InfoStatus) matches no named state.
        /// </summary>
        public enum InfoStatus
        {
            Save = 1,
            Publish = 2,
            Pause = 3,
            Submit = 4
        }

        /// <summary>
        /// Every value is explicit, so adding or reordering members does not change existing codes.
        /// </summary>
        public enum InfoType
        {
            /// <summary>
            /// 资讯新闻
            /// </summary>
            zxjj = 1,
            /// <summary>
            /// 推送培训
            /// </summary>
            tspx = 2,
            /// <summary>
            /// 活动通道
            /// </summary>
            hdtd = 3,
            /// <summary>
            /// 地区品牌
            /// </summary>
            dqpp = 4,
            /// <summary>
            /// 行业法规
            /// </summary>
            hyfw = 5,
            /// <summary>
            /// 下载
            /// </summary>
            xxksj = 6
        }

        /// <summary>
        /// Explicit values 1 to 4; a new member needs its own explicit number to keep these stable.
        /// </summary>
        public enum FileCategory
        {
            /// <summary>
            /// 各类下载
            /// </summary>
            mwxz = 1,
            /// <summary>
            /// 行业法规
            /// </summary>
            hdzl = 2,
            /// <summary>
            /// 专题活动
            /// </summary>
            pxzl = 3,

            /// <summary>
            /// 办法层
            /// </summary>
            bmb = 4,
        }

        /// <summary>
        /// Only Admin is numbered; InnerUser and OuterUser take 2 and 3 from their position, so
        /// inserting a member above them shifts their codes.
        /// </summary>
        public enum UserType
        {
            /// <summary>
            /// 管理员
            /// </summary>
            Admin = 1,
            /// <summary>
            /// 内部员工
            /// </summary>
            InnerUser,
            /// <summary>
            /// 外部用户
            /// </summary>
            OuterUser
        }

        /// <summary>
        /// Codes 1 to 17 are all explicit. CulturePeople (6) and CultureTalents (14) are separate
        /// codes even though their summaries read the same.
        /// </summary>
        public enum InfoCategory
        {
            /// <summary>
            /// 文化组织概况
            /// </summary>
            OrgGeneral = 1,
            /// <summary>
            /// 政务公开
            /// </summary>
            GovPublic = 2,
            /// <summary>
            /// 【为民服务】
            /// </summary>
            PeopleService = 3,
            /// <summary>
            /// 【通知公告】
            /// </summary>
            PublicNotice = 4,
            /// <summary>
            /// 【文化动态】
            /// </summary>
            CultureTrends = 5,
            /// <summary>
            /// 【文化人才】
            /// </summary>
            CulturePeople = 6,
            /// <summary>
            /// 【文化产业】
            /// </summary>
            CultureIndustry = 7,

            /// <summary>
            /// 【文化遗产】
            /// </summary>
            CultureHeritage = 8,

            /// <summary>
            /// 【广播电视】
            /// </summary>
            BroadcastTele = 9,

            /// <summary>
            /// 【报纸期刊】
            /// </summary>
            NewsMedia = 10,

            /// <summary>
            /// 【文化创作】
            /// </summary>
            CultureWrite = 11,

            /// <summary>
            /// 【文化市场】
            /// </summary>
            CultureMarket = 12,
            /// <summary>
            /// 【文化交流】
            /// </summary>
            CultureExchange = 13,
            /// <summary>
            /// 【文化人才】
            /// </summary>
            CultureTalents = 14,
            /// <summary>
            /// 【文化研究】
            /// </summary>
            CultureResearch = 15,
            /// <summary>
            /// 【专题策划】
            /// </summary>
            CultureTopic = 16,
            /// <summary>
            /// 【公众监督】
            /// </summary>
            PublicScrutiny = 17

        }

       
        /// <summary>
        /// 是否在首页显示
        /// </summary>
        public enum IsIndexShow
        {
            /// <summary>
            /// 首页显示
            /// </summary>
            Index=  0,

            /// <summary>
            /// 不在首页显示
            /// </summary>
            NotIndex
        }

        /// <summary>
        /// 广告状态
        /// </summary>
        public enum AdStatus
        {
            /// <summary>
            /// 正常显示
            /// </summary>
            Online=1,
            /// <summary>
            /// 关闭
            /// </summary>
            Close
        }

        /// <summary>
        /// 在线调研状态
        /// </summary>
        public enum ResearchStatus
        {
            /// <summary>
            /// 正常显示
            /// </summary>
            Online=1,
            /// <summary>
            /// 关闭
            /// </summary>
            Close
        }
        /// <summary>
        /// Same 1 = Inner, 2 = Outer numbering as MenuType.
        /// </summary>
        public enum OUType
        {
            /// <summary>
            /// 内部
            /// </summary>
            Inner = 1,

            /// <summary>
            /// 外部
            /// </summary>
            Outer = 2
        }

        /// <summary>
        /// 操作状态枚举
        /// </summary>
        public enum OperationEnum
        {   
            /// <summary>
            /// 默认状态 
            /// </summary>
            DEFAULT = 0,
            /// <summary>
            /// 增加
            /// </summary>
            INSERT = 1,
            /// <summary>
            /// 修改
            /// </summary>
            UPDATE = 2,
            /// <summary>
            /// 删除
            /// </summary>
            DELETE = 3,
            /// <summary>
            /// 浏览
            /// </summary>
            VIEW =4,
            /// <summary>
            /// 搜索
            /// </summary>
            SEARCH =5,
            /// <summary>
            /// 高级搜索
            /// </summary>
            ADVSEARCH =6,
            /// <summary>
            /// 授权
            /// </summary>
            Auth=7,
            /// <summary>
            /// 审核
            /// </summary>
            Affirm =8
        }
    }
}
