using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace SysAdmin.Tests
{
    /// <summary>
    /// Base of the database tests: each test gets an open connection of its own to the database of
    /// WELNONO_SQL (else the default one), and keys that no other test uses.
    /// </summary>
    public abstract class DbTest : IDisposable
    {
        public static readonly string strCnn = Environment.GetEnvironmentVariable("WELNONO_SQL")
            ?? "Data Source=127.0.0.1,14330;Initial Catalog=WELNONO;User ID=sa;Password=sa";
        /// <summary>Nothing listens on port 1, so every statement on it fails.</summary>
        public const string strDeadCnn = "Data Source=127.0.0.1,1;Initial Catalog=WELNONO;User ID=sa;Password=sa;Connect Timeout=2";
        static readonly Random rndKey = new Random();
        protected readonly SqlConnection cnnCls;

        protected DbTest()
        {
            cnnCls = new SqlConnection(strCnn);
            cnnCls.Open();
        }

        public void Dispose()
        {
            cnnCls.Close();
        }

        protected static string Key(int intLen)
        {
            const string strChars = "ABCDEFGHJKLMNPQRSTUVWXYZ0123456789";
            lock (rndKey)
                return new string(Enumerable.Range(0, intLen).Select(i => strChars[rndKey.Next(strChars.Length)]).ToArray());
        }

        /// <summary>A new active user; its id is returned.</summary>
        protected string AddUser()
        {
            clsSysUser objUser = new clsSysUser { cnnCls = cnnCls, UserId = Key(10), UserName = "Test user", UserPwd = "pw", Status = true };
            if (!objUser.Add(0, "", "HO", 0)) throw new Exception("user not added");
            return objUser.UserId;
        }

        /// <summary>The given column of every row of the first table.</summary>
        protected static string[] Column(DataSet dsData, string strColumn)
        {
            return dsData.Tables[0].Rows.Cast<DataRow>().Select(r => Convert.ToString(r[strColumn])).ToArray();
        }

        /// <summary>Runs SQL for what the libraries cannot read or write themselves; values go in as @p0, @p1, ...</summary>
        protected object Scalar(string strSql, params object[] arrValues)
        {
            SqlCommand cmdSql = new SqlCommand(strSql, cnnCls);
            for (int i = 0; i < arrValues.Length; i++)
                cmdSql.Parameters.AddWithValue("@p" + i, arrValues[i]);
            return cmdSql.ExecuteScalar();
        }
    }
}
