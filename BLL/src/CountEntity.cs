/*
 * Maps one row of the UT_Info_Count counter table, whose CountID column is marked as the
 * auto-increment primary key, to a BaseEntity subclass.
 */
using System.Web;
using Solverio ;

namespace BLL
{
	//计数器
	[TableName("UT_Info_Count")]
		public class CountEntity : BaseEntity
		{
		#region private variables
        private long _countID = 0;
        private long _countNum = 0;
        #endregion

			public CountEntity(){}

			public CountEntity(long countID):this()
			{
				// The key is set first because SelectByPKeys runs right after, on this instance.
				this._countID = countID;
				this.SelectByPKeys();
			}

		#region public accessor		
		
		[ColumnAutoIncrement(true ), ColumnPrimaryKey(true), ColumnName("CountID")]
		public long CountID
		{
			get { return _countID; }
			set
			{_countID = value;} 
		} 
		[ColumnName("CountNum")]
		public long CountNum
		{
			get { return _countNum; }
			set
			{_countNum = value;} 
		} 
		#endregion ENDPUBLIC
	}
}
