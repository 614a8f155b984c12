using System;
using System.Data ;
using System.Web;
using Solverio ;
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
			return null ;
          }
        public DataSet GetAllData(long empID, int pageIndex, int pageSize )
        {
            return null;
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

		public void Delete(Int64 [] ids)
		{

		}
	}
}
