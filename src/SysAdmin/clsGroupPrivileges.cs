/*
 * Maps groups to privileges in the GroupPrivilege table: the caller sets cnnCls and the GroupId
 * and PrivilegeId properties, then calls a method that sends those fields as SQL parameters. Add
 * and the two deletes run their commands directly on cnnCls, so it must already be open, while
 * GetByGroupId goes through a data adapter, which opens and closes a closed connection by itself.
 * On failure GetByGroupId returns null and the deletes return false.
 */
using System;

using System.Data.SqlClient;

namespace SysAdmin
{       
    public class clsGroupPrivileges
    {
        /// <summary>
        /// Supplied and opened by the caller; Dispose disposes it, so any other object sharing this
        /// connection loses it too.
        /// </summary>
        public SqlConnection cnnCls;
        private int mvarGroupPrivilegeId;
        private string mvarGroupId;
        private string mvarPrivilegeId;

        public void Dispose()
        {
            cnnCls.Dispose();
        }
        
        /// <summary>
        /// Stored only; none of the methods here reads or writes it.
        /// </summary>
        public int GroupPrivilegeId
        {
            get { return mvarGroupPrivilegeId; }
            set { mvarGroupPrivilegeId = value; }
        }
        public string GroupId
        {
            get { return mvarGroupId; }
            set { mvarGroupId = value; }
        }
        public string PrivilegeId
        {
            get { return mvarPrivilegeId; }
            set { mvarPrivilegeId = value; }
        }

        /// <summary>
        /// The procedure runs through a reader that is closed straight away; any error is
        /// written to the console and then rethrown to the caller.
        /// </summary>
        public void Add()
        {
            try
            {
                // Runs as a stored procedure, so only the two parameters below reach the server,
                // each declared as varchar(20).
                string strSQL = "Ins_GroupPrivilege";
                SqlCommand cmdCmd = new SqlCommand(strSQL, cnnCls);
                cmdCmd.CommandType = System.Data.CommandType.StoredProcedure;

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                cmdCmd.Parameters.Add(paramGroupId);
                
                SqlParameter paramPrivilegeId;
                paramPrivilegeId = new SqlParameter("@PrivilegeId", System.Data.SqlDbType.VarChar, 20);
                paramPrivilegeId.Value = mvarPrivilegeId;
                cmdCmd.Parameters.Add(paramPrivilegeId);
                
                SqlDataReader myReader = null;
                myReader = cmdCmd.ExecuteReader();
                myReader.Close();
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Returns all columns of every row for the current GroupId in a table named
        /// GroupPrivilege; an empty table means the group has no privileges, while null means the
        /// query failed.
        /// </summary>
        public System.Data.DataSet GetByGroupId()
        {
            try
            {
                string strSQL = " SELECT * FROM GroupPrivilege WHERE GroupId = @GroupId";
                SqlCommand cmdSQl = new SqlCommand(strSQL, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                cmdSQl.Parameters.Add(paramGroupId);

                SqlDataAdapter dptCls = new SqlDataAdapter(cmdSQl);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "GroupPrivilege");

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
        /// Removes every privilege row of the current group and returns true whether or not any row
        /// matched; it returns false only when the command throws, for example on a closed
        /// connection.
        /// </summary>
        public bool DeleteAll()
        {
            try
            {
                string myDQLString = "DELETE FROM GroupPrivilege WHERE GroupId = @GroupId";
                SqlCommand myCommand = new SqlCommand(myDQLString, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);
                
                myCommand.ExecuteNonQuery();
                myCommand.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Removes just the row matching both GroupId and PrivilegeId; as with DeleteAll, a missing
        /// row still returns true.
        /// </summary>
        public bool DeleteById()
        {
            try
            {
                string myDQLString = "DELETE FROM GroupPrivilege WHERE GroupId = @GroupId AND PrivilegeId = @PrivilegeId";
                SqlCommand myCommand = new SqlCommand(myDQLString, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                SqlParameter paramPrivilegeId;
                paramPrivilegeId = new SqlParameter("@PrivilegeId", System.Data.SqlDbType.VarChar, 20);
                paramPrivilegeId.Value = mvarPrivilegeId;
                myCommand.Parameters.Add(paramPrivilegeId);
                
                myCommand.ExecuteNonQuery();
                myCommand.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }
    }
}
