/*
 * Runs SQL, built by appending a numeric id, on UT_SYS_GroupDetail to list or delete a group's
 * rows or find a user's groups.
 */
using Solverio;
using System.Data;

namespace BLL
{
	public class GroupDetailQuery
	{
		public DataTable GetGroupUser(long GroupID)
		{
			string sql="SELECT * FROM UT_SYS_GroupDetail WHERE GroupID = " + GroupID;
			return NDDBAccess.Fill(sql);
		}

		public void DeleteGroupUser(long GroupID)
		{
			string sql="DELETE UT_SYS_GroupDetail WHERE GroupID = " + GroupID;
			NDDBAccess.ExecuteNonQuery(sql);
		}

		public DataTable GetGroup(long UserID)
		{
			// distinct returns each GroupID once even if the user has several rows in that group.
			string sql="SELECT distinct GroupID FROM UT_SYS_GroupDetail WHERE UserID = " + UserID + "";
			return NDDBAccess.Fill(sql);
		}
	}

}
