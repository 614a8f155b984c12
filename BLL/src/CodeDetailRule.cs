/*
 * Wraps reads and writes of the UT_SYS_CodeDetail table: the two GetAllData overloads query it
 * directly, whole or paged, while Add, Update and Delete pass a CodeDetailEntity to NDEntityCtl.
 */
using System;
using System.Data ;
using System.Web;
using Solverio ;
using Solverio.Helper;

namespace BLL
{
	public class CodeDetailRule
	{
		public CodeDetailRule()
		{
		}
		public DataTable GetAllData()
		{
			return NDDBAccess.Fill("SELECT * FROM UT_SYS_CodeDetail");
		}
        public DataSet GetAllData(long empID, int pageIndex, int pageSize)
        {
            return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_SYS_CodeDetail", pageIndex, pageSize, "", "");
        }
		public void Add( CodeDetailEntity entity )
		{
			NDEntityCtl.Insert(entity) ;
		}

		public void Update( CodeDetailEntity entity )
		{
			NDEntityCtl.Update( entity );
		}
	
		public void Delete( CodeDetailEntity entity )
		{
			NDEntityCtl.Delete( entity );
		}

		public void Delete( Int64 [] ids )
		{
			// An empty array deletes nothing; each id gets its own Delete call.
			foreach (long id in ids)
			{
				CodeDetailEntity entity = new CodeDetailEntity();
				entity.CodeDetailID = id;
				Delete(entity);
			}
		}
	}

}
