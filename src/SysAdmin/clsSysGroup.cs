/*
 * Stores user groups in the SysGroup table, each with an id, a name, a status flag and a hotline.
 * The object's fields are a one-row buffer: GetByKey loads them, Add, Update and Delete send them,
 * and ResetAll restores defaults. The hotline is passed to Add and Update as an argument and is
 * neither kept in a field nor loaded by GetByKey. Apart from GetAll, every method runs its command
 * directly on cnnCls, which must be open, and writes errors both to the console and to the log
 * file through clsGeneral.WriteErrLogFile before returning false.
 */
using System;

using System.Data.SqlClient;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysGroup
    {
        public SqlConnection cnnCls;
        private string mvarGroupId;
        private string mvarGroupName;
        private bool mvarStatus;

        public string GroupId
        {
            get { return mvarGroupId; }
            set { mvarGroupId = value; }
        }

        public string GroupName
        {
            get { return mvarGroupName; }
            set { mvarGroupName = value; }
        }

        /// <summary>
        /// Sent as a SQL bit, so true maps to 1 and false to 0.
        /// </summary>
        public bool Status
        {
            get { return mvarStatus; }
            set { mvarStatus = value; }
        }

        /// <summary>
        /// Returns all groups in a table named SysGroup; unlike the other methods, its errors reach
        /// only the console, not the log file.
        /// </summary>
        public System.Data.DataSet GetAll()
        {
            try
            {
                string strSQL = "SELECT * FROM SysGroup";
                SqlDataAdapter dptCls = new SqlDataAdapter(strSQL, cnnCls);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "SysGroup");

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
        /// Fills the buffer from the row for the current GroupId and returns true when one was
        /// found; otherwise the fields keep their old values. A NULL Status makes Convert.ToBoolean
        /// throw, which is logged and yields false, though GroupId and GroupName have already been
        /// overwritten by then.
        /// </summary>
        public bool GetByKey()
        {
            SqlDataReader myReader = null;
            try
            {
                string myQueryString = "SELECT * FROM SysGroup WHERE GroupId = @GroupId";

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
                    mvarGroupName = Convert.ToString(myReader["GroupName"]);
                    mvarStatus = Convert.ToBoolean(myReader["Status"]);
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
        /// Inserts the buffer plus the given hotline as a new group, with GroupName typed
        /// nvarchar(50) and the hotline varchar(50). Any database error, such as an id the table
        /// already holds under a unique key, is logged and returns false.
        /// </summary>
        public bool Add(string Hotline)
        {
            try
            {
                string myInsString;
                myInsString = "INSERT INTO SysGroup(GroupId, GroupName, Status, Hotline) VALUES(@GroupId, @GroupName, @Status, @Hotline)";

                SqlCommand myCommand = new SqlCommand(myInsString, cnnCls);

                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                SqlParameter paramGroupName;
                paramGroupName = new SqlParameter("@GroupName", System.Data.SqlDbType.NVarChar, 50);
                paramGroupName.Value = mvarGroupName;
                myCommand.Parameters.Add(paramGroupName);

                SqlParameter paramStatus;
                paramStatus = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
                paramStatus.Value = mvarStatus;
                myCommand.Parameters.Add(paramStatus);

                SqlParameter paramHotline;
                paramHotline = new SqlParameter("@Hotline", System.Data.SqlDbType.VarChar, 50);
                paramHotline.Value = Hotline;
                myCommand.Parameters.Add(paramHotline);
                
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
        /// Removes the group row only; rows in other tables such as SysGroupRight are not touched
        /// here, and a missing id still returns true.
        /// </summary>
        public bool Delete()
        {
            try
            {
                string myDQLString = "DELETE FROM SysGroup WHERE GroupId = @GroupId";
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
        /// GroupId is used only to find the row, so it cannot be changed this way, and the hotline
        /// argument replaces the stored one even when it is empty. Parameters bind by name, so
        /// adding them in a different order from the SQL text does no harm.
        /// </summary>
        public bool Update(string Hotline)
        {
            try
            {
                string myUpdString;
                myUpdString = "UPDATE SysGroup SET " +				
				" GroupName = @GroupName, " +
				" Status = @Status, " +
                " Hotline = @Hotline" +
                " WHERE GroupId = @GroupId";
                

                SqlCommand myCommand = new SqlCommand(myUpdString, cnnCls);                

                SqlParameter paramGroupName;
                paramGroupName = new SqlParameter("@GroupName", System.Data.SqlDbType.NVarChar, 50);
                paramGroupName.Value = mvarGroupName;
                myCommand.Parameters.Add(paramGroupName);

                SqlParameter paramStatus;
                paramStatus = new SqlParameter("@Status", System.Data.SqlDbType.Bit);
                paramStatus.Value = mvarStatus;
                myCommand.Parameters.Add(paramStatus);
                                
                SqlParameter paramGroupId;
                paramGroupId = new SqlParameter("@GroupId", System.Data.SqlDbType.VarChar, 20);
                paramGroupId.Value = mvarGroupId;
                myCommand.Parameters.Add(paramGroupId);

                SqlParameter paramHotline;
                paramHotline = new SqlParameter("@Hotline", System.Data.SqlDbType.VarChar, 50);
                paramHotline.Value = Hotline;
                myCommand.Parameters.Add(paramHotline);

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
        /// Status becomes true, not false, so a buffer reset and then sent to Add stores 1 unless
        /// the caller changes it.
        /// </summary>
        public void ResetAll()
        {
            mvarGroupId = string.Empty;
            mvarGroupName = string.Empty;
            mvarStatus = true;
        }
    }
}
