/*
 * Maps a row of UT_SYS_ColumnFunction to an auto-increment ID and a name. The key constructor sets
 * the ID before calling SelectByPKeys, and the tests read a renamed entry back through it. A new
 * entity starts at ID 0 with an empty name.
 */
using Solverio;

namespace BLL
{
	//栏目功能
	[TableName("UT_SYS_ColumnFunction")]
	public class ColumnFunctionEntity : BaseEntity
	{
		#region private variables
		private long _columnFunctionID = 0;
		private string _columnFunctionName = "";
		#endregion

		public ColumnFunctionEntity(){}

		public ColumnFunctionEntity(long columnFunctionID):this()
		{
			this._columnFunctionID = columnFunctionID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("ColumnFunctionID")]
		public long ColumnFunctionID
		{
			get { return _columnFunctionID; }
			set { _columnFunctionID = value; }
		}
		[ColumnName("ColumnFunctionName")]
		public string ColumnFunctionName
		{
			get { return _columnFunctionName; }
			set { _columnFunctionName = value; }
		}
		#endregion
	}
}
