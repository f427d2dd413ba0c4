// Strings: the part's resource class (PartsConfigurator reads these six), looked up in Strings.resx (manifest
// ZALDETIA.PartsConfigurator.resources.Strings) like the other parts' Strings classes.
namespace ZALDETIA.PartsConfigurator
{
    internal class Strings
    {
        private static readonly global::System.Resources.ResourceManager resourceMan =
            new global::System.Resources.ResourceManager("ZALDETIA.PartsConfigurator.resources.Strings", typeof(Strings).Assembly);

        /// <summary>Brands are enabled on the remote path without the main database's connection string.</summary>
        internal static string PartsConfiguratorInvalidEnableBrandsSetting { get { return resourceMan.GetString("PartsConfiguratorInvalidEnableBrandsSetting"); } }

        /// <summary>{0}: the data access mode the configurator has no data access for.</summary>
        internal static string UnimplementedDataAccessMode { get { return resourceMan.GetString("UnimplementedDataAccessMode"); } }

        /// <summary>A PK vendor's configurator data is given twice under one backend name.</summary>
        internal static string IdenticalPKVendorBackendName { get { return resourceMan.GetString("IdenticalPKVendorBackendName"); } }

        /// <summary>The icon is set through AppIconImage (base64), not AppIcon.</summary>
        internal static string UseAppIconImage { get { return resourceMan.GetString("UseAppIconImage"); } }

        /// <summary>{0}: a quick code that is not TREEID&lt;id&gt;[|WSID&lt;id&gt;].</summary>
        internal static string UnsupportedQuickCodeFormat { get { return resourceMan.GetString("UnsupportedQuickCodeFormat"); } }

        /// <summary>The line's part is no longer in the catalogue.</summary>
        internal static string SpecifiedPartNotFound { get { return resourceMan.GetString("SpecifiedPartNotFound"); } }
    }
}
