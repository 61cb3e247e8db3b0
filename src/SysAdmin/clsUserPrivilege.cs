/*
 * Wraps the UserPrivilege table, which pairs a user id with a privilege id, for adding, reading
 * and deleting those pairs. A caller sets cnnCls and the UserId and PrivilegeId properties first,
 * and every query method reads its parameter values from those fields, so one instance can be
 * reused by changing properties between calls. Add and both deletes run their command directly and
 * need cnnCls already open, while GetByUserId goes through SqlDataAdapter.Fill, which opens a
 * closed connection itself and closes it again. Failures reach the caller in different ways: Add
 * rethrows, GetByUserId returns null and the deletes return false.
 */
namespace SysAdmin
{
    using System;
    using System.Data;
    using System.Windows.Forms;
    using System.Data.SqlClient;
    public class clsUserPrivilege
	{
        /// <summary>
        /// Shared connection supplied by the caller; the class never creates or opens it, only
        /// disposes it in Dispose.
        /// </summary>
        public SqlConnection cnnCls;
        private int mvarUserPrivilegeId;
        private string mvarUserId;
        private string mvarPrivilegeId;

		public clsUserPrivilege()
		{
		}

        /// <summary>
        /// Disposes the connection itself, so any other object given the same connection loses it
        /// too; cnnCls must be set before calling.
        /// </summary>
        public void Dispose()
        {
            cnnCls.Dispose();
        }

        public int UserPrivilegeId
        {
            set
            {
                mvarUserPrivilegeId = value;
            }
            get
            {
                return mvarUserPrivilegeId;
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
        public string PrivilegeId
        {
            set
            {
                mvarPrivilegeId = value;
            }
            get
            {
                return mvarPrivilegeId;
            }
        }

        /// <summary>
        /// Grants PrivilegeId to UserId through a stored procedure. Failures are written to
        /// the console and then rethrown to the caller.
        /// </summary>
        public void Add()
        {
            try
            {
                string strInsert = "Ins_UserPrivilege";
                //-- Insert UserPrivilege
                SqlCommand cmdInsert = new SqlCommand(strInsert, cnnCls);
                cmdInsert.CommandType = CommandType.StoredProcedure;
                SqlParameter cmdInsert_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmdInsert_UserId.Value = mvarUserId;
                cmdInsert.Parameters.Add(cmdInsert_UserId);
                SqlParameter cmdInsert_PrivilegeId = new SqlParameter("@PrivilegeId", SqlDbType.VarChar, 20);
                cmdInsert_PrivilegeId.Value = mvarPrivilegeId;
                cmdInsert.Parameters.Add(cmdInsert_PrivilegeId);
                SqlDataReader myReader = null;
                // Runs through a reader that is closed right away, since an open reader would
                // block the next command on this connection.
                myReader = cmdInsert.ExecuteReader();
                myReader.Close();
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                throw;
            }
        }

        /// <summary>
        /// Returns the privilege rows of UserId in a table named "UserPrivilege"; a user with none
        /// yields an empty table, while any error gives null, so callers must test for null before
        /// reading Tables.
        /// </summary>
        public DataSet GetByUserId()
        {
            try
            {
                string strGetUserPrivilege = " SELECT * FROM UserPrivilege WHERE UserId = @UserId";

                SqlCommand cmd = new SqlCommand(strGetUserPrivilege, cnnCls);
                SqlParameter cmd_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmd_UserId.Value = mvarUserId;
                cmd.Parameters.Add(cmd_UserId);

                SqlDataAdapter daUserPrivilege = new SqlDataAdapter(cmd);

                DataSet dsUserPrivilege = new DataSet();
                daUserPrivilege.Fill(dsUserPrivilege,"UserPrivilege");
                daUserPrivilege.Dispose();
                return dsUserPrivilege;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }

        /// <summary>
        /// Removes all privileges of UserId in one statement; the row count is not checked, so true
        /// only means no exception occurred, even when the user had no rows.
        /// </summary>
        public bool DeleteAll()
        {
            try
            {
                string strDelete = "DELETE FROM UserPrivilege WHERE UserId = @UserId";
                //-- Delete UserPrivilege
                SqlCommand cmdDelete = new SqlCommand(strDelete, cnnCls);
                SqlParameter cmdDelete_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmdDelete_UserId.Value = mvarUserId;
                cmdDelete.Parameters.Add(cmdDelete_UserId);
                cmdDelete.ExecuteNonQuery();
                cmdDelete.Dispose();
                return true;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return false;
            }
        }

        /// <summary>
        /// Both fields must be set, since a null value leaves its parameter unsupplied, SqlClient
        /// rejects the command and the method returns false.
        /// </summary>
        public bool DeleteById()
        {
            try
            {
                string strDelete = "DELETE FROM UserPrivilege WHERE UserId = @UserId AND PrivilegeId = @PrivilegeId";
                //-- Delete UserPrivilege
                SqlCommand cmdDelete = new SqlCommand(strDelete, cnnCls);
                SqlParameter cmdDelete_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmdDelete_UserId.Value = mvarUserId;
                cmdDelete.Parameters.Add(cmdDelete_UserId);
                SqlParameter cmdDelete_PrivilegeId = new SqlParameter("@PrivilegeId", SqlDbType.VarChar, 20);
                cmdDelete_PrivilegeId.Value = mvarPrivilegeId;
                cmdDelete.Parameters.Add(cmdDelete_PrivilegeId);
                cmdDelete.ExecuteNonQuery();
                cmdDelete.Dispose();
                return true;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return false;
            }
        }
    }
}
