/*
 * Maps a category row of UT_Info_WebInfoCategory. Categories form a tree through
 * ParentInfoCategoryID, with 0 for a top-level category, and WebInfoCategoryQuery skips rows whose
 * IsDeleted is not 0. The key constructor sets InfoCategoryID before calling SelectByPKeys, and
 * the tests read that ID after Add to use it as a parent.
 */
using Solverio;

namespace BLL
{
	//栏目
	[TableName("UT_Info_WebInfoCategory")]
	public class WebInfoCategoryEntity : BaseEntity
	{
		#region private variables
		private long _infoCategoryID = 0;
		private string _infoCategoryName = "";
		private long _parentInfoCategoryID = 0;
		private int _isDeleted = 0;
		#endregion

		public WebInfoCategoryEntity(){}

		public WebInfoCategoryEntity(long infoCategoryID):this()
		{
			this._infoCategoryID = infoCategoryID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("InfoCategoryID")]
		public long InfoCategoryID
		{
			get { return _infoCategoryID; }
			set { _infoCategoryID = value; }
		}
		[ColumnName("InfoCategoryName")]
		public string InfoCategoryName
		{
			get { return _infoCategoryName; }
			set { _infoCategoryName = value; }
		}
		[ColumnName("ParentInfoCategoryID")]
		public long ParentInfoCategoryID
		{
			get { return _parentInfoCategoryID; }
			set { _parentInfoCategoryID = value; }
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
