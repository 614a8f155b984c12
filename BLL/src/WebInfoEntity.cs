/*
 * Maps an article row of UT_Info_WebInfo: its category, text fields, publisher, dates, and the
 * integer flags that the article queries filter and sort on. The key constructor sets InfoID
 * before calling SelectByPKeys, and the tests read InfoID after Add to refer to the new row.
 */
using System;
using Solverio;

namespace BLL
{
	//信息
	[TableName("UT_Info_WebInfo")]
	public class WebInfoEntity : BaseEntity
	{
		#region private variables
		private long _infoID = 0;
		private string _title = "";
		private long _infoCategoryID = 0;
		private string _infoSource = "";
		private string _infoIntroduce = "";
		private string _infoContent = "";
		private string _noteDescribe = "";
		private string _publisher = "";
		/// <summary>
		/// The statistics by user and by department count articles through this ID.
		/// </summary>
		private long _publishID = 0;
		/// <summary>
		/// Dates start at DateTime.MinValue, so an article added without them sorts after the dated
		/// ones in the newest-first lists.
		/// </summary>
		private DateTime _addDate = DateTime.MinValue;
		private DateTime _pubDate = DateTime.MinValue;
		/// <summary>
		/// In the tests, 1 reads as 提交 and counts in CountStay, and 2 counts in CountPass and
		/// appears on the site lists. 4 is left out of the statistics, and 5 out of the back-office
		/// lists.
		/// </summary>
		private int _status = 0;
		/// <summary>
		/// 1 pins an article ahead of newer ones in the category lists, though not in GetZJGX.
		/// </summary>
		private int _isTop = 0;
		/// <summary>
		/// 1 puts the article in the picture lists.
		/// </summary>
		private int _isMiniature = 0;
		private string _miniatureFileName = "";
		/// <summary>
		/// 1 puts the article in GetGDXW.
		/// </summary>
		private int _isGun = 0;
		private int _clickRate = 0;
		private int _isDeleted = 0;
		#endregion

		public WebInfoEntity(){}

		public WebInfoEntity(long infoID):this()
		{
			this._infoID = infoID;
			this.SelectByPKeys();
		}

		#region public accessor
		[ColumnAutoIncrement(true), ColumnPrimaryKey(true), ColumnName("InfoID")]
		public long InfoID
		{
			get { return _infoID; }
			set { _infoID = value; }
		}
		[ColumnName("Title")]
		public string Title
		{
			get { return _title; }
			set { _title = value; }
		}
		[ColumnName("InfoCategoryID")]
		public long InfoCategoryID
		{
			get { return _infoCategoryID; }
			set { _infoCategoryID = value; }
		}
		[ColumnName("InfoSource")]
		public string InfoSource
		{
			get { return _infoSource; }
			set { _infoSource = value; }
		}
		[ColumnName("InfoIntroduce")]
		public string InfoIntroduce
		{
			get { return _infoIntroduce; }
			set { _infoIntroduce = value; }
		}
		[ColumnName("InfoContent")]
		public string InfoContent
		{
			get { return _infoContent; }
			set { _infoContent = value; }
		}
		[ColumnName("NoteDescribe")]
		public string NoteDescribe
		{
			get { return _noteDescribe; }
			set { _noteDescribe = value; }
		}
		[ColumnName("Publisher")]
		public string Publisher
		{
			get { return _publisher; }
			set { _publisher = value; }
		}
		[ColumnName("PublishID")]
		public long PublishID
		{
			get { return _publishID; }
			set { _publishID = value; }
		}
		[ColumnName("AddDate")]
		public DateTime AddDate
		{
			get { return _addDate; }
			set { _addDate = value; }
		}
		[ColumnName("PubDate")]
		public DateTime PubDate
		{
			get { return _pubDate; }
			set { _pubDate = value; }
		}
		[ColumnName("Status")]
		public int Status
		{
			get { return _status; }
			set { _status = value; }
		}
		[ColumnName("IsTop")]
		public int IsTop
		{
			get { return _isTop; }
			set { _isTop = value; }
		}
		[ColumnName("IsMiniature")]
		public int IsMiniature
		{
			get { return _isMiniature; }
			set { _isMiniature = value; }
		}
		[ColumnName("MiniatureFileName")]
		public string MiniatureFileName
		{
			get { return _miniatureFileName; }
			set { _miniatureFileName = value; }
		}
		[ColumnName("IsGun")]
		public int IsGun
		{
			get { return _isGun; }
			set { _isGun = value; }
		}
		[ColumnName("ClickRate")]
		public int ClickRate
		{
			get { return _clickRate; }
			set { _clickRate = value; }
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
