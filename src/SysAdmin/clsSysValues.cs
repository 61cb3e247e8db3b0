/*
 * Maintains SysValues rows, which store a RefControl and AssignValue for a Field, either under one
 * UserId or under an empty UserId that GetByFieldAndUserId matches for any user. The fields act as
 * both input and load target: GetByKey loads by ValueId, GetByFieldAndUserId picks the user's own
 * row for a Field and falls back to the empty-UserId one, and Add, Update and Delete write the
 * current field values. Reader and ExecuteNonQuery methods need cnnCls already open. Add and
 * Update log and rethrow failures, while the other data methods return false or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsSysValues
    {
        /// <summary>
        /// Supplied by the caller; this class never opens or closes it.
        /// </summary>
        public SqlConnection cnnCls;

        /// <summary>
        /// Set to -1 by ResetAll; Add does not read back the new id, so this keeps its earlier
        /// value after an insert.
        /// </summary>
        int mvarValueId;
        string mvarField;
        string mvarRefControl;
        string mvarAssignValue;
        string mvarUserId;

        public clsSysValues()
        {
        }

        public int ValueId
        {
            get { return mvarValueId; }
            set { mvarValueId = value; }
        }
        public string Field
        {
            get { return mvarField; }
            set { mvarField = value; }
        }
        public string RefControl
        {
            get { return mvarRefControl; }
            set { mvarRefControl = value; }
        }
        public string AssignValue
        {
            get { return mvarAssignValue; }
            set { mvarAssignValue = value; }
        }
        public string UserId
        {
            get { return mvarUserId; }
            set { mvarUserId = value; }
        }
        
     
        /// <summary>
        /// Returns all rows, unfiltered and unordered, in a table named "SysValues"; null after a
        /// console message on failure.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;

                strSql = "SELECT * FROM SysValues";

                SqlDataAdapter da = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();

                da.Fill(ds, "SysValues");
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
        /// Loads the row with mvarValueId into all fields and returns true when one was found. With
        /// no match the fields keep their earlier values.
        /// </summary>
        public bool GetByKey()
        {
            SqlDataReader dtrCls = null;

            try
            {
                string strSql;
                strSql = "SELECT * FROM SysValues " + 
				" WHERE ValueId = @ValueId ";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@ValueId", SqlDbType.Int);
                prm.Value = mvarValueId;
                cmd.Parameters.Add(prm);
                

                dtrCls = cmd.ExecuteReader();
                int i = 0;

                while (dtrCls.Read())
                {
                    mvarValueId = Convert.ToInt32(dtrCls["ValueId"]);
                    mvarField = Convert.ToString(dtrCls["Field"]);
                    mvarRefControl = Convert.ToString(dtrCls["RefControl"]);
                    mvarAssignValue = Convert.ToString(dtrCls["AssignValue"]);
                    mvarUserId = Convert.ToString(dtrCls["UserId"]);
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
        /// Picks one row for mvarField: both the user's own row and the empty-UserId row qualify,
        /// and ORDER BY UserId DESC puts a non-empty UserId before the empty one, so the loop's
        /// break takes the user's row when it exists. Example: with rows (F, "u1") and (F, ""),
        /// mvarUserId "u1" loads the "u1" row, while mvarUserId "u2" matches only the empty one and
        /// loads that.
        /// </summary>
        public bool GetByFieldAndUserId()
        {
            SqlDataReader dtrCls = null;

            try
            {
                string strSql;
                strSql = "SELECT * FROM SysValues " + 
				" WHERE Field = @Field " + 
				" AND (UserId = @UserId OR UserId = '') ORDER BY UserId DESC ";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@Field", SqlDbType.VarChar, 20);
                prm.Value = mvarField;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                

                dtrCls = cmd.ExecuteReader();
                int i = 0;

                while (dtrCls.Read())
                {
                    mvarValueId = Convert.ToInt32(dtrCls["ValueId"]);
                    mvarField = Convert.ToString(dtrCls["Field"]);
                    mvarRefControl = Convert.ToString(dtrCls["RefControl"]);
                    mvarAssignValue = Convert.ToString(dtrCls["AssignValue"]);
                    // After a fallback mvarUserId becomes empty, so a following Update with these
                    // fields writes to the empty-UserId row and keeps its UserId empty.
                    mvarUserId = Convert.ToString(dtrCls["UserId"]);
                    i++;
					// Stops after the first row, so the ordering decides which value wins and i
					// never exceeds 1.
					break;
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
            // Inserts Field, RefControl, AssignValue and UserId; ValueId is left to the table.
            // Exceptions are logged and thrown again, so this method returns true or throws, never
            // false.
            try
            {
                string strSql;

                strSql = "INSERT INTO SysValues(Field, RefControl, AssignValue, UserId) " +
                    "VALUES(@Field, @RefControl, @AssignValue, @UserId)";


                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@Field", SqlDbType.VarChar, 20);
                prm.Value = mvarField;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@RefControl", SqlDbType.VarChar, 20);
                prm.Value = mvarRefControl;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@AssignValue", SqlDbType.VarChar, 20);
                prm.Value = mvarAssignValue;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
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
                throw ex;
            }
        }

        /// <summary>
        /// Deletes the row with mvarValueId; returns true even when none matched.
        /// </summary>
        public bool Delete()
        {
            try
            {
                string strSql;
                strSql = "DELETE FROM SysValues " + 
				" WHERE ValueId = @ValueId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@ValueId", SqlDbType.Int);
                prm.Value = mvarValueId;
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
        /// Rewrites all four columns of the row with mvarValueId from the fields, so load it first
        /// with GetByKey or GetByFieldAndUserId. Like Add, it rethrows instead of returning false.
        /// </summary>
        public bool Update()
        {

            try
            {
                string strSql;
                strSql = "UPDATE SysValues " +
                         "SET  Field = @Field," +
                         " RefControl = @RefControl," +
                         " AssignValue = @AssignValue," +
                         " UserId = @UserId " +
                         " WHERE ValueId = @ValueId";
                SqlCommand cmd = new SqlCommand(strSql, cnnCls);

                SqlParameter prm = new SqlParameter("@Field", SqlDbType.VarChar, 20);
                prm.Value = mvarField;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@RefControl", SqlDbType.VarChar, 20);
                prm.Value = mvarRefControl;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@AssignValue", SqlDbType.VarChar, 20);
                prm.Value = mvarAssignValue;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@ValueId", SqlDbType.Int);
                prm.Value = mvarValueId;
                cmd.Parameters.Add(prm);
                
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                throw ex;
            }
        }

        /// <summary>
        /// Clears every field, setting ValueId to -1 rather than 0.
        /// </summary>
        public void ResetAll()
        {
            mvarValueId = -1;
            mvarField = String.Empty;
            mvarRefControl = String.Empty;
            mvarAssignValue = String.Empty;
            mvarUserId = String.Empty;
        }

    }
}
