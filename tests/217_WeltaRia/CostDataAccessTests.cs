using System.Data.SqlClient;
using System.Reflection;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class CostDataAccessTests
    {
        [Fact]
        public void CostLookupLoadedByNameAsTheConvertorDoesQueriesTheItemMasterItWasGiven()
        {
            // As 208's Convertor: load by assembly and class name (case ignored), then Initialize.
            ACostDataAccess costs = (ACostDataAccess)Assembly.Load("WeltaRia.CostDataAccess").CreateInstance("weltaria.costdataaccess", true);
            costs.Initialize("Data Source=127.0.0.1,1;Connect Timeout=2;Integrated Security=false;User ID=u;Password=p");

            // No SQL Server here: the lookup opens the configured item master and fails on it.
            Assert.Throws<SqlException>(() => costs.LookupPrice("A-1"));
        }
    }
}
