/*
 * Maps a row of UT_SYS_CodeDetail, a named entry tied to a code by CodeID, through BaseEntity's
 * attribute-bound properties. The key constructor sets CodeDetailID before calling SelectByPKeys,
 * and the tests read the auto-increment ID back after Add.
 */
using Solverio;

namespace BLL
{
	//代码明细
	[TableName("UT_SYS_CodeDetail")]
	public class CodeDetailEntity : BaseEntity
	{
		#region private variables
		private long _codeDetailID = 0;
		private long _codeID = 0;
		private string _codeDetailName = "";
		#endregion

		public CodeDetailEntity(){}

		public CodeDetailEntity(long codeDetailID):this()
		{
			this._codeDetailID = codeDetailID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("CodeDetailID")]
		public long CodeDetailID
		{
			get { return _codeDetailID; }
			set { _codeDetailID = value; }
		}
		[ColumnName("CodeID")]
		public long CodeID
		{
			get { return _codeID; }
			set { _codeID = value; }
		}
		[ColumnName("CodeDetailName")]
		public string CodeDetailName
		{
			get { return _codeDetailName; }
			set { _codeDetailName = value; }
		}
		#endregion
	}
}
