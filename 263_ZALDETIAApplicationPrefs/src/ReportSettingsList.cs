/*
 * Maps report IDs to per-report settings strings and writes them to, and reads them from, an
 * unversioned ReportSettingsList XML element. Each Report element holds an ID element and a
 * ReportSettings element. Loading rebuilds the dictionary from these through SetReportSettings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
    public class ReportSettingsList : Dictionary<Guid, string>
    {
        /*
         * we are not versioning this because we can just wipe it out
         */

        internal string GetSerialization()
        {
            // WriteString escapes the settings text, so any markup inside it is stored as
            // character data and comes back intact through InnerText on load.
            StringWriter oWriter = new StringWriter();
            XmlWriter oXmlWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());
            oXmlWriter.WriteStartElement("ReportSettingsList");

            foreach (Guid reportID in this.Keys)
            {
                oXmlWriter.WriteStartElement("Report");
               
                oXmlWriter.WriteStartElement("ID");
                oXmlWriter.WriteString(reportID.ToString());
                oXmlWriter.WriteEndElement();
                
                oXmlWriter.WriteStartElement("ReportSettings");
                oXmlWriter.WriteString(this[reportID]);
                oXmlWriter.WriteEndElement();
                
                oXmlWriter.WriteEndElement();
            }

            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();

            return oWriter.ToString();
        }

        /// <summary>
        /// Overwrites the settings of an existing ID, or adds a new entry.
        /// </summary>
        public void SetReportSettings(Guid reportID, string reportSettings)
        {
            if (this.ContainsKey(reportID))
            {
                this[reportID] = reportSettings;
            }
            else
            {
                this.Add(reportID, reportSettings);
            }
        }

        /// <summary>
        /// Clears first, then reads each child of rootNode as one report. A report is kept only
        /// when it has a non-empty GUID and non-empty settings; when IDs repeat, the later report's
        /// settings win.
        /// </summary>
        internal void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            this.Clear();

            foreach (XmlNode reportNode in rootNode.ChildNodes)
            {
                // A node whose ID text is not a valid GUID makes the Guid constructor throw; the
                // empty catch drops just that report and the loop continues.
                try
                {
                    XmlNode idNode;
                    Guid id = Guid.Empty;
                    string settings = string.Empty; ;

                    idNode = reportNode.SelectSingleNode("ID");
                    if (idNode != null)
                    {
                        id = new Guid(idNode.InnerText);
                    }

                    idNode = reportNode.SelectSingleNode("ReportSettings");
                    if (idNode != null)
                    {
                        settings = idNode.InnerText;
                    }

                    if (id != Guid.Empty && !string.IsNullOrEmpty(settings))
                    {
                        this.SetReportSettings(id, settings);
                    }
                }
                catch
                {
                }
            }
        }
    }
}
