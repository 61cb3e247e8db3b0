/*
 * Reads group membership from the vwGroupUser view and manages the TaskAssignAllow table, which is
 * keyed by group id. An instance carries its query inputs in fields: UserId drives GetGroupOfUser,
 * GroupId drives GetUserOfGroup, GetTaskAssignAllow and AddTaskAssignAllow, and GetAll uses
 * neither. The readers fill a new DataSet through SqlDataAdapter, logging any error to the console
 * and returning null, while AddTaskAssignAllow runs its procedure directly, so it needs cnnCls
 * already open and lets every exception reach the caller.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsvwGroupUser
    {
        /// <summary>
        /// Supplied and owned by the caller; nothing here opens, closes or disposes it.
        /// </summary>
        public SqlConnection cnnCls;
        private string mvarGroupId;
        private string mvarUserId;
        private string mvarGroupName;
        private string mvarUserName;

        public clsvwGroupUser()
        {
        }

        public string GroupId
        {
            set
            {
                mvarGroupId = value;
            }
            get
            {
                return mvarGroupId;
            }
        }
        public string UserId
        {
            set
            {
                mvarUserId = value;
            }
            get
            {
                return mvarUserId;
            }
        }
        public string GroupName
        {
            set
            {
                mvarGroupName = value;
            }
            get
            {
                return mvarGroupName;
            }
        }
        public string UserName
        {
            set
            {
                mvarUserName = value;
            }
            get
            {
                return mvarUserName;
            }
        }

        #region Collection

        /// <summary>
        /// Returns the whole view in a table named "vwGroupUser", with no filter on any field.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strGetAll = "SELECT * FROM vwGroupUser";

                SqlDataAdapter daAll = new SqlDataAdapter(strGetAll, cnnCls);

                DataSet dsAll = new DataSet();
                daAll.Fill(dsAll, "vwGroupUser");
                daAll.Dispose();
                return dsAll;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }

        /// <summary>
        /// Lists the groups of UserId in a table named "GroupOfUser"; a user in no group gives an
        /// empty table rather than null.
        /// </summary>
        public DataSet GetGroupOfUser()
        {
            try
            {
                string strSel = "SELECT * FROM vwGroupUser WHERE UserId = @UserId";
                SqlCommand cmd = new SqlCommand(strSel, cnnCls);
                SqlParameter cmd_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmd_UserId.Value = mvarUserId;
                cmd.Parameters.Add(cmd_UserId);
                SqlDataAdapter da = new SqlDataAdapter(cmd);

                DataSet ds = new DataSet();
                da.Fill(ds, "GroupOfUser");
                da.Dispose();
                return ds;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }

        /// <summary>
        /// Combines the GroupId field with the DepartmentId argument, so GroupId must be set first;
        /// which users match is left to the procedure, and the rows land in a table named
        /// "UserOfGroup".
        /// </summary>
        public DataSet GetUserOfGroup(int DepartmentId)
        {
            try
            {
                string strSel = "Sel_UserInGroup";
                SqlCommand cmd = new SqlCommand(strSel, cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;

                SqlParameter cmd_GroupId = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                cmd_GroupId.Value = mvarGroupId;
                cmd.Parameters.Add(cmd_GroupId);

                SqlParameter cmd_DepartmentId = new SqlParameter("@DepartmentId", SqlDbType.Int);
                cmd_DepartmentId.Value = DepartmentId;
                cmd.Parameters.Add(cmd_DepartmentId);


                SqlDataAdapter da = new SqlDataAdapter(cmd);

                DataSet ds = new DataSet();
                da.Fill(ds, "UserOfGroup");
                da.Dispose();
                return ds;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }

        /// <summary>
        /// The result table is named "UserOfGroup", the same name GetUserOfGroup uses, so callers
        /// must look it up by that name and not by "TaskAssignAllow".
        /// </summary>
        public DataSet GetTaskAssignAllow()
        {
            try
            {
                string strSel = "SELECT * FROM TaskAssignAllow WHERE GroupId = @GroupId";
                SqlCommand cmd = new SqlCommand(strSel, cnnCls);
                SqlParameter cmd_GroupId = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                cmd_GroupId.Value = mvarGroupId;
                cmd.Parameters.Add(cmd_GroupId);
                SqlDataAdapter da = new SqlDataAdapter(cmd);

                DataSet ds = new DataSet();
                da.Fill(ds, "UserOfGroup");
                da.Dispose();
                return ds;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }
        /// <summary>
        /// Sends all user ids for the group as one string of up to 8000 characters; this method
        /// does not split or check the list, leaving its format to the procedure.
        /// </summary>
        public void AddTaskAssignAllow(string strUserIds)
        {
            try
            {
                string strInsert = "Ins_TaskAssignAllow";
                SqlCommand cmdInsert = new SqlCommand(strInsert, cnnCls);
                cmdInsert.CommandType = CommandType.StoredProcedure;

                SqlParameter cmdInsert_GroupId = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                cmdInsert_GroupId.Value = mvarGroupId;
                cmdInsert.Parameters.Add(cmdInsert_GroupId);

                SqlParameter cmdInsert_UserId = new SqlParameter("@strUserIds", SqlDbType.VarChar, 8000);
                cmdInsert_UserId.Value = strUserIds;
                cmdInsert.Parameters.Add(cmdInsert_UserId);

                SqlDataReader myReader = null;
                myReader = cmdInsert.ExecuteReader();
                // Closing the reader frees the connection for the next command.
                myReader.Close();
            }
            catch (Exception)
            {
                // Rethrows with the original stack trace, so the caller sees the same exception
                // the command raised.
                throw;
            }
        }
        #endregion
    }
}
