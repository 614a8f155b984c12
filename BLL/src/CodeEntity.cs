/*
 * Maps a row of UT_SYS_Code, a named code whose entries in UT_SYS_CodeDetail point back to it
 * through CodeID. The key constructor sets CodeID before calling SelectByPKeys. New entities start
 * with ID 0 and an empty name.
 */
using Solverio;

namespace BLL
{
	//代码
	[TableName("UT_SYS_Code")]
	public class CodeEntity : BaseEntity
	{
		#region private variables
		private long _codeID = 0;
		private string _codeName = "";
		#endregion

		public CodeEntity(){}

		public CodeEntity(long codeID):this()
		{
			this._codeID = codeID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("CodeID")]
		public long CodeID
		{
			get { return _codeID; }
			set { _codeID = value; }
		}
		[ColumnName("CodeName")]
		public string CodeName
		{
			get { return _codeName; }
			set { _codeName = value; }
		}
		#endregion
	}
}
