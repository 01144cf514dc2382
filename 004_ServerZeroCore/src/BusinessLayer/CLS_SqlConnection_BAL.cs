/*
 * Passes database listing and availability checks straight through to CLS_SqlConnection_DAL,
 * returning its results and error message unchanged.
 */
using System.Data;

namespace ServerZeroCore.BusinessLayer
{
	public class CLS_SqlConnection_BAL
	{
        public static DataTable GetDataBases(string Server, string User, string Password)
        {
            return DataLayer.CLS_SqlConnection_DAL.GetDataBases(Server, User, Password);
        }

        public static bool IsDataBaseAvailable(string ConnectionString, out string ErrorMessage)
        {
            return DataLayer.CLS_SqlConnection_DAL.IsDataBaseAvailable(ConnectionString, out ErrorMessage);
        }
    }
}
