/*
 * Wraps one row of the SysUser table: the private fields hold a user's values, and each data
 * method builds a parameterized SqlCommand over the caller-supplied cnnCls from those fields.
 * GetByKey copies a fetched row back into the fields, while Add, Update, Delete and ChangePassword
 * send the current field values, so callers set UserId and the other properties before calling
 * them. Methods that use ExecuteReader or ExecuteNonQuery need cnnCls already open; those that
 * fill through a SqlDataAdapter open and close a closed connection themselves. All but GetHRMUser
 * catch exceptions and return false or null instead of throwing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SysAdmin
{
    public class clsSysUser
    {
        /// <summary>
        /// Used by every data method here; the caller assigns it, and this class never opens,
        /// closes or replaces it.
        /// </summary>
        public SqlConnection cnnCls;

        string mvarUserId;
        string mvarUserName;
        string mvarUserPos;
        string mvarMobileNumber;
        string mvarUserPwd;
        bool mvarStatus;
        bool mvarIsOuterSAGS;

        string mvarEmail;
        string mvarBaseStation;

        /// <summary>
        /// Only reachable through Avatar; none of the data methods read or write it.
        /// </summary>
        byte mvarAvatar;

        public clsSysUser()
        {
        }

        public string UserId
        {
            get { return mvarUserId; }
            set { mvarUserId = value; }
        }
        public string UserName
        {
            get { return mvarUserName; }
            set { mvarUserName = value; }
        }
        public string UserPos
        {
            get { return mvarUserPos; }
            set { mvarUserPos = value; }
        }
        public string MobileNumber
        {
            get { return mvarMobileNumber; }
            set { mvarMobileNumber = value; }
        }
        public string UserPwd
        {
            get { return mvarUserPwd; }
            set { mvarUserPwd = value; }
        }
        public bool Status
        {
            get { return mvarStatus; }
            set { mvarStatus = value; }
        }
        public bool IsOuterSAGS
        {
            get { return mvarIsOuterSAGS; }
            set { mvarIsOuterSAGS = value; }
        }

        public string Email
        {
            get { return mvarEmail; }
            set { mvarEmail = value; }
        }
        public string BaseStation
        {
            get { return mvarBaseStation; }
            set { mvarBaseStation = value; }
        }

        public byte Avatar
        {
            
            get { return mvarAvatar; }
            set { mvarAvatar = value; }
        }


        /// <summary>
        /// Fills a table named "SysUser" with only the rows whose Status is 1, ordered by UserId,
        /// so inactive users are left out. On any exception it writes the message to the console
        /// and returns null, so callers must check for null.
        /// </summary>
        public DataSet GetAll()
        {
            try
            {
                string strSql;

                strSql = "SELECT * FROM SysUser WHERE Status = 1 ORDER BY UserId";

                SqlDataAdapter da = new SqlDataAdapter(strSql, cnnCls);
                DataSet ds = new DataSet();

                da.Fill(ds, "SysUser");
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
        /// Runs Sel_SysUserByUserId with the current UserId and the caller's Mode, and copies each
        /// returned row into the fields; with several rows the last one wins. Returns true when at
        /// least one row was read. With no rows the fields keep their earlier values, so call
        /// ResetAll first if stale values matter. Avatar is not loaded.
        /// </summary>
        public bool GetByKey(string Mode)
        {

            try
            {
                string strSql;
                strSql = "Sel_SysUserByUserId";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@Mode", SqlDbType.VarChar, 1);
                prm.Value = Mode;
                cmd.Parameters.Add(prm);


                using (SqlDataReader dtrCls = cmd.ExecuteReader())
                {
                    int i = 0;

                    while (dtrCls.Read())
                    {
                        // Convert.ToString turns a DBNull column into an empty string, so null
                        // text columns load as "" rather than null.
                        mvarUserId = Convert.ToString(dtrCls["UserId"]);
                        mvarUserName = Convert.ToString(dtrCls["UserName"]);
                        mvarUserPos = Convert.ToString(dtrCls["UserPos"]);
                        mvarMobileNumber = Convert.ToString(dtrCls["MobileNumber"]);
                        mvarUserPwd = Convert.ToString(dtrCls["UserPwd"]);
                        mvarStatus = Convert.ToBoolean(dtrCls["Status"]);
                        // Convert.ToBoolean throws on DBNull, so a null IsOuterSAGS is mapped to 0
                        // and loads as false; Status has no such guard, so a null Status throws
                        // and the method returns false.
                        mvarIsOuterSAGS = Convert.ToBoolean(dtrCls["IsOuterSAGS"] == DBNull.Value ? 0 : dtrCls["IsOuterSAGS"]);
                        mvarEmail = Convert.ToString(dtrCls["Email"]);
                        mvarBaseStation = Convert.ToString(dtrCls["BaseStation"]);
                        i++;
                    }

                    cmd.Dispose();
                    dtrCls.Close();

                    return (i > 0);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                clsGeneral.WriteErrLogFile(ex.Message);
                return false;
            }
        }

        public DataSet GetByKey2()
        {
            try
            {
                SqlCommand cmd = new SqlCommand("Sel_SysUserByUserId", cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);


                SqlDataAdapter sda=new SqlDataAdapter(cmd);
                DataSet ds=new DataSet();

                sda.Fill(ds,"sysUser");
                sda.Dispose();
                return ds;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Inserts a SysUser row from the fields plus the IsOuterSags, Email and BaseStation
        /// arguments (the matching fields are not used), then in the same batch sets SMISID to the
        /// new UserId on the HRM.dbo.Employees row whose UserId equals HRMUserId. Returns true once
        /// the batch runs, even if no Employees row matched.
        /// </summary>
        public bool Add(int IsOuterSags, string Email, string BaseStation,int HRMUserId)
        {
            try
            {
                string strSql;

                strSql = "INSERT INTO SysUser(UserId, UserName, UserPos, MobileNumber, UserPwd, Status, IsOuterSags, Email, BaseStation) " +
                    "VALUES(@UserId, @UserName, @UserPos, @MobileNumber, @UserPwd, @Status, @IsOuterSags, @Email, @BaseStation ); " +
                    "UPDATE  HRM.dbo.Employees SET SMISID = @UserId WHERE UserId = @HRMUserId";


                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
                prm.Value = mvarUserId;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserName", SqlDbType.NVarChar, 50);
                prm.Value = mvarUserName;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserPos", SqlDbType.NVarChar, 100);
                prm.Value = mvarUserPos;
                cmd.Parameters.Add(prm);
                // VarChar(10): a longer mobile number is cut to 10 characters when sent.
                prm = new SqlParameter("@MobileNumber", SqlDbType.VarChar, 10);
                prm.Value = mvarMobileNumber;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserPwd", SqlDbType.VarChar, 20);
                prm.Value = mvarUserPwd;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@Status", SqlDbType.Bit);
                prm.Value = mvarStatus;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@IsOuterSags", SqlDbType.Int);
                prm.Value = IsOuterSags;
                cmd.Parameters.Add(prm);

                prm = new SqlParameter("@Email", SqlDbType.VarChar);
                prm.Value = Email;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@BaseStation", SqlDbType.VarChar, 3);
                prm.Value = BaseStation;
                cmd.Parameters.Add(prm);

                prm = new SqlParameter("@HRMUserId", SqlDbType.Int);
                prm.Value = HRMUserId;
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
        /// Calls Del_SysUser for the current UserId; what it removes is decided by the procedure.
        /// Returns true whenever the call does not throw, including when nothing matched.
        /// </summary>
        public bool Delete()
        {
            try
            {
                string strSql;
                strSql = "Del_SysUser";

                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                cmd.CommandType = CommandType.StoredProcedure;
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
        /// Overwrites every editable column of the row keyed by the current UserId, taking
        /// IsOuterSags, Email and BaseStation from the arguments and the rest from the fields, so
        /// values not meant to change must be loaded first, for example by GetByKey. UserId is only
        /// the key and cannot be changed here. Returns true even when no row matches.
        /// </summary>
        public bool Update(int IsOuterSags, string Email, string BaseStation)
        {
            try
            {
                string strSql;
                strSql = "UPDATE SysUser " +
                         "SET  UserName = @UserName," +
                         " UserPos = @UserPos," +
                         " MobileNumber = @MobileNumber," +
                         " UserPwd = @UserPwd," +
                         " Status = @Status, Email = @Email, IsOuterSags = @IsOuterSags, BaseStation = @BaseStation " +
                         " WHERE UserId = @UserId ";
                SqlCommand cmd = new SqlCommand(strSql, cnnCls);
                SqlParameter prm = new SqlParameter("@UserName", SqlDbType.NVarChar, 50);
                prm.Value = mvarUserName;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserPos", SqlDbType.NVarChar, 100);
                prm.Value = mvarUserPos;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@MobileNumber", SqlDbType.VarChar, 10);
                prm.Value = mvarMobileNumber;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@UserPwd", SqlDbType.VarChar, 20);
                prm.Value = mvarUserPwd;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@Status", SqlDbType.Bit);
                prm.Value = mvarStatus;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@IsOuterSags", SqlDbType.Int);
                prm.Value = IsOuterSags;
                cmd.Parameters.Add(prm);

                prm = new SqlParameter("@Email", SqlDbType.VarChar);
                prm.Value = Email;
                cmd.Parameters.Add(prm);
                prm = new SqlParameter("@BaseStation", SqlDbType.VarChar, 3);
                prm.Value = BaseStation;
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
        /// Sets the id, the text fields and Status back to empty or false; mvarIsOuterSAGS,
        /// mvarEmail, mvarBaseStation and mvarAvatar are left as they were.
        /// </summary>
        public void ResetAll()
        {
            mvarUserId = String.Empty;
            mvarUserName = String.Empty;
            mvarUserPos = String.Empty;
            mvarMobileNumber = String.Empty;
            mvarUserPwd = String.Empty;
            mvarStatus = false;
        }

        /// <summary>
        /// Writes only mvarUserPwd to the row with mvarUserId and leaves the other columns alone,
        /// so only those two fields need to be set. Returns true even when no row matches.
        /// </summary>
        public bool ChangePassword()
        {
            try
            {
                string strSql;
                strSql = "UPDATE SysUser " +
                         "SET  UserPwd = @UserPwd" +
                         " WHERE UserId = @UserId ";
                SqlCommand cmd = new SqlCommand(strSql, cnnCls);

                SqlParameter prm = new SqlParameter("@UserPwd", SqlDbType.VarChar, 20);
                prm.Value = mvarUserPwd;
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
        /// Looks up people by FullName through V14_Sel_HRMUser and returns them in a table named
        /// "HRMUser". It has no try/catch, so a database error reaches the caller as an exception.
        /// </summary>
        public DataSet GetHRMUser(string FullName)
        {
            SqlCommand cmd = new SqlCommand("V14_Sel_HRMUser", cnnCls);
            cmd.CommandType = CommandType.StoredProcedure;
            SqlParameter prm = new SqlParameter("@FullName", SqlDbType.NVarChar, 100);
            prm.Value = FullName;
            cmd.Parameters.Add(prm);

            SqlDataAdapter sda = new SqlDataAdapter(cmd);
            DataSet ds = new DataSet();

            sda.Fill(ds, "HRMUser");
            sda.Dispose();
            return ds;
        }
    }
}
