/*
 * Checks how CustomContactSearchHelper picks the contact search plug-in. AppObjectWith writes a
 * configuration naming an assembly and a class into a temporary folder and builds an application
 * object over it. The test asks the helper for a search twice: once with a class that exists and
 * once with one that doesn't. Both calls use the same folder, so the second call's files overwrite
 * the first's.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CustomContactSearch;

namespace Suite.Tests
{
    public class CustomContactSearchTests
    {
        // The dealer's contact search plug-in: the assembly and class named in the configuration.
        public class DealerSearch : ICustomContactSearch
        {
            /// <summary>
            /// Only the type matters to these tests, so every member returns a fixed value.
            /// </summary>
            public ClientsStruct DoRequest(CustomContactSearchParameters param) { return null; }
            public Opportunity OpportunityRequest(CustomContactSearchParameters param) { return null; }
            public bool RequestServicesAvailable(CustomContactSearchParameters param) { return true; }
            public bool DefaultCustomerForUser(CustomContactSearchParameters param) { return false; }
        }

        /// <summary>
        /// Writes the encrypted main configuration and the plain remote server file into dir, then
        /// builds the application object with local data access initialization skipped.
        /// </summary>
        private static clsApplicationObject AppObjectWith(string dir, string searchClass)
        {
            // The configured assembly is this test assembly, so the class is looked up here.
            new Encryption().Encrypt("<CONFIGURATION><config CustomerSearchAssembly=\"Suite.Tests\"/>" +
                "<config CustomerSearchClass=\"" + searchClass + "\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>");
            return new clsApplicationObject(new ApplicationObjectCreationParams
            {
                AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true
            });
        }

        // The configured class is created (its name matched without regard to case); a class that isn't there is named in the error.
        [Fact]
        public void TheConfiguredSearchIsCreatedAndAMissingOneNamed()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ccs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // The lower-case name with '+', the CLR separator for a nested type, still yields
                // DealerSearch, so the class name is matched ignoring case.
                Assert.IsType<DealerSearch>(CustomContactSearchHelper.CreateCustomSearch(AppObjectWith(dir, "suite.tests.customcontactsearchtests+dealersearch")));
                var error = Assert.Throws<ApplicationException>(() => CustomContactSearchHelper.CreateCustomSearch(AppObjectWith(dir, "Suite.Tests.NoSuchSearch")));
                // The message holds the configured assembly name, a dot, then the configured class
                // name, which here begins with the same namespace again.
                Assert.Contains("Suite.Tests.Suite.Tests.NoSuchSearch", error.Message);
            }
            finally { Directory.Delete(dir, true); }
        }
    }
}
