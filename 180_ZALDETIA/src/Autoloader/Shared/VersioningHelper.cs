/*
 * Supplies shared XML writer settings (indented, no declaration, automatic conformance) used by
 * the update record serializers. It also supplies a version map builder that fills a new
 * string-to-int dictionary through its overload.
 */
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.Autoloader.Shared
{
    public static class XmlSettingHelper
    {
        /// <summary>
        /// A new settings object is built on each call, so one caller's changes do not reach
        /// another.
        /// </summary>
        public static XmlWriterSettings GetSettings()
        {
            return new XmlWriterSettings()
            {
                Indent = true,
                OmitXmlDeclaration = true,
                ConformanceLevel = ConformanceLevel.Auto,
            };
        }
    }

    public static class VersioningHelper
    {
        public static Dictionary<string, int> GetVersionMapping()
        {
            Dictionary<string, int> retVal = new Dictionary<string, int>();
            GetVersionMapping(retVal);

            return retVal;
        }

        public static void GetVersionMapping(Dictionary<string, int> versions)
        {
        }
    }
}
