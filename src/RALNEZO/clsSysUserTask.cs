/*
 * Reads and writes rows of SysUserTask, each linking a UserId to a TaskId. The caller assigns
 * cnnCls, fills the properties, then calls one method. GetByKey, Delete and Update all match on
 * TaskId alone, so they see or change every row with that TaskId, whatever its UserId. Exceptions
 * are caught, printed to the console and turned into false or null.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace RALNEZO
{
	/// <summary>
	///	clsSysUserTask
	/// </summary>
	public class clsSysUserTask
	{
		#region Var - private
		private string mvarUserId;
		private string mvarTaskId;
		#endregion

		#region "SQLConnection"
			/// <summary>
			/// Must already be open for GetByKey, Add, Delete and Update. GetAll fills through an
			/// adapter, which opens a closed connection for that one call.
			/// </summary>
			public SqlConnection cnnCls;
		#endregion

		public clsSysUserTask()
		{
		}
		#region "Properties"
		
		public string UserId
		{
			get{return mvarUserId;}
			set{mvarUserId = value;}
		}

		public string TaskId
		{
			get{return mvarTaskId;}
			set{mvarTaskId = value;}
		}
		#endregion
		#region "Function"

		public DataSet GetAll()
		{
			try
			{

				string strSQL = "SELECT * FROM SysUserTask";
				SqlDataAdapter sdaUAL = new SqlDataAdapter(strSQL, cnnCls);
				DataSet dsUAL =  new DataSet();
				sdaUAL.Fill( dsUAL, "SysUserTask");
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
		/// Filters on TaskId only. If several users hold the task, UserId ends up holding the last
		/// row read. Returns true when at least one row matched, and false when none matched or the
		/// query threw.
		/// </summary>
		public bool GetByKey()
		{
			SqlDataReader rsUAL;
			rsUAL = null;
			try
			{
				string strSQL = "SELECT * FROM SysUserTask WHERE TaskId = @TaskId";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmTaskId = new SqlParameter("@TaskId", SqlDbType.VarChar, 10);
				prmTaskId.Value = mvarTaskId;
				cmdUAL.Parameters.Add(prmTaskId);
				rsUAL = cmdUAL.ExecuteReader();

				int Index=0;
				while ( rsUAL.Read() )
				{
					this.UserId = Convert.ToString(rsUAL["UserId"]);
					this.TaskId = Convert.ToString(rsUAL["TaskId"]);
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
				// Closing an already closed reader is harmless, so this also covers the path where
				// the try block closed it.
				if (rsUAL != null)
					rsUAL.Close();
			}
		}

		/// <summary>
		/// UserId is declared VarChar 20 and TaskId VarChar 10, the same sizes the other methods
		/// use. Returns true whenever the insert did not throw.
		/// </summary>
		public bool Add()
		{	
			try
			{
				string strSQL = "INSERT INTO SysUserTask(UserId, TaskId) "
									+" VALUES(@UserId, @TaskId)";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmUserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
				prmUserId.Value = mvarUserId;
				cmdUAL.Parameters.Add(prmUserId);
				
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

		/// <summary>
		/// Removes every user link for this TaskId, not one user-task pair.
		/// </summary>
		public bool Delete()
		{
			try
			{
				string strSQL = "DELETE FROM SysUserTask WHERE TaskId = @TaskId";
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

		/// <summary>
		/// Writes the same UserId into every row with this TaskId. Returns true even when no row
		/// matched.
		/// </summary>
		public bool Update()
		{	
			try 
			{
				string strSQL = "UPDATE SysUserTask SET "
					+ " UserId = @UserId"
					+ " WHERE TaskId = @TaskId";

				SqlCommand cmdUAL = new SqlCommand( strSQL, cnnCls);
				
				SqlParameter prmUserId = new SqlParameter("@UserId", SqlDbType.VarChar, 20);
				prmUserId.Value = mvarUserId;
				cmdUAL.Parameters.Add(prmUserId);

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
		/// Clears both keys to an empty string, so a later call matches empty keys rather than
		/// failing on null parameters.
		/// </summary>
		public void ResetAll()
		{
			
			mvarUserId = string.Empty;
			mvarTaskId = string.Empty;
		}

	}
}
