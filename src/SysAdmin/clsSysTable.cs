/*
 * Stores rows of SysTable, which map a TableAlias key to a TableName and a CanModify flag, and
 * moves one row at a time between the database and this object's three fields over the caller's
 * SqlConnection. GetAll returns the whole table through Fill, which opens a closed connection
 * itself. GetByKey, Add, Delete and Update run commands directly and need cnnCls open. Errors are
 * printed, passed to clsGeneral.WriteErrLogFile and turned into false, except in GetAll, which
 * only prints and returns null.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysTable
    {
        #region Operation Class Variable

        /// <summary>
        /// Connection owned by the caller and used by every method; nothing here opens or closes
        /// it.
        /// </summary>
        public SqlConnection cnnCls;
        private String mvarTableAlias;
        private String mvarTableName;
        private Boolean mvarCanModify;

        #endregion

        #region Object Property

        public String TableAlias
        {
            get { return mvarTableAlias; }
            set { mvarTableAlias = value; }
        }
        public String TableName
        {
            get { return mvarTableName; }
            set { mvarTableName = value; }
        }
        public Boolean CanModify
        {
            get { return mvarCanModify; }
            set { mvarCanModify = value; }
        }

        #endregion

        #region Method

        /// <summary>
        /// Returns the whole table as DataTable "SysTable", or null on any error.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysTable";
                SqlDataAdapter sqlDap = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();
                sqlDap.Fill(ds, "SysTable");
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
        /// Finds the row by TableAlias and copies all three columns into the fields; true means a
        /// row was found.
        /// </summary>
        public Boolean GetByKey()
        {
            SqlDataReader dtrRecord = null;
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysTable WHERE TableAlias = @TableAlias";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                // The alias is sent as VarChar(50) in every method, the same size used for
                // TableName.
                sParam = new SqlParameter("@TableAlias", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableAlias;
                cmdSql.Parameters.Add(sParam);

                dtrRecord = cmdSql.ExecuteReader();
                Int32 Cnt = 0;
                while (dtrRecord.Read())
                {

                    mvarTableAlias = Convert.ToString(dtrRecord["TableAlias"]);
                    mvarTableName = Convert.ToString(dtrRecord["TableName"]);
                    // A NULL CanModify makes Convert.ToBoolean throw, so the method returns false
                    // although the row exists, and TableAlias and TableName are already
                    // overwritten.
                    mvarCanModify = Convert.ToBoolean(dtrRecord["CanModify"]);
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
                if (dtrRecord != null) dtrRecord.Close();
            }

        }

        /// <summary>
        /// Inserts the current alias, name and flag as one new row; if the insert throws, it logs
        /// the message and returns false.
        /// </summary>
        public Boolean Add()
        {
            try
            {
                String strSql;
                strSql = "INSERT INTO SysTable(TableAlias, TableName, CanModify) VALUES(@TableAlias, @TableName, @CanModify)";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@TableAlias", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableAlias;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableName;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@CanModify", SqlDbType.Bit);
                sParam.Value = mvarCanModify;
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
        /// Removes the row for TableAlias and returns true even when no row matched.
        /// </summary>
        public Boolean Delete()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysTable WHERE TableAlias = @TableAlias";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@TableAlias", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableAlias;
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
        /// TableAlias serves as both the WHERE key and the new value, so the alias stays as it is
        /// and only TableName and CanModify change. For a row with alias A and TableName X, setting
        /// TableName to Y and calling this rewrites only that column to Y.
        /// </summary>
        public Boolean Update()
        {
            try
            {
                String strSql;
                strSql = "UPDATE SysTable SET  TableAlias = @TableAlias,  TableName = @TableName,  CanModify = @CanModify WHERE TableAlias = @TableAlias";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@TableAlias", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableAlias;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
                sParam.Value = mvarTableName;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@CanModify", SqlDbType.Bit);
                sParam.Value = mvarCanModify;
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
        /// Clears both strings to empty and CanModify to false, ready for the next record.
        /// </summary>
        public void ResetAll()
        {
            mvarTableAlias = String.Empty;
            mvarTableName = String.Empty;
            mvarCanModify = false;
        }

        #endregion
    }
}
