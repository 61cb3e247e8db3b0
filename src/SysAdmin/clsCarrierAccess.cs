/*
 * Manages CarrierAccess rows, each granting one Carrier to a UserOrGroupId. The caller assigns
 * cnnCls and sets the properties before calling. GetByKey returns every carrier for an id as a
 * DataSet, Add inserts one pair, Delete clears all carriers for the id, and Delete2 removes one
 * pair. Failures come back as null or false instead of throwing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SysAdmin
{
	/// <summary>
	///	clsCarrierAccess
	/// </summary>
	public class clsCarrierAccess
	{
		#region Var - private
		private string mvarUserOrGroupId;
		private string mvarCarrier;
		#endregion

		#region "SQLConnection"
			/// <summary>
			/// Must be open for Delete, Delete2 and Add. GetByKey fills through an adapter, which
			/// opens a closed connection for the call.
			/// </summary>
			public SqlConnection cnnCls;
		#endregion

		public clsCarrierAccess()
		{
		}
		#region "Properties"
		
		public string UserOrGroupId
		{
			get{return mvarUserOrGroupId;}
			set{mvarUserOrGroupId = value;}
		}
		
		public string Carrier
		{
			get{return mvarCarrier;}
			set{mvarCarrier = value;}
		}
		#endregion
		#region "Function"

		/// <summary>
		/// Returns a table named CarrierAccess holding all rows for UserOrGroupId. The table is
		/// empty, not null, when nothing matches. Unlike the other methods, a failure returns null
		/// without printing anything.
		/// </summary>
		public DataSet GetByKey()
		{
			try
			{
				string strSQL = "SELECT * FROM CarrierAccess WHERE UserOrGroupId = @UserOrGroupId";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);
				SqlParameter prmUserOrGroupId = new SqlParameter("@UserOrGroupId", SqlDbType.VarChar, 20);
				prmUserOrGroupId.Value = mvarUserOrGroupId;
				cmdUAL.Parameters.Add(prmUserOrGroupId);
				SqlDataAdapter sdaUAL = new SqlDataAdapter(cmdUAL);
				DataSet dsUAL = new DataSet();
				sdaUAL.Fill(dsUAL, "CarrierAccess");
				sdaUAL.Dispose();

				return dsUAL;

			}
			catch(Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// Removes every carrier granted to this id. Returns true even if none existed.
		/// </summary>
		public bool Delete()
		{
			try
			{
				string strSQL = "DELETE CarrierAccess WHERE UserOrGroupId = @UserOrGroupId";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmUserOrGroupId = new SqlParameter("@UserOrGroupId", SqlDbType.VarChar, 20);
				prmUserOrGroupId.Value = mvarUserOrGroupId;
				cmdUAL.Parameters.Add(prmUserOrGroupId);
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
		/// Needs both properties set. Only the row matching this id and this carrier is deleted.
		/// </summary>
		public bool Delete2()
		{
			try
			{
				string strSQL = "DELETE CarrierAccess WHERE UserOrGroupId = @UserOrGroupId AND Carrier = @Carrier";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmUserOrGroupId = new SqlParameter("@UserOrGroupId", SqlDbType.VarChar, 20);
				prmUserOrGroupId.Value = mvarUserOrGroupId;
				cmdUAL.Parameters.Add(prmUserOrGroupId);
				SqlParameter prmCarrier = new SqlParameter("@Carrier", SqlDbType.VarChar, 2);
				prmCarrier.Value = mvarCarrier;
				cmdUAL.Parameters.Add(prmCarrier);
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
		/// Returns true when the insert did not throw. Any database error is printed and returned
		/// as false.
		/// </summary>
		public bool Add()
		{	
			try
			{
				string strSQL = "INSERT INTO CarrierAccess(UserOrGroupId, Carrier) "
									+" VALUES(@UserOrGroupId, @Carrier)";
				SqlCommand cmdUAL = new SqlCommand(strSQL, cnnCls);	
				SqlParameter prmUserOrGroupId = new SqlParameter("@UserOrGroupId", SqlDbType.VarChar, 20);
				prmUserOrGroupId.Value = mvarUserOrGroupId;
				cmdUAL.Parameters.Add(prmUserOrGroupId);
				
				SqlParameter prmCarrier = new SqlParameter("@Carrier", SqlDbType.VarChar, 10);
				prmCarrier.Value = mvarCarrier;
				cmdUAL.Parameters.Add(prmCarrier);
				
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

		#endregion


	}
}
