using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// Contains the runtime setting for <see cref="ProductConfigurator360"/>
    /// </summary>
    internal class ProductConfigurator360Settings
    {
        /// <summary>
        /// InternalLineTypeId and MaximumQuantity are only set while the constructor runs.
        /// </summary>
        public int InternalLineTypeId { get; private set; }
        public int MaximumQuantity { get; private set; }

        /// <summary>
        /// Public Constructor
        /// </summary>
        /// <param name="filePath">Path to the config file</param>
        public ProductConfigurator360Settings(string filePath)
        {
            // assign any defaults values here.
            InternalLineTypeId = -1;
            // Used when no config file sets MaximumQuantity. A later file or the localized file
            // can override it.
            MaximumQuantity = 99999;

            ReadConfigFile(filePath);
        }

        /// <summary>
        /// Reads the config file and parses the values. 
        /// </summary>
        /// <param name="filePath">Path to the config file</param>
        private void ReadConfigFile(string filePath)
        {
            // Only files matching *.config.enc are read. With none present the decrypted text is
            // likely not valid XML, and LoadXml throws.
            DirectoryInfo directory = new DirectoryInfo(filePath);
            FileInfo[] infos = directory.GetFiles("*.config.enc");
            string config = new Encryption().DecryptAndUpdateIP(Encryption.GetOrderedConfigFiles(infos, "configurator", ".config.enc"), new List<FileInfo>());
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(config);
            // The encrypted config is applied first, so the localized configuration processed
            // after it wins for any setting that both define.
            ProcessTree(doc.DocumentElement);
            doc = ConfiguratorUtilities.GetLocalizedConfiguration(directory);
            if (doc != null)
                ProcessTree(doc.DocumentElement);
        }

        /// <summary>
        /// Walks the Xml tree parsed earlier from the config file and loads the setting values.
        /// </summary>
        /// <param name="node">A tree node</param>
        private void ProcessTree(XmlNode node)
        {
            // Only the given node and child elements named "config" are visited. Settings on other
            // nested elements are ignored.
            if (node != null)
            {
                ProcessNode(node);

                if (node.HasChildNodes)
                {
                    node = node.FirstChild;

                    while (node != null)
                    {
                        // Recursion goes through nested config elements at any depth.
                        if ("config" == node.Name)       // since config contains a node including 2 children we explicitly check for them here. 
                            ProcessTree(node);
                        node = node.NextSibling;
                    }
                }
            }
        }

        /// <summary>
        /// Checks a particular node for a known config setting and sets the property value if present.
        /// </summary>
        /// <param name="node">An XML node</param>
        private void ProcessNode(XmlNode node)
        {
            // Only the MaximumQuantity parse uses the invariant culture. InternalLineTypeID is
            // parsed with the current culture.
            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            if (XmlNodeType.Element == node.NodeType)
            {
                foreach (XmlNode attribute in node.Attributes)
                {
                    switch (attribute.Name)
                    {
                        case "InternalLineTypeID":
                            // A value that is not an integer throws FormatException, and the
                            // exception escapes the constructor.
                            InternalLineTypeId = Int32.Parse(attribute.Value);
                            break;
                        case "MaximumQuantity":
                            double result = Double.Parse(attribute.Value.ToString(), provider);
                            // Convert.ToInt32 rounds to even, so "2.5" becomes 2 and "3.5" becomes
                            // 4. A value outside the int range throws OverflowException.
                            MaximumQuantity = Convert.ToInt32(result);
                            break;
                    }
                }
            }
        }
    }
}
