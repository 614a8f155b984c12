/*
 * Reads and changes the UT_SYS_GroupRight table: GetAllData returns all rows or one page, and Add,
 * Update and Delete forward a RightEntity to NDEntityCtl.
 */
using System;
using System.Data ;
using System.Web;
using Solverio ;
using Solverio.Helper;

namespace BLL
{
	public class RightRule
	{
		public RightRule()
		{
		}
		public DataTable GetAllData()
		{
			return NDDBAccess.Fill("SELECT * FROM UT_SYS_GroupRight");
		}
        public DataSet GetAllData(long empID, int pageIndex, int pageSize)
        {
            return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_SYS_GroupRight", pageIndex, pageSize, "", "");
        }
		public void Add( RightEntity entity )
		{
			NDEntityCtl.Insert(entity);
		}

		public void Update( RightEntity entity )
		{
			NDEntityCtl.Update( entity ) ;
		}
	
		public void Delete( RightEntity entity )
		{
			NDEntityCtl.Delete( entity );
		}

		public void Delete( Int64 [] ids )
		{
			// Each id becomes a new RightEntity with only RightID set and is deleted on its own;
			// an empty array does nothing.
			foreach (long id in ids)
			{
				RightEntity entity = new RightEntity();
				entity.RightID = id;
				Delete(entity);
			}
		}
	}

}
