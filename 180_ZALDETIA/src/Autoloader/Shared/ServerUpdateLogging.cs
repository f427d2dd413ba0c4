/*
 * Records the outcome of server-side update runs and serializes them as XML. Each
 * AutoloaderServerSideUpdateRecord holds optional fields (update type, start and end times,
 * status, error, PK version, brand list) and writes only the ones that are set.
 * AutoloaderServerSideUpdateRecordList collects records under an optional session ID.
 * GetUpdateRecord starts a record with status 1 and the current time, then RecordUpdateFinished or
 * RecordUpdateError stamps the end time, sets status 3 or 4 and adds it to the list. The list's
 * XML embeds each record's own serialization inside an Items element, and loading reverses this by
 * building one record per child of Items.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.Autoloader.Shared
{
    public class AutoloaderServerSideUpdateRecord
    {
        public const string SerializationName = "AutoloaderServerSideUpdateRecord";
        public const int SerializationVersion = 1;

        public AutoloaderServerSideUpdateRecord()
        {
        }

        /// <summary>
        /// Delegates to the full constructor with PKVersion and PKBrands left null.
        /// </summary>
        public AutoloaderServerSideUpdateRecord(int? UpdateType, DateTime? StartTime, DateTime? EndTime, int? Status, string Error)
            : this(UpdateType, StartTime, EndTime, Status, null, null, Error)
        {
        }
        public AutoloaderServerSideUpdateRecord(int? UpdateType, DateTime? StartTime, DateTime? EndTime, int? Status, int? PKVersion, string Brands, string Error)
        {
            this.UpdateType = UpdateType;
            this.StartTime = StartTime;
            this.EndTime = EndTime;
            this.Status = Status;
            this.PKVersion = PKVersion;
            this.PKBrands = Brands;
            this.Error = Error;
        }

        public int? PKVersion { get; set; }
        public string PKBrands { get; set; }

        public int? UpdateType { get; set; }
        public DateTime? StartTime { get; set; }
        public DateTime? EndTime { get; set; }
        public int? Status { get; set; }
        public string Error { get; set; }

        /// <summary>
        /// Builds PKBrands as a comma-separated list in call order, and a null or empty name is
        /// recorded as MainPK. For example, calling with null and then with A gives "MainPK, A".
        /// </summary>
        public void RecordBrandProcessed(string brandName)
        {
            if (string.IsNullOrEmpty(brandName))
                brandName = "MainPK";

            if (string.IsNullOrEmpty(this.PKBrands))
                this.PKBrands = brandName;
            else
                this.PKBrands += ", " + brandName;
        }

        #region serialize

        public string GetSerialization()
        {
            StringBuilder returnVal = new StringBuilder();
            // The shared settings omit the XML declaration, which lets the list's GetSerialization
            // insert this output raw inside its own document.
            using (XmlWriter xmlWriter = XmlWriter.Create(returnVal, ZALDETIA.Autoloader.Shared.XmlSettingHelper.GetSettings()))
            {
                IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

                xmlWriter.WriteStartElement(SerializationName);
                // SerializationVersion is written as an attribute, but LoadSerialization does not
                // read it back.
                xmlWriter.WriteAttributeString("Version", SerializationVersion.ToString());

                // Each field is written only when set (non-null, or non-empty for strings). An
                // absent element therefore means the value was unset, and loading leaves that
                // property untouched.
                if (PKVersion != null)
                {
                    xmlWriter.WriteStartElement("PKVersion");
                    xmlWriter.WriteString(PKVersion.ToString());
                    xmlWriter.WriteEndElement();    //PKVersion
                }

                if (!string.IsNullOrEmpty(PKBrands))
                {
                    xmlWriter.WriteStartElement("PKBrands");
                    xmlWriter.WriteString(PKBrands);
                    xmlWriter.WriteEndElement();    //PKBrands
                }

                if (UpdateType != null)
                {
                    xmlWriter.WriteStartElement("UpdateType");
                    xmlWriter.WriteString(UpdateType.ToString());
                    xmlWriter.WriteEndElement();    //UpdateType
                }

                if (StartTime != null)
                {
                    xmlWriter.WriteStartElement("StartTime");
                    // Times are formatted with the invariant culture so LoadSerialization, which
                    // parses with the same culture, reads them back the same way under any machine
                    // culture. The invariant general format carries no fractional seconds.
                    xmlWriter.WriteString(StartTime.Value.ToString(format));
                    xmlWriter.WriteEndElement();    //StartTime
                }

                if (EndTime != null)
                {
                    xmlWriter.WriteStartElement("EndTime");
                    xmlWriter.WriteString(EndTime.Value.ToString(format));
                    xmlWriter.WriteEndElement();    //EndTime
                }

                if (Status != null)
                {
                    xmlWriter.WriteStartElement("Status");
                    xmlWriter.WriteString(Status.ToString());
                    xmlWriter.WriteEndElement();    //Status
                }

                if (!string.IsNullOrEmpty(Error))
                {
                    xmlWriter.WriteStartElement("Error");
                    xmlWriter.WriteString(Error);
                    xmlWriter.WriteEndElement();    //Error
                }


                xmlWriter.WriteEndElement();
            }

            return returnVal.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Reads the direct element children of the record's root. Unknown names are ignored, and
        /// numbers or times that fail to parse leave the current value in place.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null) return;

            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            int tempInt;
            DateTime tempDateTime;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "PKVersion":
                            if (!int.TryParse(node.InnerText, out tempInt)) continue;
                            this.PKVersion = tempInt;
                            continue;
                        case "PKBrands":
                            this.PKBrands = node.InnerText;
                            continue;
                        case "UpdateType":
                            if (!int.TryParse(node.InnerText, out tempInt)) continue;
                            this.UpdateType = tempInt;
                            continue;
                        case "StartTime":
                            // With DateTimeStyles.None and no offset in the text, the parsed time
                            // has an unspecified kind, whatever kind StartTime had when written.
                            if (!DateTime.TryParse(node.InnerText, format, DateTimeStyles.None, out  tempDateTime)) continue;
                            this.StartTime = tempDateTime;
                            continue;
                        case "EndTime":
                            if (!DateTime.TryParse(node.InnerText, format, DateTimeStyles.None, out  tempDateTime)) continue;
                            this.EndTime = tempDateTime;
                            continue;
                        case "Status":
                            if (!int.TryParse(node.InnerText, out tempInt)) continue;
                            this.Status = tempInt;
                            continue;
                        case "Error":
                            this.Error = node.InnerText;
                            continue;
                    }
                }
            }
        }
        #endregion serialize
    }

    /// <summary>
    /// A List of update records that also carries the session ID they belong to. It inherits List
    /// behaviour, so records can also be added or removed directly.
    /// </summary>
    public class AutoloaderServerSideUpdateRecordList : List<AutoloaderServerSideUpdateRecord>
    {
        public const string SerializationName = "AutoloaderServerSideUpdateRecordList";
        public const int SerializationVersion = 1;
        public AutoloaderServerSideUpdateRecordList()
        {
        }
        public AutoloaderServerSideUpdateRecordList(string sessionID)
        {
            SessionID = sessionID;
        }

        /// <summary>
        /// The private setter means the value comes from the constructor or from LoadSerialization.
        /// </summary>
        public string SessionID { get; private set; }

        /// <summary>
        /// Returns a new record with start time now, status 1 and no end time. It is not added to
        /// the list until RecordUpdateFinished or RecordUpdateError is called with it.
        /// </summary>
        public AutoloaderServerSideUpdateRecord GetUpdateRecord(int updateType)
        {
            return new AutoloaderServerSideUpdateRecord(
                updateType,
                DateTime.Now,
                null,
                1,
                null);
        }

        /// <summary>
        /// Stamps the end time, sets status 3 and appends the record; calling it twice with the
        /// same record adds it twice.
        /// </summary>
        public void RecordUpdateFinished(AutoloaderServerSideUpdateRecord record)
        {
            record.EndTime = DateTime.Now;
            record.Status = 3;
            this.Add(record);
        }

        public void RecordUpdateError(AutoloaderServerSideUpdateRecord record, string errorMessage)
        {
            record.EndTime = DateTime.Now;
            record.Status = 4;
            record.Error = errorMessage;
            this.Add(record);
        }

        /// <summary>
        /// Covers failures with no record started: start and end are both set to now, from two
        /// separate DateTime.Now reads, with status 4.
        /// </summary>
        public void RecordUpdateError(int updateType, string errorMessage)
        {
            this.Add(new AutoloaderServerSideUpdateRecord(
                updateType,
                DateTime.Now,
                DateTime.Now,
                4,
                errorMessage));
        }


        #region serialize

        public string GetSerialization()
        {
            StringBuilder returnVal = new StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(returnVal, ZALDETIA.Autoloader.Shared.XmlSettingHelper.GetSettings()))
            {
                IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

                xmlWriter.WriteStartElement(SerializationName);
                xmlWriter.WriteAttributeString("Version", SerializationVersion.ToString());

                if (!string.IsNullOrEmpty(SessionID))
                {
                    xmlWriter.WriteStartElement("SessionID");
                    xmlWriter.WriteString(SessionID.ToString());
                    xmlWriter.WriteEndElement(); //SessionID
                }

                // Items is written even when the list is empty, giving an empty Items element.
                xmlWriter.WriteStartElement("Items");
                foreach (AutoloaderServerSideUpdateRecord record in this)
                {
                    // WriteRaw inserts the record's XML unchanged, so the record's own root
                    // element becomes a child of Items.
                    xmlWriter.WriteRaw(record.GetSerialization());
                }
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();
            }

            return returnVal.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Adds to the existing contents rather than replacing them, so loading into a
            // non-empty list appends.
            if (rootNode == null) return;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "SessionID":
                            this.SessionID = node.InnerText;
                            break;
                        case "Items":
                            if (node.HasChildNodes)
                            {
                                AutoloaderServerSideUpdateRecord ssuRecord;
                                // Each child node of Items, with no name or node-type check,
                                // becomes a new record loaded from that node.
                                foreach (XmlNode ssuNode in node.ChildNodes)
                                {
                                    ssuRecord = new AutoloaderServerSideUpdateRecord();
                                    ssuRecord.LoadSerialization(ssuNode);
                                    this.Add(ssuRecord);
                                }
                            }
                            break;
                    }
                }
            }
        }

        #endregion serialize
    }
}
