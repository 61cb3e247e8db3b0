/*
 * Records which rights each group holds in the SysGroupRight table as group and right pairs.
 * Callers set cnnCls, GroupId and RightId, then call a method: the two listing methods use
 * adapters, while GetByKey, Add, Delete and Update run directly on cnnCls and need it open. The
 * listing methods print failures and return null; the others also write them to the log file and
 * return false.
 */
using System;

using System.Data.SqlClient;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysGroupRight
    {
        /// <summary>
        /// Not opened or disposed here; the caller owns its lifetime.
        /// </summary>
        public SqlConnection cnnCls;
        private string mvarGroupId;
        private string mvarRightId;

        public string GroupId
        {
            get { return mvarGroupId; }
            set { mvarGroupId = value; }
        }

        public string RightId
        {
            get { return mvarRightId; }
            set { mvarRightId = value; }
        }

        /// <summary>
        /// Returns every pair for every group, in a table named SysGroupRight.
        /// </summary>
        public System.Data.DataSet GetAll()
        {
            try
            {
                string strSQL = "SELECT * FROM SysGroupRight";
                SqlDataAdapter dptCls = new SqlDataAdapter(strSQL, cnnCls);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "SysGroupRight");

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
        /// Lists the rows holding the current RightId, in a table named GroupsHaveRight; GroupId is
        /// ignored.
        /// </summary>
        public System.Data.DataSet GetGroupsHaveRight()
        {
            try
            {
                string strSQL = "SELECT * FROM SysGroupRight " +
                                " WHERE RightId = @RightId";
                SqlCommand cmdCmd = new SqlCommand(strSQL, cnnCls);

                SqlParameter paramRightId;
                paramRightId = new SqlParameter("@RightId", System.Data.SqlDbType.VarChar, 20);
                paramRightId.Value = mvarRightId;
                cmdCmd.Parameters.Add(paramRightId);

                SqlDataAdapter dptCls = new SqlDataAdapter(cmdCmd);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "GroupsHaveRight");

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
        /// Selects by GroupId alone, so a group with several rights returns several rows; the loop
        /// overwrites RightId each time and only the last row read stays. The result is true when
        /// the group has any right at all, not when one particular pair exists.
        /// </summary>
        public bool GetByKey()
        {
            SqlDataReader myReader = null;
            try
            {
                string myQueryString = "SELECT * FROM SysGroupRight WHERE GroupId = @GroupId";

                SqlCommand myCommand = new SqlCommand(myQueryString, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                myReader = myCommand.ExecuteReader();
                int i = 0;
                while (myReader.Read())
                {
                    mvarGroupId = Convert.ToString(myReader["GroupId"]);
                    mvarRightId = Convert.ToString(myReader["RightId"]);
                    i++;
                }
                myCommand.Dispose();
                myReader.Close();

                if (i > 0) return true;
                return false;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
            finally
            {
                if (myReader != null) myReader.Close();
            }
        }

        /// <summary>
        /// Adds one pair, with RightId sent as varchar(30). Errors, including a pair the table
        /// rejects as a duplicate, are logged and give false.
        /// </summary>
        public bool Add()
        {
            try
            {
                string myInsString;
                myInsString = "INSERT INTO SysGroupRight(GroupId, RightId) VALUES(@GroupId, @RightId)";

                SqlCommand myCommand = new SqlCommand(myInsString, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                SqlParameter paramRightId;
                paramRightId = new SqlParameter("@RightId", System.Data.SqlDbType.VarChar, 30);
                paramRightId.Value = mvarRightId;
                myCommand.Parameters.Add(paramRightId);

                myCommand.ExecuteNonQuery();
                myCommand.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Removes every right of the group, not a single pair, and returns true even if none
        /// existed.
        /// </summary>
        public bool Delete()
        {
            try
            {
                string myDQLString = "DELETE FROM SysGroupRight WHERE GroupId = @GroupId";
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
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Filters by GroupId only, so every row of the group gets the same RightId: a group
        /// holding rights A and B ends up with two rows both set to the new value.
        /// </summary>
        public bool Update()
        {
            try
            {
                string myUpdString;
                myUpdString = "UPDATE SysGroupRight SET " +
				" RightId = @RightId" +
                " WHERE GroupId = @GroupId";
                

                SqlCommand myCommand = new SqlCommand(myUpdString, cnnCls);                

                SqlParameter paramRightId;
                paramRightId = new SqlParameter("@RightId", System.Data.SqlDbType.VarChar, 30);
                paramRightId.Value = mvarRightId;
                myCommand.Parameters.Add(paramRightId);
                                
                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                // The affected-row count is ignored, so a group with no rows still returns true.
                myCommand.ExecuteNonQuery();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Blanks both fields to empty strings; a GetByKey or Add after this sends an empty
        /// GroupId.
        /// </summary>
        public void ResetAll()
        {
            mvarGroupId = string.Empty;
            mvarRightId = string.Empty;
        }
    }
}
