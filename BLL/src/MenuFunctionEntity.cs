/*
 * Maps a row of UT_SYS_MenuFunction to an auto-increment ID and a name. The key constructor sets
 * MenuFunctionID before calling SelectByPKeys. The parameterless one leaves ID 0 and an empty
 * name, and the tests read the ID after Add.
 */
using Solverio;

namespace BLL
{
	//菜单功能
	[TableName("UT_SYS_MenuFunction")]
	public class MenuFunctionEntity : BaseEntity
	{
		#region private variables
		private long _menuFunctionID = 0;
		private string _menuFunctionName = "";
		#endregion

		public MenuFunctionEntity(){}

		public MenuFunctionEntity(long menuFunctionID):this()
		{
			this._menuFunctionID = menuFunctionID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("MenuFunctionID")]
		public long MenuFunctionID
		{
			get { return _menuFunctionID; }
			set { _menuFunctionID = value; }
		}
		[ColumnName("MenuFunctionName")]
		public string MenuFunctionName
		{
			get { return _menuFunctionName; }
			set { _menuFunctionName = value; }
		}
		#endregion
	}
}
