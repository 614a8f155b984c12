/*
 * Reads the not-deleted rows of UT_Info_WebInfo, either all at once or one page at a time, and
 * passes WebInfoEntity objects to NDEntityCtl for insert, update and delete; deleting by ids
 * builds an entity for each id that holds only InfoID.
 */
using System;
using System.Data ;
using System.Web;
using Solverio ;
using Solverio.Helper;
namespace BLL
{
	/// <summary>
	/// Web information entities go unchanged to NDEntityCtl for insert, update and delete; nothing
	/// is checked here first.
	/// </summary>
	public class WebInfoRule
	{
		public WebInfoRule()
		{
		}
		public DataTable GetAllData()
		{
			return NDDBAccess.Fill("SELECT * FROM UT_Info_WebInfo WHERE IsDeleted = 0");
          }
        public DataSet GetAllData(long empID, int pageIndex, int pageSize )
        {
            return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_Info_WebInfo WHERE IsDeleted = 0", pageIndex, pageSize, "", "");
        }
		public void Add(WebInfoEntity entity)
		{
            	NDEntityCtl.Insert(entity) ;
		}

		public void Update(WebInfoEntity entity)
		{
			NDEntityCtl.Update(entity) ;
		}
	
		public void Delete(WebInfoEntity entity)
		{
			NDEntityCtl.Delete(entity);
		}

		/// <summary>
		/// An empty array deletes nothing and a null one throws; each id goes through its own
		/// Delete call, in array order.
		/// </summary>
		public void Delete(Int64 [] ids)
		{
			foreach (long id in ids)
			{
				WebInfoEntity entity = new WebInfoEntity();
				entity.InfoID = id;
				Delete(entity);
			}
		}
	}
}
