/*
 * Maps one row of UT_Info_DownLinkType through attributes on a BaseEntity. The parameterless
 * constructor gives an entity with ID 0 and an empty name, and the ID constructor loads a stored
 * row.
 */
using Solverio;

namespace BLL
{
    [TableName("UT_Info_DownLinkType")]
    public class DownLinkTypeEntity : BaseEntity
    {
        public DownLinkTypeEntity() : base()
        {

        }

        /// <summary>
        /// The key must be assigned before SelectByPKeys runs, since that call works from the
        /// primary-key column marked below.
        /// </summary>
        public DownLinkTypeEntity(long downLinkTypeID) : this()
        {
            this._downLinkTypeID = downLinkTypeID;

            base.SelectByPKeys();
        }

        #region 成员变量

        private long _downLinkTypeID = 0; // 类别ID
        private string _downLinkTypeName = ""; // 类别名称

        #endregion

        #region 属性

        [ColumnPrimaryKey(true)]
        [ColumnAutoIncrement(true)]
        [ColumnName("DownLinkTypeID")]
        public long DownLinkTypeID
        {
            get
            {
                return _downLinkTypeID;
            }
            set
            {
                _downLinkTypeID = value;
            }
        }

        /// <summary>
        /// 类别名称
        /// </summary>
        [ColumnName("DownLinkTypeName")]
        public string DownLinkTypeName
        {
            get
            {
                return _downLinkTypeName;
            }
            set
            {
                _downLinkTypeName = value;
            }
        }

        #endregion
    }

}
