/*
 * Holds reporting database version details and a vendor list needed during manifest processing,
 * and converts them to and from XML. The parameterless constructor sets defaults. The XmlNode
 * constructor starts from those defaults and overwrites only the elements it finds, and
 * GetSerialization writes the same data back through a writer the caller supplies. Each success
 * flag is written only when it is false, so a missing flag element reads back as the default of
 * true. Vendor data is handed to PKVendorList, which reads and writes its own XML.
 */
using System;
using System.Xml;
using System.Globalization;
namespace ZALDETIA.AutoloaderLib.Shared
{
    public class AdditionalInformationNeededForManifestProcessing
    {
        public bool SuccessfullyRetrievedReportingDBVersion;
        public Int32 ReportingDBVersion;
        public DateTime ReportingDBReleaseDate;


        public bool SuccessfullyRetrievedPKVendorInformation;
        public PKVendorList PKVendors;

        public AdditionalInformationNeededForManifestProcessing()
        {
            // Both flags start true because the writer leaves them out when they are true, so XML
            // without a flag element must end up true.
            SuccessfullyRetrievedReportingDBVersion = true;
            ReportingDBVersion = 0;
            // DateTime.MinValue means there is no release date, and GetSerialization skips the
            // date element while the field holds it.
            ReportingDBReleaseDate = DateTime.MinValue;

            SuccessfullyRetrievedPKVendorInformation = true;
            PKVendors = new PKVendorList();
        }

        /// <summary>
        /// Calls the default constructor first so any element missing from BaseNode keeps its
        /// default, and it ignores unknown names and non-element children. Convert.ToBoolean and
        /// Convert.ToInt32 throw on malformed text, so one bad element stops construction.
        /// </summary>
        public AdditionalInformationNeededForManifestProcessing(XmlNode BaseNode)
            : this()
        {
            foreach (XmlNode ChildNode in BaseNode.ChildNodes)
            {
                if (ChildNode.NodeType == XmlNodeType.Element)
                {
                    switch (ChildNode.Name)
                    {
                        case "SuccessfullyRetrievedReportingDBVersion":
                            {
                                SuccessfullyRetrievedReportingDBVersion = Convert.ToBoolean(ChildNode.InnerText);
                                break;
                            }
                        case "ReportingDBVersion":
                            {
                                ReportingDBVersion = Convert.ToInt32(ChildNode.InnerText);
                                break;
                            }
                        case "ReportingDBReleaseDate":
                            {
                                // Uses exactly the pattern the writer produces, and a value in any
                                // other layout throws FormatException.
                                ReportingDBReleaseDate = DateTime.ParseExact(ChildNode.InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                                break;
                            }
                        case "SuccessfullyRetrievedPKVendorInformation":
                            {
                                SuccessfullyRetrievedPKVendorInformation = Convert.ToBoolean(ChildNode.InnerText);
                                break;
                            }
                        case "PKVendorList":
                            {
                                // Passes the whole PKVendorList element as a string, tags
                                // included, so the vendor list parses it itself.
                                PKVendors.LoadSerialization(ChildNode.OuterXml);
                                break;
                            }
                    }
                }
            }

        }


        public void GetSerialization(XmlWriter oXmlWriter)
        {
            oXmlWriter.WriteStartElement("AdditionalInformationNeededForManifestProcessing");
            // After a successful retrieval only the version and date are written and the flag is
            // left out. After a failed one only the flag is written, as the text "False", and the
            // version is dropped.
            if (SuccessfullyRetrievedReportingDBVersion)
            {
                oXmlWriter.WriteStartElement("ReportingDBVersion");
                oXmlWriter.WriteString(ReportingDBVersion.ToString());
                oXmlWriter.WriteEndElement();
                if (ReportingDBReleaseDate != DateTime.MinValue)
                {
                    oXmlWriter.WriteStartElement("ReportingDBReleaseDate");
                    oXmlWriter.WriteString(ReportingDBReleaseDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                    oXmlWriter.WriteEndElement();
                }
            }
            else
            {
                oXmlWriter.WriteStartElement("SuccessfullyRetrievedReportingDBVersion");
                oXmlWriter.WriteString(SuccessfullyRetrievedReportingDBVersion.ToString());
                oXmlWriter.WriteEndElement();
            }

            if (SuccessfullyRetrievedPKVendorInformation)
            {
                // An empty vendor list writes nothing, and the reader keeps its newly constructed
                // empty list. WriteRaw inserts the list's XML unchecked, so that text must be a
                // well-formed fragment.
                if (PKVendors.Count > 0)
                {
                    oXmlWriter.WriteRaw(PKVendors.GetSerialization());
                }
            }
            else
            {
                oXmlWriter.WriteStartElement("SuccessfullyRetrievedPKVendorInformation");
                oXmlWriter.WriteString(SuccessfullyRetrievedPKVendorInformation.ToString());
                oXmlWriter.WriteEndElement();
            }

            oXmlWriter.WriteEndElement();
        }

    }
}
