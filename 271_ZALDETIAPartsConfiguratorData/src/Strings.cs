// Strings (DataAccessCommon reads these three): the part's resource class, looked up in Strings.resx (manifest
// ZALDETIA.PartsConfigurator.Data.resources.Strings) like the other parts' Strings classes.
namespace ZALDETIA.PartsConfigurator.Data
{
    internal class Strings
    {
        private static readonly global::System.Resources.ResourceManager resourceMan =
            new global::System.Resources.ResourceManager("ZALDETIA.PartsConfigurator.Data.resources.Strings", typeof(Strings).Assembly);

        /// <summary>Label prefix of a part whose obsolete date has passed.</summary>
        internal static string Obsolete { get { return resourceMan.GetString("Obsolete"); } }

        /// <summary>Tooltip of a part node: {0} part number, {1} description.</summary>
        internal static string PartNumber { get { return resourceMan.GetString("PartNumber"); } }

        /// <summary>Tooltip of a part node without description: {0} part number.</summary>
        internal static string NullDescriptionPartNumber { get { return resourceMan.GetString("NullDescriptionPartNumber"); } }
    }
}
