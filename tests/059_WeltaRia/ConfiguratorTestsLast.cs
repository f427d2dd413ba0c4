using System.Collections.Generic;
using System.Linq;
using Xunit;
using Xunit.Abstractions;

[assembly: TestCollectionOrderer("Suite.Tests.ConfiguratorTestsLast", "Suite.Tests")]

namespace Suite.Tests
{
    // The window and door configurator's tests run after the others: each call loads the PK libraries into a domain of
    // its own and unloads it, and under Mono a later test of the same libraries' types in the test domain (the TELDATOR
    // designer's) then fails now and then to find their members.
    public class ConfiguratorTestsLast : ITestCollectionOrderer
    {
        public IEnumerable<ITestCollection> OrderTestCollections(IEnumerable<ITestCollection> testCollections)
        {
            return testCollections.OrderBy(c => c.DisplayName.Contains(nameof(WindowConfigurationTests)) || c.DisplayName.Contains(nameof(WindowAndDoorConfiguratorTests)) ? 1 : 0);
        }
    }
}
