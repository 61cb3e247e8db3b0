/*
 * Keeps key/value settings in the SysDynamic table, one row per DataKey holding a name, a current
 * value and a default value. The object's four fields act as a one-row buffer: GetByKey fills them
 * from the database, the writers send them as parameters, and ResetAll blanks them. GetByKey and
 * the writers execute directly on cnnCls, which must be open, while GetAll uses an adapter.
 * Failures are printed to the console and surface as false or null rather than as exceptions.
 */
using System;

using System.Data.SqlClient;
using System.Windows.Forms;

namespace SysAdmin
{
    public class clsSysDynamic
    {
        public const string FLIGHT_CREATION_ENABLED = "AFC";

        public SqlConnection cnnCls;
        private string mvarDataKey;
        private string mvarDataName;
        private string mvarDataValue;
        private string mvarDefaultValue;

        /// <summary>
        /// Input for GetByKey, Delete and Update, and overwritten by GetByKey with the value read
        /// back.
        /// </summary>
        public string DataKey
        {
            get { return mvarDataKey; }
            set { mvarDataKey = value; }
        }

        public string DataName
        {
            get { return mvarDataName; }
            set { mvarDataName = value; }
        }

        public string DataValue
        {
            get { return mvarDataValue; }
            set { mvarDataValue = value; }
        }

        public string DefaultValue
        {
            get { return mvarDefaultValue; }
            set { mvarDefaultValue = value; }
        }

        /// <summary>
        /// Returns every row as a table named SysDynamic; the buffer fields are neither read nor
        /// changed.
        /// </summary>
        public System.Data.DataSet GetAll()
        {
            try
            {
                string strSQL = "SELECT * FROM SysDynamic";
                SqlDataAdapter dptCls = new SqlDataAdapter(strSQL, cnnCls);
                System.Data.DataSet dtsCls = new System.Data.DataSet();
                dptCls.Fill(dtsCls, "SysDynamic");

                dptCls.Dispose();

                return dtsCls;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Looks up the row for the current DataKey, copies its columns into the fields, and
        /// returns true if at least one row came back. With no match the fields keep their previous
        /// values; if several rows matched, the last one read wins. DBNull columns become empty
        /// strings through Convert.ToString.
        /// </summary>
        public bool GetByKey()
        {
            SqlDataReader myReader = null;
            try
            {
                string myQueryString = "SELECT * FROM SysDynamic WHERE DataKey = @DataKey";
                SqlCommand myCommand = new SqlCommand(myQueryString, cnnCls);

                SqlParameter paramDataKey;
                paramDataKey = new SqlParameter("@DataKey", System.Data.SqlDbType.VarChar, 10);
                paramDataKey.Value = mvarDataKey;
                myCommand.Parameters.Add(paramDataKey);

                myReader = myCommand.ExecuteReader();
                int i = 0;
                while (myReader.Read())
                {
                    mvarDataKey = Convert.ToString(myReader["DataKey"]);
                    mvarDataName = Convert.ToString(myReader["DataName"]);
                    mvarDataValue = Convert.ToString(myReader["DataValue"]);
                    mvarDefaultValue = Convert.ToString(myReader["DefaultValue"]);
                    i++;
                }
                myCommand.Dispose();
                myReader.Close();

                if (i > 0) return true;
                return false;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
            finally
            {
                // Also closes the reader when reading throws; closing an already closed reader has
                // no further effect.
                if (myReader != null) myReader.Close();
            }
        }

        /// <summary>
        /// Inserts the current fields as a new row and returns true; any database error, such as a
        /// constraint violation, is printed and returns false. The key is typed varchar(10) and the
        /// other three nvarchar(50), which carry Unicode text.
        /// </summary>
        public bool Add()
        {
            try
            {
                string myInsString;
                myInsString = "INSERT INTO SysDynamic(DataKey, DataName, DataValue, DefaultValue) VALUES(@DataKey, @DataName, @DataValue, @DefaultValue)";

                SqlCommand myCommand = new SqlCommand(myInsString, cnnCls);

                SqlParameter paramDataKey;
                paramDataKey = new SqlParameter("@DataKey", System.Data.SqlDbType.VarChar, 10);
                paramDataKey.Value = mvarDataKey;
                myCommand.Parameters.Add(paramDataKey);

                SqlParameter paramDataName;
                paramDataName = new SqlParameter("@DataName", System.Data.SqlDbType.NVarChar, 50);
                paramDataName.Value = mvarDataName;
                myCommand.Parameters.Add(paramDataName);

                SqlParameter paramDataValue;
                paramDataValue = new SqlParameter("@DataValue", System.Data.SqlDbType.NVarChar, 50);
                paramDataValue.Value = mvarDataValue;
                myCommand.Parameters.Add(paramDataValue);

                SqlParameter paramDefaultValue;
                paramDefaultValue = new SqlParameter("@DefaultValue", System.Data.SqlDbType.NVarChar, 50);
                paramDefaultValue.Value = mvarDefaultValue;
                myCommand.Parameters.Add(paramDefaultValue);
                
                // Needs cnnCls open: unlike the adapter in GetAll, ExecuteNonQuery does not open
                // the connection itself.
                myCommand.ExecuteNonQuery();
                myCommand.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }

        public bool Delete()
        {
            try
            {
                // Returns true even when no row had that key, because the affected-row count is
                // not checked.
                string myDQLString = "DELETE FROM SysDynamic WHERE DataKey = @DataKey";
                SqlCommand myCommand = new SqlCommand(myDQLString, cnnCls);

                SqlParameter paramDataKey;
                paramDataKey = new SqlParameter("@DataKey", System.Data.SqlDbType.VarChar, 10);
                paramDataKey.Value = mvarDataKey;
                myCommand.Parameters.Add(paramDataKey);

                myCommand.ExecuteNonQuery();
                myCommand.Dispose();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }

        public bool Update()
        {
            try
            {
                string myUpdString;
                // DataKey appears in both SET and WHERE with the same value, so the key itself
                // never changes and this method cannot rename a key. A key with no row updates
                // nothing and still returns true.
                myUpdString = "UPDATE SysDynamic SET " +
				" DataKey = @DataKey, " +
				" DataName = @DataName, " +
				" DataValue = @DataValue, " +
				" DefaultValue = @DefaultValue" +
                " WHERE DataKey = @DataKey";

                SqlCommand myCommand = new SqlCommand(myUpdString, cnnCls);                

                SqlParameter paramDataKey;
                paramDataKey = new SqlParameter("@DataKey", System.Data.SqlDbType.VarChar, 10);
                paramDataKey.Value = mvarDataKey;
                myCommand.Parameters.Add(paramDataKey);

                SqlParameter paramDataName;
                paramDataName = new SqlParameter("@DataName", System.Data.SqlDbType.NVarChar, 50);
                paramDataName.Value = mvarDataName;
                myCommand.Parameters.Add(paramDataName);

                SqlParameter paramDataValue;
                paramDataValue = new SqlParameter("@DataValue", System.Data.SqlDbType.NVarChar, 50);
                paramDataValue.Value = mvarDataValue;
                myCommand.Parameters.Add(paramDataValue);

                SqlParameter paramDefaultValue;
                paramDefaultValue = new SqlParameter("@DefaultValue", System.Data.SqlDbType.NVarChar, 50);
                paramDefaultValue.Value = mvarDefaultValue;
                myCommand.Parameters.Add(paramDefaultValue);                
                
                myCommand.ExecuteNonQuery();
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Clears the buffer to empty strings, not null, so a following Add stores empty values
        /// rather than NULL.
        /// </summary>
        public void ResetAll()
        {
            mvarDataKey = string.Empty;
            mvarDataName = string.Empty;
            mvarDataValue = string.Empty;
            mvarDefaultValue = string.Empty;
        }
    }
}
