/*
 * Keeps rows of the SysRight table, keyed by RightId and linked to a parent through ParentRight,
 * and moves them between the database and this object's fields over the caller's SqlConnection.
 * The V14 and IsMenu flags mostly reach the methods as int arguments rather than from fields:
 * GetAll filters on V14, Add writes both, and Update writes V14 only when the argument is nonzero.
 * GetAll uses Fill and opens a closed connection itself; the other methods need cnnCls open. Every
 * method here reports failure only by writing to the console, with no call to
 * clsGeneral.WriteErrLogFile, and returns null or false.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysRight
    {
        #region Operation Class Variable

        public SqlConnection cnnCls;
        private String mvarRightId;
        private String mvarParentRight;
        private String mvarRightDescription;
        private Boolean mvarIsDefault;
        private Boolean mvarV14;

        #endregion

        #region Object Property

        public String RightId
        {
            get { return mvarRightId; }
            set { mvarRightId = value; }
        }
        public String ParentRight
        {
            get { return mvarParentRight; }
            set { mvarParentRight = value; }
        }
        public String RightDescription
        {
            get { return mvarRightDescription; }
            set { mvarRightDescription = value; }
        }
        public Boolean IsDefault
        {
            get { return mvarIsDefault; }
            set { mvarIsDefault = value; }
        }
        public Boolean V14
        {
            get { return mvarV14; }
            set { mvarV14 = value; }
        }
        #endregion

        #region Method

        /// <summary>
        /// An argument of 1 returns only rows whose V14 is 1, with NULL counted as 0 through
        /// ISNULL. Any other value, such as 0 or 2, returns the whole table.
        /// </summary>
        public DataSet GetAll(int V14)
        {
            try
            {
                string strSql = string.Empty;
                if (V14==1)
                    strSql = "SELECT * FROM SysRight WHERE ISNULL(V14,0)=1";
                else strSql = "SELECT * FROM SysRight";

                SqlDataAdapter sqlDap = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();
                sqlDap.Fill(ds, "SysRight");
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
        /// Loads the row for RightId. Only RightId, ParentRight, RightDescription and IsDefault are
        /// copied from it into the fields.
        /// </summary>
        public Boolean GetByKey()
        {
            SqlDataReader dtrRecord = null;
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysRight WHERE RightId = @RightId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                // RightId and ParentRight are both declared VarChar(30), so a parent id is sent at
                // the same size as a key.
                sParam = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                sParam.Value = mvarRightId;
                cmdSql.Parameters.Add(sParam);

                dtrRecord = cmdSql.ExecuteReader();
                Int32 Cnt = 0;
                while (dtrRecord.Read())
                {

                    mvarRightId = Convert.ToString(dtrRecord["RightId"]);
                    mvarParentRight = Convert.ToString(dtrRecord["ParentRight"]);
                    mvarRightDescription = Convert.ToString(dtrRecord["RightDescription"]);
                    // Convert.ToBoolean throws on a NULL IsDefault. The catch then returns false
                    // even though a row exists, and the three string fields already hold that
                    // row's values.
                    mvarIsDefault = Convert.ToBoolean(dtrRecord["IsDefault"]);
                    Cnt++;
                }
                cmdSql.Dispose();
                dtrRecord.Close();
                if (Cnt > 0) return true; else return false;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return false;
            }
            finally
            {
                if (dtrRecord != null) dtrRecord.Close();
            }

        }

        /// <summary>
        /// Inserts a right from the four fields plus two int arguments sent into Bit parameters,
        /// where 0 stores false and 1 stores true.
        /// </summary>
        public Boolean Add(int V14,int IsMenu)
        {
            try
            {
                String strSql;
                strSql = "INSERT INTO SysRight(RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES(@RightId, @ParentRight, @RightDescription, @IsDefault, @V14, @IsMenu)";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                sParam.Value = mvarRightId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ParentRight", SqlDbType.VarChar, 30);
                sParam.Value = mvarParentRight;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@RightDescription", SqlDbType.VarChar, 50);
                sParam.Value = mvarRightDescription;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@IsDefault", SqlDbType.Bit);
                sParam.Value = mvarIsDefault;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@V14", SqlDbType.Bit);
                sParam.Value = V14;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@IsMenu", SqlDbType.Bit);
                sParam.Value = IsMenu;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Deletes the row for RightId and returns true whether or not one existed. Rows whose
        /// ParentRight names it are not touched by this statement.
        /// </summary>
        public Boolean Delete()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysRight WHERE RightId = @RightId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                sParam.Value = mvarRightId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                cmdSql.Dispose();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Rewrites ParentRight, RightDescription and IsDefault, while the CASE keeps the stored
        /// V14 when the argument is 0. Update(0) on a row with V14 = 1 leaves 1, and Update(1) sets
        /// 1, so this method can set V14 but never clear it.
        /// </summary>
        public Boolean Update(int V14)
        {
            try
            {
                String strSql;
                strSql = "UPDATE SysRight SET " +
                         " ParentRight = @ParentRight, " +
                         " RightDescription = @RightDescription, " +
                         " IsDefault = @IsDefault, " +
                         " V14 = CASE WHEN @V14=0 THEN V14 ELSE @V14 END " +
                         "WHERE RightId = @RightId";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@ParentRight", SqlDbType.VarChar, 30);
                sParam.Value = mvarParentRight;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@RightDescription", SqlDbType.VarChar, 50);
                sParam.Value = mvarRightDescription;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@IsDefault", SqlDbType.Bit);
                sParam.Value = mvarIsDefault;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@V14", SqlDbType.Bit);
                sParam.Value = V14;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                sParam.Value = mvarRightId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Sets V14 to 1 for the current RightId. Unlike Update(1), it leaves ParentRight,
        /// RightDescription and IsDefault as stored.
        /// </summary>
        public Boolean UpdateV14()
        {
            try
            {
                String strSql;
                strSql = "UPDATE SysRight SET V14 = 1 WHERE RightId = @RightId";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@RightId", SqlDbType.VarChar, 30);
                sParam.Value = mvarRightId;
                cmdSql.Parameters.Add(sParam);
                cmdSql.ExecuteNonQuery();
                return true;
            }
            catch (Exception eException)
            {
                Console.WriteLine(eException.Message);
                return false;
            }
        }

        /// <summary>
        /// Clears the key, parent and description to empty strings and IsDefault to false; the V14
        /// field keeps its value.
        /// </summary>
        public void ResetAll()
        {
            mvarRightId = String.Empty;
            mvarParentRight = String.Empty;
            mvarRightDescription = String.Empty;
            mvarIsDefault = false;
        }

        #endregion
    }
}
