/*
 * Reads and clears the menu rights of one user group in UT_SYS_GroupRight, keyed only by GroupID.
 */
using System.Data;
using Solverio;

namespace BLL
{
    public class GroupRightQuery
    {
        /// <summary>
        /// 获取用户组权限
        /// </summary>
        /// <param name="GroupID"></param>
        /// <returns></returns>
        public DataTable GetGroupRight(long GroupID)
        {
            // The numeric ID is appended as text, so GroupID 5 gives "WHERE GroupID=5", and the
            // result has a single MenuID column.
            string strQuery = string.Concat("SELECT MenuID FROM UT_SYS_GroupRight ", "WHERE GroupID=", GroupID);
            return NDDBAccess.Fill(strQuery);
        }

        /// <summary>
        /// 删除用户组权限
        /// </summary>
        /// <param name="GroupID"></param>
        public void DeleteGroupRight(long GroupID)
        {

            // Removes every right row of the group at once.
            string strQuery = string.Concat("DELETE UT_SYS_GroupRight ","WHERE GroupID=",GroupID);
            NDDBAccess.ExecuteNonQuery(strQuery);

        }
    }
}
