/*
 * Maps one row of the SysReport table, keyed by ReportId, onto five string properties and moves it
 * to and from the database over the caller's SqlConnection. Callers fill the properties and then
 * call Add, Update or Delete, or set only ReportId and call GetByKey to load the other four.
 * GetAll returns the whole table without touching the properties. GetAll works with a closed
 * connection because Fill opens one itself, while the other methods execute commands directly and
 * need cnnCls open. Errors never escape: GetAll returns null and the rest return false.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysReport
    {
        #region Operation Class Variable

        /// <summary>
        /// Set by the caller and shared by all methods; this class neither opens nor disposes it.
        /// </summary>
        public SqlConnection cnnCls;
        private String mvarReportId;
        private String mvarReportTitle;
        private String mvarReportFile;
        private String mvarProcedureName;
        private String mvarStatus;

        #endregion

        #region Object Property

        public String ReportId
        {
            get { return mvarReportId; }
            set { mvarReportId = value; }
        }
        public String ReportTitle
        {
            get { return mvarReportTitle; }
            set { mvarReportTitle = value; }
        }
        public String ReportFile
        {
            get { return mvarReportFile; }
            set { mvarReportFile = value; }
        }
        public String ProcedureName
        {
            get { return mvarProcedureName; }
            set { mvarProcedureName = value; }
        }
        public String Status
        {
            get { return mvarStatus; }
            set { mvarStatus = value; }
        }

        #endregion

        #region Method

        /// <summary>
        /// Returns the whole table as DataTable "SysReport". On failure the message goes only to
        /// the console and the caller gets null.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysReport";
                SqlDataAdapter sqlDap = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();
                sqlDap.Fill(ds, "SysReport");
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
        /// Loads the row whose ReportId matches. True means at least one row was read and all five
        /// fields now hold its values.
        /// </summary>
        public Boolean GetByKey()
        {
            SqlDataReader dtrRecord = null;
            try
            {
                string strSql;
                strSql = "SELECT * FROM SysReport WHERE ReportId = @ReportId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                // ReportId is sent as VarChar(3) here and in every other method of this class.
                // SqlClient cuts a longer value to that size, so a four-character id is looked up
                // by its first three characters.
                sParam = new SqlParameter("@ReportId", SqlDbType.VarChar, 3);
                sParam.Value = mvarReportId;
                cmdSql.Parameters.Add(sParam);

                dtrRecord = cmdSql.ExecuteReader();
                Int32 Cnt = 0;
                while (dtrRecord.Read())
                {

                    // Convert.ToString turns a NULL column into an empty string, so a missing
                    // ReportFile or ProcedureName reads back as "" rather than null.
                    mvarReportId = Convert.ToString(dtrRecord["ReportId"]);
                    mvarReportTitle = Convert.ToString(dtrRecord["ReportTitle"]);
                    mvarReportFile = Convert.ToString(dtrRecord["ReportFile"]);
                    mvarProcedureName = Convert.ToString(dtrRecord["ProcedureName"]);
                    mvarStatus = Convert.ToString(dtrRecord["Status"]);
                    Cnt++;
                }
                cmdSql.Dispose();
                dtrRecord.Close();
                // When nothing matches, no field is assigned, so values from before the call
                // survive a false result; calling ResetAll first clears them.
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
                // Runs on every exit path; closing again after the close in the try block does no
                // harm.
                if (dtrRecord != null) dtrRecord.Close();
            }

        }

        /// <summary>
        /// Inserts all five fields. Status is sent as fixed-length Char(2), while the other texts
        /// are VarChar with sizes 3, 100, 30 and 50.
        /// </summary>
        public Boolean Add()
        {
            try
            {
                String strSql;
                strSql = "INSERT INTO SysReport(ReportId, ReportTitle, ReportFile, ProcedureName, Status) VALUES(@ReportId, @ReportTitle, @ReportFile, @ProcedureName, @Status)";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@ReportId", SqlDbType.VarChar, 3);
                sParam.Value = mvarReportId;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ReportTitle", SqlDbType.VarChar, 100);
                sParam.Value = mvarReportTitle;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ReportFile", SqlDbType.VarChar, 30);
                sParam.Value = mvarReportFile;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ProcedureName", SqlDbType.VarChar, 50);
                sParam.Value = mvarProcedureName;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@Status", SqlDbType.Char, 2);
                sParam.Value = mvarStatus;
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

        public Boolean Delete()
        {
            try
            {
                String strSql;
                strSql = "DELETE FROM SysReport WHERE ReportId = @ReportId";
                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@ReportId", SqlDbType.VarChar, 3);
                sParam.Value = mvarReportId;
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
        /// Overwrites the four non-key columns of the row named by ReportId; the key itself cannot
        /// change here. A ReportId with no row updates nothing and still returns true.
        /// </summary>
        public Boolean Update()
        {
            try
            {
                String strSql;
                strSql = "UPDATE SysReport SET  ReportTitle = @ReportTitle,  ReportFile = @ReportFile,  ProcedureName = @ProcedureName,  Status = @Status WHERE ReportId = @ReportId";

                SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
                SqlParameter sParam;
                sParam = new SqlParameter("@ReportTitle", SqlDbType.VarChar, 100);
                sParam.Value = mvarReportTitle;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ReportFile", SqlDbType.VarChar, 30);
                sParam.Value = mvarReportFile;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@ProcedureName", SqlDbType.VarChar, 50);
                sParam.Value = mvarProcedureName;
                cmdSql.Parameters.Add(sParam);
                sParam = new SqlParameter("@Status", SqlDbType.Char, 2);
                sParam.Value = mvarStatus;
                cmdSql.Parameters.Add(sParam);
                // The key parameter is added last, but SqlClient matches parameters by name, so
                // their order in the collection need not follow the SQL text.
                sParam = new SqlParameter("@ReportId", SqlDbType.VarChar, 3);
                sParam.Value = mvarReportId;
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
        /// Empties all five fields so the object can be reused for a new record without carrying
        /// over old values.
        /// </summary>
        public void ResetAll()
        {
            mvarReportId = String.Empty;
            mvarReportTitle = String.Empty;
            mvarReportFile = String.Empty;
            mvarProcedureName = String.Empty;
            mvarStatus = String.Empty;
        }

        #endregion
    }
}
