/*
 * Provides checks against SQL Server: listing the databases on a server and testing whether a
 * connection string can open a connection.
 */
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Data;
using System.Data.SqlClient;

namespace ServerZeroCore.DataLayer
{
	public class CLS_SqlConnection_DAL
	{
		#region METHODS...

		public static DataTable GetDataBases(string Server, string User, string Password)
        {
			try
			{
				// The connection is made to the master database with the given credentials,
				// because sys.databases lists every database on the server.
				string conString = SqlHelper.BuildSQLConnectionString(Server, User, Password, "master");
				return SqlHelper.ExecuteDatatable(string.Format("SELECT NAME FROM SYS.DATABASES ORDER BY DATABASE_ID"), conString);
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("GetDataBases: {0}", ex.Message));
			}
		}

		/// <summary>
		/// This method never throws. Any failure, including an empty connection string, returns
		/// false and puts the exception message in ErrorMessage.
		/// </summary>
		public static bool IsDataBaseAvailable(string ConnectionString, out string ErrorMessage)
		{
			try
			{
				ErrorMessage = string.Empty;

				if (string.IsNullOrWhiteSpace(ConnectionString))
				{
					throw new Exception("No se recibió la cadena conexión.");
				}

				using (var connection = new SqlConnection(ConnectionString))
				{
					// Opening the connection is the whole test. The using block disposes it even
					// if Close is not reached.
					connection.Open();
					connection.Close();
				}

				return true;
			}
			catch (Exception ex)
			{
				ErrorMessage = ex.Message;
				return false;
			}
		}

		#endregion
	}
}
