using LORVAVEX.EVRERA.DataAccess;
using ServerZeroCore.BusinessLayer;
using System.Data;
using System.Linq;
using Xunit;

namespace ServerZeroCore.Tests
{
    /// <summary>
    /// The database list and the database check of the monitor task's form (CLS_SqlConnection_BAL over CLS_SqlConnection_DAL),
    /// against the SQL Server stand-in.
    /// </summary>
    public class SqlConnectionTests
    {
        [Fact]
        public void DataBases_AreListed_AndAnExistingOneIsToldFromAMissingOne()
        {
            using (new System.Transactions.TransactionScope(System.Transactions.TransactionScopeOption.Suppress)) // no ambient transaction left by an earlier test
            using (var sql = new SqlServerStandIn())
            {
                string server = $"127.0.0.1,{sql.Port}";
                SqlHelper.CreateDatabase(server, "sa", "x", "Ventas");

                var names = CLS_SqlConnection_BAL.GetDataBases(server, "sa", "x").Rows.Cast<DataRow>().Select(r => (string)r["NAME"]).ToList();
                Assert.Equal("master", names.First());
                Assert.Contains("Ventas", names);

                Assert.True(CLS_SqlConnection_BAL.IsDataBaseAvailable(SqlHelper.BuildSQLConnectionString(server, "sa", "x", "Ventas"), out string noError), noError);
                Assert.False(CLS_SqlConnection_BAL.IsDataBaseAvailable(SqlHelper.BuildSQLConnectionString(server, "sa", "x", "Compras"), out string error));
                Assert.Contains("Compras", error);
            }
        }
    }
}
