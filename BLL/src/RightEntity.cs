/*
 * Maps a row of UT_SYS_GroupRight that pairs a group with a menu. The key constructor sets RightID
 * before calling SelectByPKeys. The tests delete single rights by the RightID read after Add,
 * while GroupRightQuery lists and clears them by GroupID.
 */
using Solverio;

namespace BLL
{
	//用户组权限
	[TableName("UT_SYS_GroupRight")]
	public class RightEntity : BaseEntity
	{
		#region private variables
		private long _rightID = 0;
		private long _groupID = 0;
		private long _menuID = 0;
		#endregion

		public RightEntity(){}

		public RightEntity(long rightID):this()
		{
			this._rightID = rightID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("RightID")]
		public long RightID
		{
			get { return _rightID; }
			set { _rightID = value; }
		}
		[ColumnName("GroupID")]
		public long GroupID
		{
			get { return _groupID; }
			set { _groupID = value; }
		}
		[ColumnName("MenuID")]
		public long MenuID
		{
			get { return _menuID; }
			set { _menuID = value; }
		}
		#endregion
	}
}
