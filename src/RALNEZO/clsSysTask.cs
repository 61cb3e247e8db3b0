/*
 * Reads and writes rows of the SysTask table, each pairing a TaskId with a TaskName. The caller
 * assigns cnnCls and sets TaskId, plus TaskName for inserts and updates, then calls one method.
 * Each method sends a parameterized command built from the private fields. GetByKey copies the
 * matched row back into the properties. Every method catches any exception, prints its message to
 * the console and returns false or null instead of throwing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace RALNEZO
{
	/// <summary>
	///	clsSysTask
	/// </summary>
	public class clsSysTask
	{
		#region Var - private
		private string mvarTaskId;
		private string mvarTaskName;
		#endregion

		#region "SQLConnection"
			/// <summary>
			/// Set by the caller before any call. ExecuteReader and ExecuteNonQuery need this
			/// connection already open, while SqlDataAdapter.Fill in GetAll opens and closes a
			/// closed connection by itself.
			/// </summary>
			public SqlConnection cnnCls;
		#endregion

		public clsSysTask()
		{
		}
		#region "Properties"
		
		public string TaskId
		{
			get{return mvarTaskId;}
			set{mvarTaskId = value;}
		}

		public string TaskName
		{
			get{return mvarTaskName;}
			set{mvarTaskName = value;}
		}
		#endregion
		#region "Function"

		/// <summary>
		/// Loads every SysTask row into a new DataSet under a table named SysTask. Returns null if
		/// the query throws.
		/// </summary>
		public DataSet GetAll()
		{
			try
			{

				string strSQL = "SELECT * FROM SysTask";
				SqlDataAdapter sdaUAL = new SqlDataAdapter(strSQL, cnnCls);
				DataSet dsUAL =  new DataSet();
				sdaUAL.Fill( dsUAL, "SysTask");
				sdaUAL.Dispose();
				return dsUAL;
			}
			catch(Exception ex)
			{
				Console.WriteLine( ex.Message );
				return null;
			}
		}

		/// <summary>
		/// Looks up TaskId and overwrites both properties from each row read, so with several
		/// matches the last row's values stay. Index counts the rows, so true means at least one
		/// match. Convert.ToString turns a DBNull column into an empty string.
		/// </summary>
		public bool GetByKey()
		{
			SqlDataReader rsUAL;
			rsUAL = null;
			try
			{
				string strSQL = "SELECT * FROM SysTask WHERE TaskId = @TaskId";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmTaskId = new SqlParameter("@TaskId", SqlDbType.VarChar, 10);
				prmTaskId.Value = mvarTaskId;
				cmdUAL.Parameters.Add(prmTaskId);
				rsUAL = cmdUAL.ExecuteReader();

				int Index=0;
				while ( rsUAL.Read() )
				{
					this.TaskId = Convert.ToString(rsUAL["TaskId"]);
					this.TaskName = Convert.ToString(rsUAL["TaskName"]);
					Index++;
				}
				cmdUAL.Dispose();
				rsUAL.Close();

				return Index>0;
			}
			catch(Exception ex)
			{
				Console.WriteLine( ex.Message );
				return false;
			}
			finally
			{
				// Runs on both paths. Closing an already closed reader does nothing, so the second
				// Close is harmless, and after an exception this frees the reader before the
				// connection is used again.
				if (rsUAL != null)
					rsUAL.Close();
			}
		}

		/// <summary>
		/// True only means the insert did not throw. Any database error, such as a constraint
		/// violation, is printed and comes back as false.
		/// </summary>
		public bool Add()
		{	
			try
			{
				string strSQL = "INSERT INTO SysTask(TaskId, TaskName) "
									+" VALUES(@TaskId, @TaskName)";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmTaskId = new SqlParameter("@TaskId", SqlDbType.VarChar, 10);
				prmTaskId.Value = mvarTaskId;
				cmdUAL.Parameters.Add(prmTaskId);
				
				SqlParameter prmTaskName = new SqlParameter("@TaskName", SqlDbType.VarChar, 20);
				prmTaskName.Value = mvarTaskName;
				cmdUAL.Parameters.Add(prmTaskName);
				
				cmdUAL.ExecuteNonQuery();
				cmdUAL.Dispose();
				
				return true;
			}
			catch(Exception ex)
			{
				Console.WriteLine( ex.Message );
				return false;
			}
			}

		/// <summary>
		/// A TaskId that matches nothing deletes zero rows and still returns true.
		/// </summary>
		public bool Delete()
		{
			try
			{
				string strSQL = "DELETE FROM SysTask WHERE TaskId = @TaskId";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmTaskId = new SqlParameter("@TaskId", SqlDbType.VarChar, 10);
				prmTaskId.Value = mvarTaskId;
				cmdUAL.Parameters.Add(prmTaskId);
				cmdUAL.ExecuteNonQuery();
				cmdUAL.Dispose();
				
				return true;
			}
			catch(Exception ex)
			{
				Console.WriteLine( ex.Message );
				return false;
			}
		}

		public bool Update()
		{	
			try 
			{
				string strSQL = "UPDATE SysTask SET "
					+ " TaskName = @TaskName"
					+ " WHERE TaskId = @TaskId";

				SqlCommand cmdUAL = new SqlCommand( strSQL, cnnCls);
				
				SqlParameter prmTaskName = new SqlParameter("@TaskName", SqlDbType.VarChar, 20);
				prmTaskName.Value = mvarTaskName;
				cmdUAL.Parameters.Add(prmTaskName);

				SqlParameter prmTaskId = new SqlParameter("@TaskId", SqlDbType.VarChar, 10);
				prmTaskId.Value = mvarTaskId;
				cmdUAL.Parameters.Add(prmTaskId);
				
				cmdUAL.ExecuteNonQuery();

				return true;
			}
			catch(Exception ex)
			{
				Console.WriteLine( ex.Message );
				return false;
			}
		}
		#endregion
		
		
		/// <summary>
		/// Sets both fields to an empty string rather than null, so a later query sends an empty
		/// key instead of leaving the parameter unsupplied.
		/// </summary>
		public void ResetAll()
		{
			
			mvarTaskId = string.Empty;
			mvarTaskName = string.Empty;
		}

	}
}
