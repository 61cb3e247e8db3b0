/*
 * Manages which services are linked to a system user through the SysUserService table, and lists
 * the services that can be linked. The caller supplies cnnCls and sets UserId, plus ServiceId for
 * Insert and Delete, before calling; each method reads those fields at call time. The two readers
 * return a filled DataSet or null on any error, while Insert and Delete pass every exception up
 * unchanged. Insert and Delete run their commands directly and need an open connection; the
 * readers use SqlDataAdapter.Fill, which opens and closes a closed connection on its own.
 */
namespace SysAdmin
{
    using System;
    using System.Data;
    using System.Windows.Forms;
    using System.Data.SqlClient;


    public class clsUserService
	{
        public SqlConnection cnnCls;
        private string mvarUserId;
        /// <summary>
        /// Defaults to 0, so Insert or Delete without setting ServiceId sends 0 as the service id.
        /// </summary>
        private int mvarServiceId;

		public clsUserService()
		{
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
        public int ServiceId
        {
            set
            {
                mvarServiceId = value;
            }
            get
            {
                return mvarServiceId;
            }
        }
 
        /// <summary>
        /// Lists services for selection regardless of UserId or ServiceId; rows whose Status is one
        /// of the two listed codes are left out, only the 'Service Charge' kind is kept, and Order
        /// is bracketed because it is a reserved word in SQL.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strGetServices = "SELECT * FROM Service WHERE Status NOT IN ('XX','XXX') AND ServiceKind = 'Service Charge' ORDER BY [Order]";

                SqlDataAdapter daServices = new SqlDataAdapter(strGetServices, cnnCls);

                DataSet dsServices = new DataSet();
                daServices.Fill(dsServices,"Service");
                daServices.Dispose();
                return dsServices;
            }
            catch (System.Exception e)
            {
                Console.WriteLine(e.Message);
                return null;
            }
        }

        public DataSet GetByUser()
        {
            try
            {
                // The stored procedure decides which services come back for the user; the rows are
                // placed in a table named "SysUserService".
                string strGetByUser = "Sel_SysUserService";

                SqlCommand cmd = new SqlCommand(strGetByUser, cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;
                SqlParameter cmd_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmd_UserId.Value = mvarUserId;
                cmd.Parameters.Add(cmd_UserId);

                SqlDataAdapter daCourese = new SqlDataAdapter(cmd);

                DataSet dsCourse = new DataSet();
                daCourese.Fill(dsCourse,"SysUserService");
                daCourese.Dispose();
                return dsCourse;
            }
            catch
            {
                // Unlike GetAll, this catch writes nothing to the console, so a null result
                // carries no hint of the cause.
                return null;
            }
        }

        /// <summary>
        /// Links ServiceId to UserId. Any failure, such as a closed connection or a rejection from
        /// the procedure, is rethrown to the caller.
        /// </summary>
        public void Insert()
        {
            try
            {
                //-- Insert SysUserService
                SqlCommand cmdInsert = new SqlCommand("Ins_SysUserService", cnnCls);
                cmdInsert.CommandType = CommandType.StoredProcedure;
                SqlParameter cmdInsert_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmdInsert_UserId.Value = mvarUserId;
                cmdInsert.Parameters.Add(cmdInsert_UserId);

                SqlParameter cmdInsert_ServiceId = new SqlParameter("@ServiceId", SqlDbType.Int);
                cmdInsert_ServiceId.Value = mvarServiceId;
                cmdInsert.Parameters.Add(cmdInsert_ServiceId);
                cmdInsert.ExecuteNonQuery();
                cmdInsert.Dispose();
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Unlinks one user and service pair. Nothing is reported when no row matches; a failed
        /// delete is rethrown to the caller.
        /// </summary>
        public void Delete()
        {
            try
            {
                string strDelete = "DELETE FROM SysUserService WHERE UserId = @UserId AND ServiceId = @ServiceId";
                //-- Delete SysUserService
                SqlCommand cmdDelete = new SqlCommand(strDelete, cnnCls);
                SqlParameter cmdDelete_UserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                cmdDelete_UserId.Value = mvarUserId;
                cmdDelete.Parameters.Add(cmdDelete_UserId);
                SqlParameter cmdDelete_ServiceId = new SqlParameter("@ServiceId", SqlDbType.Int);
                cmdDelete_ServiceId.Value = mvarServiceId;
                cmdDelete.Parameters.Add(cmdDelete_ServiceId);
                cmdDelete.ExecuteNonQuery();
                cmdDelete.Dispose();
            }
            catch
            {
                throw;
            }
        }
    }
}
