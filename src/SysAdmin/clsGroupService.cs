/*
 * Reads the service list and manages which services are assigned to a group, through the
 * SysGroupService table and two stored procedures. Callers set cnnCls plus GroupId and ServiceId
 * before each call. GetAll and GetByGroup fill data sets through adapters, which cope with a
 * closed connection, while Insert and Delete execute directly and need cnnCls open. The reading
 * methods hide errors by returning null.
 */
using System;

using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsGroupService
    {
        public SqlConnection cnnCls;
        private string mvarGroupId;
        private int mvarServiceId;

        public string GroupId
        {
            get { return mvarGroupId; }
            set { mvarGroupId = value; }
        }
        public int ServiceId
        {
            get { return mvarServiceId; }
            set { mvarServiceId = value; }
        }

        /// <summary>
        /// Ignores GroupId: lists services of kind 'Service Charge' whose Status is neither 'XX'
        /// nor 'XXX', sorted by the Order column, which is bracketed because ORDER is a reserved
        /// word.
        /// </summary>
        public System.Data.DataSet GetAll()
        {
            try
            {
                string strSQL = "SELECT * FROM Service WHERE Status NOT IN ('XX','XXX') AND ServiceKind = 'Service Charge' ORDER BY [Order]";
                SqlDataAdapter dptCls = new SqlDataAdapter(strSQL, cnnCls);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "Service");

                dptCls.Dispose();

                return dtsCls;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Returns the procedure's rows in a table named SysGroupService; any exception is dropped
        /// silently and null comes back, with nothing written to the console or the log file.
        /// </summary>
        public System.Data.DataSet GetByGroup()
        {
            try
            {
                string strSQL = "Sel_SysGroupService";
                SqlCommand cmdCmd = new SqlCommand(strSQL, cnnCls);
                cmdCmd.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                cmdCmd.Parameters.Add(paramGroupId);
                
                SqlDataAdapter dptCls = new SqlDataAdapter(cmdCmd);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "SysGroupService");

                dptCls.Dispose();

                return dtsCls;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Failures are rethrown to the caller.
        /// </summary>
        public void Insert()
        {
            try
            {
                // Executes directly, so cnnCls must already be open; the group id is sent as
                // varchar(20) and the service id as int.
                SqlCommand cmdCmd = new SqlCommand("Ins_SysGroupService", cnnCls);
                cmdCmd.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramGroupdId;
                paramGroupdId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupdId.Value = mvarGroupId;
                cmdCmd.Parameters.Add(paramGroupdId);

                SqlParameter paramServiceId;
                paramServiceId = new SqlParameter("@ServiceId", System.Data.SqlDbType.Int);
                paramServiceId.Value = mvarServiceId;
                cmdCmd.Parameters.Add(paramServiceId);
                
                cmdCmd.ExecuteNonQuery();
                cmdCmd.Dispose();
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Deletes only the one group and service pair; failures are rethrown to the caller.
        /// </summary>
        public void Delete()
        {
            try
            {
                // A plain text command, not a procedure; the affected-row count is ignored, so
                // deleting a pair that does not exist completes without error.
                string strSQL = "DELETE FROM SysGroupService WHERE GroupId = @GroupId AND ServiceId = @ServiceId";
                SqlCommand cmdCmd = new SqlCommand(strSQL, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                cmdCmd.Parameters.Add(paramGroupId);

                SqlParameter paramServiceId;
                paramServiceId = new SqlParameter("@ServiceId", System.Data.SqlDbType.Int);
                paramServiceId.Value = mvarServiceId;
                cmdCmd.Parameters.Add(paramServiceId);

                cmdCmd.ExecuteNonQuery();
                cmdCmd.Dispose();
            }
            catch
            {
                throw;
            }
        }
    }
}
