/*
 * Inserts one row into the Log table per call, stamped with the server's current time from
 * GetDate() and carrying the caller's project, user, form, method and content. Each call opens its
 * own connection from the given string, independent of any shared connection. Every exception is
 * caught and ignored, so a logging failure never reaches the caller and leaves no trace.
 */
using System;

using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsLog
    {
        public clsLog()
        {
        }

        public static void WriteLog(string cnnString, string strUserId, string strProject, string strFormName, string strFunction, string strContent)
        {
            try
            {
                SqlConnection cnnCls = new SqlConnection(cnnString);
                cnnCls.Open();
                
                string strQuery = "Insert Into Log(DateTime, Project, UserId, Form, Method, Content)\r\n" +
                                    "\t\t\t\t\t\t\t\t\tValues (GetDate(), @Project, @UserId, @Form, @Method, @Content)";
                
                SqlCommand cmdCmd = new SqlCommand(strQuery, cnnCls);
                cmdCmd.Parameters.AddWithValue("@Project", strProject);
                cmdCmd.Parameters.AddWithValue("@UserId", strUserId);
                cmdCmd.Parameters.AddWithValue("@Form", strFormName);
                cmdCmd.Parameters.AddWithValue("@Method", strFunction);
                cmdCmd.Parameters.AddWithValue("@Content", strContent);
                cmdCmd.ExecuteNonQuery();

                cnnCls.Close();

            }
            catch
            {
            }
        }
    }
}
