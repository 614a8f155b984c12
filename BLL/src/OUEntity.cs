/*
 * Maps a department row of UT_SYS_OU. Users point to it through their OUID, and the statistics by
 * department report its name. The key constructor sets OUID before calling SelectByPKeys.
 */
using Solverio;

namespace BLL
{
	//部门
	[TableName("UT_SYS_OU")]
	public class OUEntity : BaseEntity
	{
		#region private variables
		private long _ouID = 0;
		private string _ouName = "";
		#endregion

		public OUEntity(){}

		public OUEntity(long ouID):this()
		{
			this._ouID = ouID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("OUID")]
		public long OUID
		{
			get { return _ouID; }
			set { _ouID = value; }
		}
		[ColumnName("OUName")]
		public string OUName
		{
			get { return _ouName; }
			set { _ouName = value; }
		}
		#endregion
	}
}
