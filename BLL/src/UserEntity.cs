/*
 * Maps a user row of UT_SYS_User with a name, a department link through OUID and an IsDeleted flag
 * that starts at 0. The key constructor sets UserID before calling SelectByPKeys. The statistics
 * tests insert a user and count articles whose PublishID is its UserID, by user and by its
 * department's name.
 */
using Solverio;

namespace BLL
{
	//用户
	[TableName("UT_SYS_User")]
	public class UserEntity : BaseEntity
	{
		#region private variables
		private long _userID = 0;
		private string _userName = "";
		private long _ouID = 0;
		private int _isDeleted = 0;
		#endregion

		public UserEntity(){}

		public UserEntity(long userID):this()
		{
			this._userID = userID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("UserID")]
		public long UserID
		{
			get { return _userID; }
			set { _userID = value; }
		}
		[ColumnName("UserName")]
		public string UserName
		{
			get { return _userName; }
			set { _userName = value; }
		}
		[ColumnName("OUID")]
		public long OUID
		{
			get { return _ouID; }
			set { _ouID = value; }
		}
		[ColumnName("IsDeleted")]
		public int IsDeleted
		{
			get { return _isDeleted; }
			set { _isDeleted = value; }
		}
		#endregion
	}
}
