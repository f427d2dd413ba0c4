/*
 * Holds cache settings, two enable flags and a local and UNC cache directory, with a copy
 * constructor and XML round-tripping under a DataCacheOptions root. The parameterless constructor
 * delegates to the copy constructor with null, which sets both flags false and both directories
 * empty. Loading only overwrites properties whose elements are present, so the result depends on
 * the values the instance already held.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary
{
	public class DataCacheOptions
	{
        public DataCacheOptions() : this(null)
        {
        }

        /// <summary>
        /// Copies each of the four properties from oClone, or applies the defaults when oClone is
        /// null; the strings are shared references, which is harmless since strings are immutable.
        /// </summary>
        public DataCacheOptions(DataCacheOptions oClone)
        {
            if (oClone == null)
            {
                this.AutoloaderCacheEnabled = false;
                this.QuoteCacheEnabled = false;
                this.CacheDirectory = string.Empty;
                this.CacheDirectoryUNC = string.Empty;
            }
            else
            {
                this.AutoloaderCacheEnabled = oClone.AutoloaderCacheEnabled;
                this.QuoteCacheEnabled = oClone.QuoteCacheEnabled;
                this.CacheDirectory = oClone.CacheDirectory;
                this.CacheDirectoryUNC = oClone.CacheDirectoryUNC;
            }
        }

        public bool AutoloaderCacheEnabled { get; set; }
        public bool QuoteCacheEnabled { get; set; }
        public string CacheDirectory { get; set; }
        public string CacheDirectoryUNC { get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("DataCacheOptions");

            xw.WriteStartElement("AutoloaderCacheEnabled");
            xw.WriteString(this.AutoloaderCacheEnabled.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("QuoteCacheEnabled");
            xw.WriteString(this.QuoteCacheEnabled.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CacheDirectory");
            xw.WriteString(this.CacheDirectory);
            xw.WriteEndElement();

            // CacheDirectoryUNC is written only when it has text, so an empty value produces no
            // element and a later load leaves the target's existing UNC value in place.
            if (!string.IsNullOrEmpty(this.CacheDirectoryUNC))
            {
                xw.WriteStartElement("CacheDirectoryUNC");
                xw.WriteString(this.CacheDirectoryUNC);
                xw.WriteEndElement();
            }

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            // A null or empty string leaves every property unchanged rather than throwing.
            if (string.IsNullOrEmpty(serialization))
            {
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            XmlNode rootNode = doc.DocumentElement;

            if (rootNode == null)
            {
                return;
            }

            XmlNode item;

            item = rootNode.SelectSingleNode("AutoloaderCacheEnabled");
            // Convert.ToBoolean accepts the True/False text written by GetSerialization in any
            // letter case; other text throws FormatException.
            if (item != null) { this.AutoloaderCacheEnabled = System.Convert.ToBoolean(item.InnerText); }

            item = rootNode.SelectSingleNode("QuoteCacheEnabled");
            if (item != null) { this.QuoteCacheEnabled = System.Convert.ToBoolean(item.InnerText); }

            item = rootNode.SelectSingleNode("CacheDirectory");
            if (item != null) { this.CacheDirectory = item.InnerText; }

            item = rootNode.SelectSingleNode("CacheDirectoryUNC");
            if (item != null) { this.CacheDirectoryUNC = item.InnerText; }
        }
    }
}
