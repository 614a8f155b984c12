using System;
using System.Data ;
using System.Web;
using Solverio ;

namespace BLL
{
	/// <summary>
	/// Code details are passed as they are to NDEntityCtl for insert, update and delete, with no
	/// extra checks here.
	/// </summary>
	public class CodeDetailRule
	{
		public CodeDetailRule()
		{
		}
		public DataTable GetAllData()
		{
			return null ;
		}
        public DataSet GetAllData(long empID, int pageIndex, int pageSize)
        {
            return null;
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

		}
	}

}
