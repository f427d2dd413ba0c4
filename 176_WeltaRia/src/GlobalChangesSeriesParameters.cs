using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Text;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// This class contains the parameters and results used during a call to global changes for a series
    /// </summary>
    public class GlobalChangesSeriesParameters
    {

        /// <summary>
        /// Constructor that passes in a serialization
        /// </summary>
        /// <param name="Serialization"></param>
        public GlobalChangesSeriesParameters(String Serialization)
        {
            // The string must be XML in the form written by GetSerialization; malformed input
            // throws from LoadXml.
            LoadSerialization(Serialization);
        }


        /// <summary>
        /// Basic constructor.
        /// </summary>
        /// <param name="LIM">line item master containing windowset to change</param>
        /// <param name="Change">Change to use</param>
        /// <param name="SeriesList">Series to delete from</param>
        /// <param name="SpecificWSID">indicates if we want to global change a specific WS</param>
        /// <param name="DoUpdateLinesLogic">Indicates if we should use UpdateLinesLogic for global changes attributes</param>
        /// <param name="ShowAdditionalInfo">Indicates if we should show additional info</param>
        public GlobalChangesSeriesParameters(clsLineItemMaster LIM, String Change, String SeriesList, int SpecificWSID, 
                                             bool DoUpdateLinesLogic, bool ShowAdditionalInfo)
        {
            this.LIM = LIM;
            this.Change = Change;
            this.SeriesList = SeriesList;
            // The result fields start empty, not null, so the writer's IsNullOrEmpty checks skip
            // them until the service fills them.
            ResultXml = String.Empty;
            PKUpdateMessages = String.Empty;
            this.ErrorMessage = String.Empty;
            this.SpecificWSID = SpecificWSID;
            this.DoUpdateLinesLogic = DoUpdateLinesLogic;
            this.ShowAdditionalInfo = ShowAdditionalInfo;
        }

        /// <summary>
        /// Line item master containing windowset to alter
        /// </summary>
        public clsLineItemMaster LIM { get; set; }

        /// <summary>
        /// Change to use
        /// </summary>
        public String Change { get; private set; }

        /// <summary>
        /// Series to delete from
        /// </summary>
        public String SeriesList { get; private set; }

        /// <summary>
        /// Gets or sets if there was an error setting the series changes in the
        /// service.
        /// </summary>
        public String ErrorMessage { get; set; }

        /// <summary>
        /// Indicates if we should show additional info
        /// </summary>
        public bool ShowAdditionalInfo { get; private set; }

        /// <summary>
        /// Additional info serialization if it gets returned from the service
        /// </summary>
        public string ResultXml { get; set; }

        /// <summary>
        /// The messages regarding any parts updated due to data updates
        /// </summary>
        public String PKUpdateMessages { get; set; }

        /// <summary>
        /// value indicating if we want to global change a specific WS
        /// </summary>
        public int SpecificWSID { get; private set; }

        /// <summary>
        /// Indicates if we should use UpdateLinesLogic for global changes attributes
        /// </summary>
        public bool DoUpdateLinesLogic { get; private set; }

        /// <summary>
        /// Contains the configurator synchronization context specified when executing service calls
        /// </summary>
        public int SynchronizationContextInt { get; set; }

        /// <summary>
        /// Returns a serialization
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;

            XmlWriter w = XmlWriter.Create(sb, xmlSettings);

            //root element
            w.WriteStartElement("GlobalChangesSeriesParameters");

            w.WriteStartElement("LIM");
            // LIM is always written and must not be null.
            LIM.GetSerialization(true, false, true, (LineItemMasterUnitDrawingComparison)null, (LineItemMasterUnitConifgurationComparison)null, w, true);
            w.WriteEndElement();

            w.WriteStartElement("Change");
            // Change, SeriesList and ErrorMessage are always written, even when empty, so the
            // reader always sees them.
            w.WriteString(Change);
            w.WriteEndElement();

            w.WriteStartElement("SeriesList");
            w.WriteString(SeriesList);
            w.WriteEndElement();

            w.WriteStartElement("ErrorMessage");
            w.WriteString(ErrorMessage);
            w.WriteEndElement();

            // SpecificWSID is always sent; the reader parses it with Int32.Parse, which throws on
            // non-numeric text.
            w.WriteStartElement("SpecificWSID");
            w.WriteString(SpecificWSID.ToString());
            w.WriteEndElement();

            if (!String.IsNullOrEmpty(ResultXml))
            {
                w.WriteStartElement("ResultXml");
                // ResultXml is written as escaped text, not raw XML, so it comes back through
                // InnerText as the same string.
                w.WriteString(ResultXml);
                w.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(PKUpdateMessages))
            {
                w.WriteStartElement("PKUpdateMessages");
                w.WriteString(PKUpdateMessages);
                w.WriteEndElement();
            }

            // Only true flags are written; LoadSerialization resets both to false, so omission
            // round-trips correctly.
            if (ShowAdditionalInfo)
            {
                w.WriteStartElement("ShowAdditionalInfo");
                w.WriteString(ShowAdditionalInfo.ToString());
                w.WriteEndElement();
            }

            if (DoUpdateLinesLogic)
            {
                w.WriteStartElement("DoUpdateLinesLogic");
                w.WriteString(DoUpdateLinesLogic.ToString());
                w.WriteEndElement();
            }

            w.WriteEndElement();
            w.Flush();
            w.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Uses a serialization to populate
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(String serialization)
        {
            XmlDocument d = new XmlDocument();
            d.LoadXml(serialization);
            LoadSerialization(d.DocumentElement);
        }

        /// <summary>
        /// Populates from XML node.
        /// </summary>
        /// <param name="Root">Xml node to populate from.</param>
        private void LoadSerialization(XmlNode Root)
        {
            // Only the optional fields are reset. Change, SeriesList, ErrorMessage and
            // SpecificWSID keep their earlier values when their elements are missing.
            LIM = new clsLineItemMaster();
            ResultXml = String.Empty;
            PKUpdateMessages = String.Empty;
            DoUpdateLinesLogic = false;
            ShowAdditionalInfo = false;

            foreach (XmlNode node in Root.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "LIM":
                            {
                                foreach (XmlNode xLIM in node.ChildNodes)
                                {
                                    if (xLIM.NodeType == XmlNodeType.Element)
                                    {
                                        // Each element child loads into the same LIM instance.
                                        LIM.LoadSerialization(xLIM);

                                    }
                                }
                                break;
                            }
                        case "ResultXml":
                            {
                                this.ResultXml = node.InnerText;
                                break;
                            }
                        case "PKUpdateMessages":
                            {
                                this.PKUpdateMessages = node.InnerText;
                                break;
                            }
                        case "ShowAdditionalInfo":
                            {
                                this.ShowAdditionalInfo = Boolean.Parse(node.InnerText);
                                break;
                            }
                        case "Change":
                            {
                                this.Change = node.InnerText;
                                break;
                            }
                        case "SeriesList":
                            {
                                this.SeriesList = node.InnerText;
                                break;
                            }
                        case "ErrorMessage":
                            {
                                this.ErrorMessage = node.InnerText;
                                break;
                            }
                        case "SpecificWSID":
                            {
                                this.SpecificWSID = Int32.Parse(node.InnerText);
                                break;
                            }
                        case "DoUpdateLinesLogic":
                            {
                                this.DoUpdateLinesLogic = Boolean.Parse(node.InnerText);
                                break;
                            }
                    }
                }
            }
        }

    }

}
