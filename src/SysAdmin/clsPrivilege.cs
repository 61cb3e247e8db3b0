/*
 * Reads the Privilege table into data sets: one method returns every row, the other only rows
 * whose V14 column equals 1. Both fill a table named Privilege through a data adapter, which opens
 * and closes cnnCls if it is closed. Errors are printed and turn into a null result, so callers
 * must check for null. The four properties hold values, but no method here reads them.
 */
using System;

using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsPrivilege
    {
        public SqlConnection cnnCls;
        private string mvarPrivilegeId;
        private string mvarApply;
        private string mvarDescription;
        private string mvarStatus;
        

        /// <summary>
        /// Disposes the connection the caller supplied, so any other object sharing cnnCls loses it
        /// too.
        /// </summary>
        public void Dispose()
        {
            cnnCls.Dispose();
        }

        public string PrivilegeId
        {
            get { return mvarPrivilegeId; }
            set { mvarPrivilegeId = value; }
        }
        public string Apply
        {
            get { return mvarApply; }
            set { mvarApply = value; }
        }
        public string Description
        {
            get { return mvarDescription; }
            set { mvarDescription = value; }
        }
        public string Status
        {
            get { return mvarStatus; }
            set { mvarStatus = value; }
        }


        public System.Data.DataSet GetAllPrivileges()
        {
            try
            {
                string strSQL = " SELECT * FROM Privilege";
                SqlCommand cmdSQl = new SqlCommand(strSQL, cnnCls);
                
                SqlDataAdapter dptCls = new SqlDataAdapter(cmdSQl);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "Privilege");

                dptCls.Dispose();

                return dtsCls;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        public System.Data.DataSet GetAllV14Privileges()
        {
            try
            {
                // V14 is compared with 1, so rows where it is 0 or NULL are left out.
                string strSQL = " SELECT * FROM Privilege WHERE V14 = 1";
                SqlCommand cmdSQl = new SqlCommand(strSQL, cnnCls);
                
                SqlDataAdapter dptCls = new SqlDataAdapter(cmdSQl);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "Privilege");

                dptCls.Dispose();

                return dtsCls;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }
    }
}
