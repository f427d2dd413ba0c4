using System;
using System.IO;
using WeltaRia;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    // The line configurators' settings entries (the local database's Configurators and Versions rows) and the configurator
    // call the quote makes with them: a local database as the program makes it, a configurator's entry, and a CallConfigurator on it.
    internal sealed class LineConfiguratorSettings : IDisposable
    {
        private readonly string m_sFolder;
        public clsDataAccess DataAccess { get; }
        public clsQuotation Quote { get; } = new clsQuotation();
        public CallConfigurator Call { get; }
        public ConfiguratorStruct Version { get; }

        public LineConfiguratorSettings(Guid versionID)
        {
            m_sFolder = Path.Combine(Path.GetTempPath(), "lcs" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(m_sFolder);
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(m_sFolder, true);
            DataAccess = new clsDataAccess(appConfig.ClientTaxCodeLocation, m_sFolder, appConfig.BrandFilter, appConfig);
            DataAccess.Initialize(m_sFolder + @"\centerpoint.db3");
            DataAccess.UserID = Guid.NewGuid();
            // The entry as it ships in the local database's schema: the configurator beside the program (working path '.').
            Version = DataAccess.GetVersionInfo(versionID);
            Call = new CallConfigurator(Version, null, DataAccess, appConfig, Guid.Empty, Quote, null);
        }

        // A line of the configurator, as the quote holds it.
        public clsLineItemMaster Line(string description)
        {
            clsLineItemMaster line = new clsLineItemMaster();
            line.ConfiguratorID = Version.ConfiguratorID;
            line.ConfiguratorVersion = Version.Version;
            line.Description = description;
            line.Quantity = 2;
            return line;
        }

        public void Dispose()
        {
            DataAccess.Dispose();
            try { Directory.Delete(m_sFolder, true); } catch (IOException) { }
        }
    }
}
