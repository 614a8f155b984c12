/*
 * Same pattern for the UT_SYS_Code table: GetAllData reads every row or, through the paged helper,
 * one page, and the entity methods hand a CodeEntity to NDEntityCtl.
 */
using System;
using System.Data ;
using System.Web;
using Solverio ;
using Solverio.Helper;

namespace BLL
{
	public class CodeRule
	{
		public CodeRule()
		{
		}
		public DataTable GetAllData()
		{
			return NDDBAccess.Fill("SELECT * FROM UT_SYS_Code");
		}
        public DataSet GetAllData(long empID, int pageIndex, int pageSize)
        {
            return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_SYS_Code", pageIndex, pageSize, "", "");
        }
		public void Add( CodeEntity entity )
		{
			NDEntityCtl.Insert(entity) ;
		}

		public void Update( CodeEntity entity )
		{
			NDEntityCtl.Update( entity );
		}
	
		public void Delete( CodeEntity entity )
		{
			NDEntityCtl.Delete( entity );
		}

		public void Delete( Int64 [] ids )
		{
			foreach (long id in ids)
			{
				// A fresh entity carrying only CodeID is built per id, so nothing else is set
				// before deletion.
				CodeEntity entity = new CodeEntity();
				entity.CodeID = id;
				Delete(entity);
			}
		}
	}
}
