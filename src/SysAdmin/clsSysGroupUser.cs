/*
 * Reads and changes rows of the SysGroupUser table, which pairs a GroupId with a UserId, through a
 * SqlConnection the caller supplies. The caller sets cnnCls and the GroupId and UserId properties
 * first. Each method then builds a parameterized command from those fields, so the properties
 * serve as input and, after GetByKey, as output. The DataSet readers go through
 * SqlDataAdapter.Fill, which opens and closes a closed connection by itself, while GetByKey and
 * the write methods execute commands directly and need cnnCls already open. Every method catches
 * its own failures and turns them into null or false instead of throwing.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysGroupUser
    {
        #region Operation Class Variable

        /// <summary>
        /// Public and never assigned in this class, so the caller must set it before any method
        /// runs; nothing here opens, closes or disposes it.
        /// </summary>
        public SqlConnection cnnCls;
        private String mvarGroupId;
        private String mvarUserId;

        #endregion

        #region Object Property

        public String GroupId
        {
            get { return mvarGroupId; }
            set { mvarGroupId = value; }
        }
        public String UserId
        {
            get { return mvarUserId; }
            set { mvarUserId = value; }
        }

        #endregion

        #region Method

        /// <summary>
        /// Returns every row of SysGroupUser in a table named "SysGroupUser". On any error the
        /// message goes only to the console and null is returned, so callers must check for null
        /// before reading Tables.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysGroupUser";
                SqlDataAdapter sqlDap = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();
                sqlDap.Fill(ds, "SysGroupUser");
                sqlDap.Dispose();
                return ds;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return null;
            }
        }

        /// <summary>
        /// Runs the stored procedure Sel_DepartmentByTree with the current UserId and the given
        /// Mode and returns whatever it selects. The procedure decides the shape of the result, not
        /// this class.
        /// </summary>
        public DataSet GetGroupOfUser(int Mode)
        {
            try
            {
                string strSql;
                strSql = "Sel_DepartmentByTree";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                cmdSql.CommandType = CommandType.StoredProcedure;
                SqlParameter sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);
                SqlParameter sParamA = new SqlParameter("@Mode", SqlDbType.Int);
                sParamA.Value = Mode;
                cmdSql.Parameters.Add(sParamA);

                SqlDataAdapter sqlDap = new SqlDataAdapter(cmdSql);
                DataSet ds = new DataSet();
                // The first result set becomes the table "GroupOfUser"; if the procedure returns
                // more, Fill names them GroupOfUser1, GroupOfUser2 and so on.
                sqlDap.Fill(ds, "GroupOfUser");
                sqlDap.Dispose();
                return ds;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return null;
            }
        }

        /// <summary>
        /// Lists the rows whose GroupId equals the GroupId property, as table "UserOfGroup". A
        /// group with no rows gives a DataSet with an empty table, not null.
        /// </summary>
        public DataSet GetUserOfGroup()
        {
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysGroupUser WHERE GroupId = @GroupId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);

                SqlDataAdapter sqlDap = new SqlDataAdapter(cmdSql);
                DataSet ds = new DataSet();
                sqlDap.Fill(ds, "UserOfGroup");
                sqlDap.Dispose();
                return ds;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return null;
            }
        }

        /// <summary>
        /// Checks whether the GroupId/UserId pair exists. On a match it writes the stored values
        /// back into both fields, so the properties then hold the key as the database keeps it.
        /// </summary>
        public Boolean GetByKey()
        {
            SqlDataReader dtrRecord = null;
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysGroupUser WHERE GroupId = @GroupId And UserId = @UserId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);

                dtrRecord = cmdSql.ExecuteReader();
                Int32 Cnt = 0;
                // Each row overwrites the fields and raises Cnt, so with duplicate pairs the last
                // row wins and Cnt goes above 1; the result only tells zero from nonzero.
                while (dtrRecord.Read())
                {

                    mvarGroupId = Convert.ToString(dtrRecord["GroupId"]);
                    mvarUserId = Convert.ToString(dtrRecord["UserId"]);
                    Cnt++;
                }
                cmdSql.Dispose();
                dtrRecord.Close();
                if (Cnt > 0) return true; else return false;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
            finally
            {
                // Closes the reader also when reading threw after ExecuteReader succeeded, so an
                // open reader does not block the next command on the same connection.
                if (dtrRecord != null) dtrRecord.Close();
            }

        }

        /// <summary>
        /// Inserts one pair and returns true once ExecuteNonQuery completes; if the insert throws,
        /// it logs the message and returns false.
        /// </summary>
        public Boolean Add()
        {
            try
            {
                String strSql;
                strSql = "INSERT INTO SysGroupUser(GroupId, UserId) VALUES(@GroupId, @UserId)";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Deletes the single pair given by both properties. It returns true even when no row
        /// matched, because the affected-row count is not checked.
        /// </summary>
        public Boolean Delete()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysGroupUser WHERE GroupId = @GroupId  AND UserId = @UserId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Removes every user from the group in GroupId; the UserId field plays no part.
        /// </summary>
        public Boolean DeleteAllUserOfGroup()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysGroupUser WHERE GroupId = @GroupId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Removes every group membership of the user in UserId, whatever GroupId holds.
        /// </summary>
        public Boolean DeleteAllGroupOfUser()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysGroupUser WHERE UserId = @UserId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Sets UserId on every row of the group, not on one pair: a group with rows (G, u1) and
        /// (G, u2), run with UserId = u3, ends up with two rows (G, u3).
        /// </summary>
        public Boolean Update()
        {
            try
            {
                String strSql;
                strSql = "UPDATE SysGroupUser SET  UserId = @UserId WHERE GroupId = @GroupId";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                sParam.Value = mvarUserId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@GroupId", SqlDbType.VarChar, 20);
                sParam.Value = mvarGroupId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                clsGeneral.WriteErrLogFile(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Clears both keys to empty strings, not null, so a later command sends '' for them rather
        /// than no value.
        /// </summary>
        public void ResetAll()
        {
            mvarGroupId = String.Empty;
            mvarUserId = String.Empty;
        }

        #endregion
    }
}
