/*
 * Reads the manual line configurator's settings from a directory. It first decrypts and merges the
 * "*.config.enc" files, then loads a localized configuration if one exists. Each resulting XML
 * tree is walked for two attributes. Values read later overwrite earlier ones, so the localized
 * file overrides the encrypted files, and within a tree later nodes override earlier ones.
 * InternalLineTypeId stays -1 and MaximumQuantity stays 99999 when no attribute sets them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;

using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor; 

namespace ZALDETIA.ManualLineConfigurator
{
    /// <summary>
    /// Object that defines the ManualLine Configurator's configuration settings.
    /// </summary>
    internal class ManualLineConfigurationSettings
    {
        #region Properties

        public int InternalLineTypeId { get; private set; }
        public int MaximumQuantity { get; private set; }
        #endregion
        
        public ManualLineConfigurationSettings(string filePath) {
            // These defaults are set before ReadConfigFile so that a configuration lacking either
            // attribute still leaves a usable value.
            this.InternalLineTypeId = -1;
            this.MaximumQuantity = 99999; //Really high default number
            this.ReadConfigFile(filePath);
        }
        
        #region Private Functions
        
        private void ReadConfigFile(string filePath) {
            System.IO.DirectoryInfo di = new System.IO.DirectoryInfo(filePath);
            System.IO.FileInfo[] rgConfigFiles = di.GetFiles("*.config.enc");
            XmlDocument _doc;
            
            Encryption enc = new Encryption();
            string fileContents = enc.DecryptAndUpdateIP(Encryption.GetOrderedConfigFiles(rgConfigFiles, "configurator", ".config.enc"), new List<System.IO.FileInfo>());
            _doc = new System.Xml.XmlDocument();
            // LoadXml throws XmlException when the decrypted text is not well-formed XML, which
            // aborts construction of the settings object.
            _doc.LoadXml(fileContents);
            this.ProcessTree(_doc.DocumentElement);

            // Now handle the default file - no ip
            _doc = ConfiguratorUtilities.GetLocalizedConfiguration(di);
            // A null result means there is no localized file, and only the encrypted settings
            // apply.
            if (_doc != null) {
                this.ProcessTree(_doc.DocumentElement);
            }
        }
        
        /// <summary>
        /// Process the given node and any of its subNodes (recursively)
        /// </summary>
        /// <param name="node">the starting node</param>
        private void ProcessTree(XmlNode node)
        {
            if (node != null)
            {
                // The given node's own attributes are read before its children are visited, so a
                // child's value replaces its parent's.
                ProcessNode(node);
                if (node.HasChildNodes)
                {
                    node = node.FirstChild;
                    while (node != null)
                    {
                        // Only child nodes named "config" are descended into; attributes on any
                        // other child element are never read.
                        if (node.Name == "config")
                            ProcessTree(node);
                        node = node.NextSibling;
                    }
                }
            }
        }
        
        /// <summary>
        /// Calls the appropriate method to process the given node
        /// </summary>
        /// <param name="node">The node to process</param>
        private void ProcessNode(XmlNode node)
        {
            // The invariant culture makes "1.5" parse the same way whatever the machine's regional
            // settings are.
            IFormatProvider formatProvider = CultureInfo.InvariantCulture;
            if (XmlNodeType.Element == node.NodeType)
            {
                // Process the attributes
                foreach (XmlNode attrib in node.Attributes)
                {
                    switch (attrib.Name)
                    {
                        case "InternalLineTypeID":
                            // int.Parse uses the current culture and throws FormatException on
                            // text such as "2.0".
                            this.InternalLineTypeId = int.Parse(attrib.Value);
                            break;
                        case "MaximumQuantity":
                            double maximumQuantity = double.Parse(attrib.Value.ToString(), formatProvider);
                            // Convert.ToInt32 rounds halves to the nearest even number, so "12.5"
                            // gives 12 and "13.5" gives 14; values outside the int range throw
                            // OverflowException.
                            this.MaximumQuantity = Convert.ToInt32(maximumQuantity);
                            break;
                    }
                }
            }
        }
        #endregion
    }
}
