/*
 * Carries the GetInstallationCategories filters as XML text: a charge-loading flag, a license id
 * with a license-filtering flag, one optional client GUID, a list of client GUIDs and a category
 * name. GetSerialization writes, under a root named by SerializationName, only those properties
 * that differ from their defaults (false, 0, null or an empty list). The string LoadSerialization
 * parses the text and hands its root to the node overload, which sets each property from the
 * matching direct child and leaves absent ones untouched. Writing and loading mirror each other,
 * except that loading appends to the list instead of replacing it.
 */
using System;
using System.Xml;
using System.IO;
using System.Globalization;
using System.Text;
using System.Diagnostics;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Represents the input parameters for the GetInstallationCategories Method.
    /// </summary>
    /// <remarks>
    /// Contains the attributes / properties for the GetInstallationCategoriesRequest that will be serialized / de-serialized.
    /// Provides methods to serialize / de-serialize the components to / from a XML.
    /// </remarks>
    public class GetInstallationCategoriesInputParams
    {
        #region Constants

        public const string SerializationName = "GetInstallationCategoriesInputParams";
        public const int SerializationVersion = 1;

        #endregion

        #region Properties

        public bool LoadCharges { get; set; }
        public int LicenseID { get; set; }
        public Guid? ClientID { get; set; }
        public List<Guid> ClientIDFilters { get; set; }
        public string CategoryName { get; set; }
        public bool UseLicenseFiltering { get; set; }

        #endregion

        #region Methods - Helpers

        public string GetSerialization()
        {
            // Configure the xml Writer Object!
            XmlWriterSettings xmlWriterSettings = XmlSettingHelper.GetSettings();

            // Create a string buffer to store collected components!
            StringBuilder xmlText = new StringBuilder();
            // Disposing the writer at the end of this block flushes its output into xmlText, which
            // is why the string is taken only after the block.
            using (XmlWriter xmlWriter = XmlWriter.Create(xmlText, xmlWriterSettings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                // Start writing the serialization!
                xmlWriter.WriteStartElement(GetInstallationCategoriesInputParams.SerializationName);

               // Booleans are written only when true, so the text is always "True" from
               // bool.ToString(), which bool.TryParse reads back case-insensitively; false is
               // shown by the element being absent.
               if (LoadCharges)
                {
                    xmlWriter.WriteStartElement("LoadCharges");
                    xmlWriter.WriteString(LoadCharges.ToString());
                    xmlWriter.WriteEndElement();
                }

                // Zero counts as unset: LicenseID 42 gives <LicenseID>42</LicenseID>, while 0
                // gives no element.
                if (LicenseID != 0)
                {
                    xmlWriter.WriteStartElement("LicenseID");
                    xmlWriter.WriteString(LicenseID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // When it has a value, the nullable GUID is written in its default hyphenated
                // form.
                if (ClientID != null)
                {
                    xmlWriter.WriteStartElement("ClientID");
                    xmlWriter.WriteString(ClientID.ToString());
                    xmlWriter.WriteEndElement();
                }

                // A null list and an empty list both produce no element, so after loading that
                // output the list is whatever the object held before, which is null on a new
                // instance.
                if (ClientIDFilters != null && ClientIDFilters.Count > 0)
                {
                    xmlWriter.WriteStartElement("ClientIDFilters", null);
                    foreach(Guid current in ClientIDFilters)
                    {
                        // Each entry is nested as a ClientID element inside ClientIDFilters. The
                        // loader only switches on the root's direct children, so these nested
                        // elements never set the single ClientID property.
                        xmlWriter.WriteStartElement("ClientID", null);
                        xmlWriter.WriteString(current.ToString());
                        xmlWriter.WriteEndElement();                        
                    }
                    xmlWriter.WriteEndElement();                        
                }

                // Only null is skipped, so an empty name still writes an empty CategoryName
                // element and loads back as an empty string; null and empty stay distinct across a
                // round trip.
                if (CategoryName != null)
                {
                    xmlWriter.WriteStartElement("CategoryName");
                    xmlWriter.WriteString(CategoryName);
                    xmlWriter.WriteEndElement();
                }

                if (UseLicenseFiltering)
                {
                    xmlWriter.WriteStartElement("UseLicenseFiltering");
                    xmlWriter.WriteString(UseLicenseFiltering.ToString());
                    xmlWriter.WriteEndElement();
                }

                // End writing the serialization!
                xmlWriter.WriteEndElement();
            }

            return xmlText.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty text returns with every property unchanged; malformed XML makes
            // LoadXml throw XmlException.
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            // Load xml document from the string!
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            // Start loading the serialization!
            LoadSerialization(xmlDocument.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            CultureInfo invariant = CultureInfo.InvariantCulture;

            // Only direct element children of the root are examined, whatever the root is named.
            // Unknown names are ignored, and a repeated scalar element overwrites the earlier
            // value.
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    // Switch on the element name!
                    switch (child.Name)
                    {
                        case "LoadCharges":
                            {
                                bool bLoadCharges;
                                if (!bool.TryParse(child.InnerText, out bLoadCharges))
                                {
                                    // continue moves on to the next child and leaves LoadCharges
                                    // unchanged when the text is not a boolean; since nothing
                                    // follows the switch in the loop body, it acts like break
                                    // here.
                                    continue;
                                }

                                LoadCharges = bLoadCharges;
                                break;
                            }
                        case "LicenseID":
                            {
                                int nLicenseID;
                                // Non-numeric text leaves LicenseID at its previous value.
                                if (!int.TryParse(child.InnerText, out nLicenseID))
                                {
                                    continue;
                                }

                                LicenseID = nLicenseID;
                                break;
                            }
                        case "UseLicenseFiltering":
                            {
                                bool bUsefiltering;
                                if (!bool.TryParse(child.InnerText, out bUsefiltering))
                                {
                                    continue;
                                }

                                UseLicenseFiltering = bUsefiltering;
                                break;
                            }
                        case "ClientID":
                            {
                                // An empty element is ignored and ClientID stays as it was; any
                                // other text must parse as a GUID, or the Guid constructor throws
                                // FormatException.
                                if (String.IsNullOrEmpty(child.InnerText))
                                {
                                    continue;
                                }

                                ClientID = new Guid(child.InnerText);
                                break;
                            }
                        case "ClientIDFilters":
                            {
                                // The list is created on demand and then appended to, never
                                // cleared. Loading over an existing list therefore adds
                                // duplicates: two loads of XML with two filters leave four
                                // entries.
                                if (ClientIDFilters == null)
                                {
                                    ClientIDFilters = new List<Guid>();
                                }

                                // Every child node is parsed as a GUID without checking its name,
                                // so each one must hold GUID text or the constructor throws.
                                foreach(XmlNode clientIDFilter in child)
                                {
                                    ClientIDFilters.Add(new Guid(clientIDFilter.InnerText));
                                }

                                break;
                            }
                        case "CategoryName":
                            {
                                CategoryName = child.InnerText;
                                break;
                            }

                    }
                }
            }
        }

        #endregion
    }
}
