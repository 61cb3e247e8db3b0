/*
 * Reads and writes SysUserRight rows, each pairing a UserId with a RightId, using the two fields
 * as both query input and load target. Callers set UserId and/or RightId, then call a lookup or
 * change method over the caller-supplied cnnCls. CheckRight and CheckUserRight both answer whether
 * a user holds a right, one with a direct query and one through the UserRightManagement procedure.
 * Reader and ExecuteNonQuery methods need cnnCls already open; adapter-based ones handle a closed
 * connection themselves. Every data method catches its exceptions and returns false or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsSysUserRight
    {
        public SqlConnection cnnCls;

        string mvarUserId;
        string mvarRightId;

        public clsSysUserRight()
        {
        }

        public string UserId
        {
            get { return mvarUserId; }
            set { mvarUserId = value; }
        }
        public string RightId
        {
            get { return mvarRightId; }
            set { mvarRightId = value; }
        }


        /// <summary>
        /// Returns every row, unfiltered and unordered, in a table named "SysUserRight"; on failure
        /// it writes to the console and returns null.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;

                strSql = "SELECT * FROM SysUserRight";

                SqlDataAdapter da = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();

                da.Fill(ds, "SysUserRight");
                da.Dispose();
                return ds;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Reads all rights of mvarUserId; each row overwrites mvarRightId, so only the last right
        /// stays in the field. Returns true when the user has at least one right. The finally block
        /// closes the reader also when an exception skips the normal Close; closing an already
        /// closed reader does nothing more.
        /// </summary>
        public bool GetByKey()
        {
            SqlDataReader dtrCls = null;

            try
            {
                string strSql;
                strSql = "SELECT * FROM SysUserRight WHERE UserId = @UserId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);


                dtrCls = cmd.ExecuteReader();
                int i = 0;

                while (dtrCls.Read())
                {
                    mvarUserId = Convert.ToString(dtrCls["UserId"]);
                    mvarRightId = Convert.ToString(dtrCls["RightId"]);
                    i++;
                }

                cmd.Dispose();
                dtrCls.Close();

                return (i > 0);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
            finally
            {
                if (dtrCls != null)
                    dtrCls.Close();
            }
        }

        /// <summary>
        /// Lists the rows holding mvarRightId, one per user, in a table named "UsersHaveRight";
        /// mvarUserId is not used.
        /// </summary>
        public DataSet GetUsersHaveRight()
        {
            try
            {
                string strSql;

                strSql = "SELECT * FROM SysUserRight " +
                         " WHERE RightId = @RightId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);

                SqlParameter prm = new SqlParameter("@RightId", SqlDbType.VarChar, 20);
                prm.Value = mvarRightId;
                cmd.Parameters.Add(prm);

                SqlDataAdapter da = new SqlDataAdapter(cmd);
                DataSet ds = new DataSet();

                da.Fill(ds, "UsersHaveRight");
                da.Dispose();
                return ds;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Asks the UserRightManagement procedure about the UserId/RightId pair and treats any
        /// returned row as a grant, so an empty result and an error both give false. The exception
        /// is caught with no logging or console output, and the fields are not changed.
        /// </summary>
        public bool CheckUserRight()
        {
            try
            {
                SqlCommand cmd = new SqlCommand("UserRightManagement", cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                prm.Value = mvarRightId;
                cmd.Parameters.Add(prm);

                DataTable dt = new DataTable("UserRights");
                SqlDataAdapter da = new SqlDataAdapter(cmd);

                dt.Clear();
                da.Fill(dt);
                
                return (dt != null && dt.Rows.Count > 0 ? true : false);
            }
            catch (Exception ex)
            {
                string message = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Answers the same question as CheckUserRight by querying SysUserRight for the exact pair;
        /// true when at least one row matches. The loop rewrites both fields from the matched row.
        /// </summary>
        public bool CheckRight()
        {
            SqlDataReader dtrCls = null;

            try
            {
                string strSql;
                strSql = "SELECT * FROM SysUserRight WHERE UserId = @UserId AND RightId = @RightId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                prm.Value = mvarRightId;
                cmd.Parameters.Add(prm);


                dtrCls = cmd.ExecuteReader();
                int i = 0;

                while (dtrCls.Read())
                {
                    mvarUserId = Convert.ToString(dtrCls["UserId"]);
                    mvarRightId = Convert.ToString(dtrCls["RightId"]);
                    i++;
                }

                cmd.Dispose();
                dtrCls.Close();

                return (i > 0);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
            finally
            {
                if (dtrCls != null)
                    dtrCls.Close();
            }
        }

        /// <summary>
        /// Adds a new item
        /// </summary>
        public bool Add()
        {
            // Inserts the UserId/RightId pair; no check for an existing pair is made here, so
            // whatever the table does with a duplicate decides the result, and an error gives
            // false.
            try
            {
                string strSql;

                strSql = "INSERT INTO SysUserRight(UserId, RightId) " +
                    "VALUES(@UserId, @RightId)";


                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                prm.Value = mvarRightId;
                cmd.Parameters.Add(prm);

                cmd.ExecuteNonQuery();
                cmd.Dispose();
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
        /// Removes every right of mvarUserId at once, not a single pair; RightId is ignored.
        /// Returns true even when the user had no rows.
        /// </summary>
        public bool Delete()
        {
            try
            {
                string strSql;
                strSql = "DELETE FROM SysUserRight " +
                         " WHERE UserId = @UserId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);

                cmd.ExecuteNonQuery();
                cmd.Dispose();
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
        /// Sets RightId on every row of mvarUserId, so a user with several rights ends up with all
        /// of them holding the same RightId. Returns true even when no row matches.
        /// </summary>
        public bool Update()
        {

            try
            {
                string strSql;
                strSql = "UPDATE SysUserRight " +
                         "SET  RightId = @RightId" +
                         " WHERE UserId = @UserId";
                SqlCommand cmd = new SqlCommand(strSql, cnnCls);

                SqlParameter prm = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                prm.Value = mvarRightId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);

                cmd.ExecuteNonQuery();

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
        /// Empties both fields before the object is reused for another user or right.
        /// </summary>
        public void ResetAll()
        {
            mvarUserId = String.Empty;
            mvarRightId = String.Empty;
        }
    }
}
