/*
 * Holds process-wide settings and session values as static fields, plus helpers that pull digits
 * out of text, fetch a data set through the GetData procedure, and append formatted entries to a
 * local log file. GetSqlData reads SQL_CONNECTION_STRING on every call, so that field must be set
 * before any query. WriteErrLogFile opens an appending writer and hands it to Log, which does the
 * formatting.
 */
using System;
using System.Data.SqlClient;
using System.IO;

namespace SysAdmin
{
    public class clsGeneral
    {
        /// <summary>
        /// Evaluated once, when the class is first touched, so a later change of working directory
        /// does not move the log file.
        /// </summary>
        public static string strLogFile = Directory.GetCurrentDirectory() + "\\LogFile.log";
        public static DateTime NULL_DATE = new DateTime(1990, 1, 1);
        public static string SQL_CONNECTION_STRING = string.Empty;

        public static string UserId = string.Empty;
        public static string UserName = string.Empty;
        public static bool LoggedIn = false;

        public static bool IsOuterSELDATIA = false;
        public static string BaseStation = string.Empty;
        public static int LockBaseStation = 1;

        public static int RowId = 0;
        public static bool RemoteConnect = false;

        /// <summary>
        /// Keeps only the digit characters, in order, and parses them as a 16-bit integer: "AB12C3"
        /// gives "123" and returns 123. Text with no digits leaves an empty string, which
        /// Convert.ToInt16 rejects with a FormatException, and digit runs above 32767 raise an
        /// OverflowException.
        /// </summary>
        public int CutNumber(string pText)
        {
            string strRet = string.Empty;

            for (int i = 0; i < pText.Length; i++)
            {
                if (char.IsDigit(pText, i))
                {
                    strRet = strRet + pText.Substring(i, 1);
                }
            }

            return Convert.ToInt16(strRet);
        }

        /// <summary>
        /// Opens its own connection for each call and fills one table named pstrTableName. Any
        /// failure, including a bad connection string, is printed to the console and returns null,
        /// so callers must check for null.
        /// </summary>
        public static System.Data.DataSet GetSqlData(string pstrKind, string pstrParas, string pstrTableName)
        {
            try
            {
                SqlConnection myConnection = new SqlConnection(SQL_CONNECTION_STRING);
                myConnection.Open();
                SqlCommand myCommand = new SqlCommand("Exec GetData @Kind, @Para", myConnection);

                SqlParameter paramKind;
                paramKind = new SqlParameter("@Kind", System.Data.SqlDbType.VarChar, 3);
                paramKind.Value = pstrKind;
                myCommand.Parameters.Add(paramKind);

                SqlParameter paramParas;
                paramParas = new SqlParameter("@Para", System.Data.SqlDbType.Char, 100);
                paramParas.Value = pstrParas;
                myCommand.Parameters.Add(paramParas);

                SqlDataAdapter myDataAdapter = new SqlDataAdapter(myCommand);
                System.Data.DataSet myDataSet = new System.Data.DataSet();

                myDataAdapter.Fill(myDataSet, pstrTableName);

                myCommand.Dispose();
                myDataAdapter.Dispose();
                myConnection.Close();
                myConnection.Dispose();

                return myDataSet;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        public static void WriteErrLogFile(string pstrMsg)
        {
            try
            {
                using (StreamWriter w = File.AppendText(clsGeneral.strLogFile))
                {
                    Log(pstrMsg, w);
                    w.Close();
                }
            }
            catch
            {
            }
        }

        public static void Log(string logMessage, TextWriter w)
        {
            // Each entry is a new line, a time-and-date stamp, the message, and a dashed
            // separator; Flush pushes it out before the caller closes the writer.
            w.Write("\r\n");
            w.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString());
            w.WriteLine("  :");
            w.WriteLine("  :{0}", logMessage);
            w.WriteLine("-------------------------------");
            w.Flush();
        }
    }
}
