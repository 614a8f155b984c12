/*
 * Wraps the UT_SYS_ColumnFunction table: reads run raw SQL that returns every row or one page of
 * rows, while insert, update and delete pass the entity to NDEntityCtl.
 */
using System.Web.UI.WebControls;
using System.Data;
using Solverio;
using Solverio.Helper;

namespace BLL
{
	/// <summary>
	/// ColumnFunction 业务逻辑类
	/// </summary>
	public class ColumnFunctionRule
	{
		public ColumnFunctionRule()
		{
		}


		/// <summary>
		/// 获取所有ColumnFunction数据
		/// </summary>
		/// <returns></returns>
		public DataTable GetAllData()
		{
            return NDDBAccess.Fill("SELECT * FROM UT_SYS_ColumnFunction");
		}

        /// <summary>
        /// Pages the same unfiltered query through GetDataByPagerSP, where only pageIndex and
        /// pageSize shape the result.
        /// </summary>
        public DataSet GetAllData(long empID,int pageIndex,int pageSize)
        {
           return NDHelperWebControl.GetDataByPagerSP("SELECT * FROM UT_SYS_ColumnFunction", pageIndex, pageSize, "", "");
        }

		/// <summary>
		/// 增加
		/// </summary>
		/// <param name="entity"></param>
		public void Add(ColumnFunctionEntity entity)
		{

            NDEntityCtl.Insert(entity);

		}

		/// <summary>
		/// 修改
		/// </summary>
		/// <param name="entity"></param>
		public void Update(ColumnFunctionEntity entity)
		{

            NDEntityCtl.Update(entity);

		}

		/// <summary>
		/// 删除
		/// </summary>
		/// <param name="entity"></param>
		public void Delete(ColumnFunctionEntity entity)
		{

            NDEntityCtl.Delete(entity);

		}

        /// <summary>
        /// Deletes ids one at a time: each gets a fresh entity with only ColumnFunctionID set,
        /// passed to the single-entity Delete. An empty array deletes nothing, and an exception on
        /// one id stops the loop before later ids.
        /// </summary>
        public void Delete(long[] ids)
        {
            foreach (long id in ids)
            {
                ColumnFunctionEntity entity = new ColumnFunctionEntity();
                entity.ColumnFunctionID = id;
                Delete(entity);
            }
        }
    }
	}
