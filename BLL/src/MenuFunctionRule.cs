/*
 * Reads the UT_SYS_MenuFunction table, whole or paged through NDHelperWebControl, and forwards
 * menu function inserts, updates and deletes to NDEntityCtl, including a bulk delete by ID.
 */
using System;
using System.Data ;
using System.Web;
using Solverio ;
using Solverio.Helper;

namespace BLL
{
	/// <summary>
	/// Menu functions are written by passing the entity unchanged to NDEntityCtl; no validation
	/// happens at this layer.
	/// </summary>
	public class MenuFunctionRule
	{
		public MenuFunctionRule()
		{
		}
		public DataTable GetAllData()
		{
			return NDDBAccess.Fill("SELECT * FROM UT_SYS_MenuFunction");
		}
        public DataSet GetAllData(long empID, int pageIndex, int pageSize)
        {
            return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_SYS_MenuFunction", pageIndex, pageSize, "", "");
        }
		public void Add( MenuFunctionEntity entity )
		{
			NDEntityCtl.Insert(entity) ;
		}

		public void Update( MenuFunctionEntity entity )
		{
			NDEntityCtl.Update( entity );
		}
	
		public void Delete( MenuFunctionEntity entity )
		{
			NDEntityCtl.Delete( entity );
		}

		public void Delete( Int64 [] ids )
		{
			// An empty array deletes nothing; an exception stops the loop, and deletes already
			// made are not undone here.
			foreach (long id in ids)
			{
				// Each ID gets a fresh entity with only MenuFunctionID set before the call.
				MenuFunctionEntity entity = new MenuFunctionEntity();
				entity.MenuFunctionID = id;
				Delete(entity);
			}
		}
	}

}
