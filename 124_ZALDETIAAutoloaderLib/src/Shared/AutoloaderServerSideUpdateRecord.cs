/*
 * Tracks server-side update runs, each with an update type, start and end times, a numeric status,
 * an error text, and the brands and versions it touched. A caller starts a run with
 * GetUpdateRecord, which does not add the record. RecordUpdateFinished or RecordUpdateError later
 * stamps its end time and status and adds it to the list. Both classes write XML with
 * XmlSettingHelper settings, leave out each nullable field while it is null or empty, and the list
 * nests each record's output inside an Items element. Loading reverses this and overwrites only
 * fields whose elements are present.
 */
using System;
using System.Xml;
using System.Text;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class AutoloaderServerSideUpdateRecord
    {        
        public const string SerializationName = "AutoloaderServerSideUpdateRecord";
        public const Int32 SerializationVersion = 1;




        public AutoloaderServerSideUpdateRecord()
        {

        }

        /// <summary>
        /// This shorter overload leaves PKVersion and PKBrands null.
        /// </summary>
        public AutoloaderServerSideUpdateRecord(Int32? UpdateType, DateTime? StartTime, DateTime? EndTime, Int32? Status, string Error)
            : this(UpdateType, StartTime, EndTime, Status, null, null, Error)
        {

        }

        /// <summary>
        /// The parameter order differs from the property order: Brands comes after PKVersion and
        /// fills PKBrands.
        /// </summary>
        public AutoloaderServerSideUpdateRecord(Int32? UpdateType, DateTime? StartTime, DateTime? EndTime, Int32? Status, Int32? PKVersion, string Brands, string Error)
        {
            this.UpdateType = UpdateType;
            this.StartTime = StartTime;
            this.EndTime = EndTime;
            this.Status = Status;
            this.Error = Error;
            this.PKVersion = PKVersion;
            this.PKBrands = Brands;
        }

        public Int32? PKVersion { get; set; }
        public string PKBrands { get; set; }
        public Int32? UpdateType { get; set; }
        public DateTime? StartTime { get; set; }
        public DateTime? EndTime { get; set; }
        public Int32? Status { get; set; }

        public string Error { get; set; }

        /// <summary>
        /// Holds the highest version seen per brand, as filled by RecordBrandVersionProcessed. It
        /// is created on first use and is not part of the XML, so a serialization round trip loses
        /// it.
        /// </summary>
        public Dictionary<Int32, Int32> BrandVersions { get; set; }

        /// <summary>
        /// Appends to a comma-separated list of brand names and uses "MainPK" for a null or empty
        /// name. Calls with "", "A" and "B" leave PKBrands as "MainPK, A, B", and a repeated name
        /// is appended again.
        /// </summary>
        public void RecordBrandProcessed(string brandName)
        {
            if (string.IsNullOrEmpty(brandName))
                brandName = "MainPK";

            if (string.IsNullOrEmpty(PKBrands))
            {
                PKBrands = brandName;
            }
            else
            {
                PKBrands += ", " + brandName;
            }

        }
        public void RecordBrandVersionProcessed(Int32 brandID, Int32 brandVersion)
        {
            // Created only when first needed, so records that never track brand versions keep a
            // null dictionary.
            if (BrandVersions == null)
                BrandVersions = new Dictionary<int, int>();

            try
            {
                // Keeps the highest version per brand: after (7, 3), (7, 5) and (7, 4), brand 7
                // holds 5.
                if (BrandVersions.ContainsKey(brandID))
                {
                    if (BrandVersions[brandID] < brandVersion)
                        BrandVersions[brandID] = brandVersion;
                }
                else
                {
                    BrandVersions.Add(brandID, brandVersion);
                }
            }
            catch
            {

            }
        }

        /// <summary>
        /// Writes the fields in a fixed order and skips each one that is null or empty, so an empty
        /// record is just the root element with its Version attribute. Times use the invariant
        /// general format, which keeps whole seconds only.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oSettings = XmlSettingHelper.GetSettings();
            using (XmlWriter oXmlWriter = XmlWriter.Create(sb, oSettings))
            {
                IFormatProvider provider = CultureInfo.InvariantCulture;

                oXmlWriter.WriteStartElement(AutoloaderServerSideUpdateRecord.SerializationName);
                oXmlWriter.WriteAttributeString("Version", AutoloaderServerSideUpdateRecord.SerializationVersion.ToString());




                if (PKVersion.HasValue)
                {
                    oXmlWriter.WriteStartElement("PKVersion");
                    oXmlWriter.WriteString(PKVersion.ToString());
                    oXmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(PKBrands))
                {
                    oXmlWriter.WriteStartElement("PKBrands");
                    oXmlWriter.WriteString(PKBrands);
                    oXmlWriter.WriteEndElement();
                }

                if (UpdateType != null)
                {
                    oXmlWriter.WriteStartElement("UpdateType");
                    oXmlWriter.WriteString(UpdateType.ToString());
                    oXmlWriter.WriteEndElement();
                }
                if (StartTime != null)
                {
                    oXmlWriter.WriteStartElement("StartTime");
                    oXmlWriter.WriteString(StartTime.Value.ToString(provider));
                    oXmlWriter.WriteEndElement();
                }
                if (EndTime != null)
                {
                    oXmlWriter.WriteStartElement("EndTime");
                    oXmlWriter.WriteString(EndTime.Value.ToString(provider));
                    oXmlWriter.WriteEndElement();
                }
                if (Status != null)
                {
                    oXmlWriter.WriteStartElement("Status");
                    oXmlWriter.WriteString(Status.ToString());
                    oXmlWriter.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(Error))
                {
                    oXmlWriter.WriteStartElement("Error");
                    oXmlWriter.WriteString(Error);
                    oXmlWriter.WriteEndElement();
                }
                oXmlWriter.WriteEndElement();
            }

            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
            LoadSerialization(x.DocumentElement);
        }


        /// <summary>
        /// Matches element names case-sensitively, ignores unknown ones, and leaves a property
        /// unchanged when its text does not parse. Nothing is reset first, so loading into a used
        /// record merges with its old values.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            IFormatProvider provider = CultureInfo.InvariantCulture;
            // All cases share these two variables, but each assignment happens only after a
            // successful parse, so an earlier element's value is never stored by mistake.
            int result;
            DateTime date;
            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                if (oXmlNode.NodeType == XmlNodeType.Element)
                {
                    switch (oXmlNode.Name)
                    {
                        case "PKVersion":
                            if (Int32.TryParse(oXmlNode.InnerText, out result))
                            {
                                this.PKVersion = result;
                            }
                            break;
                        case "PKBrands":
                            this.PKBrands = oXmlNode.InnerText;
                            break;
                        case "UpdateType":
                            if (Int32.TryParse(oXmlNode.InnerText, out result))
                            {
                                this.UpdateType = result;
                            }
                            break;
                        case "StartTime":
                            // Parsing with the invariant culture matches the writer, so the
                            // month-first date reads back correctly on any machine.
                            if (DateTime.TryParse(oXmlNode.InnerText, provider, DateTimeStyles.None, out date))
                            {
                                this.StartTime = date;
                            }
                            break;
                        case "EndTime":
                            if (DateTime.TryParse(oXmlNode.InnerText, provider, DateTimeStyles.None, out date))
                            {
                                this.EndTime = date;
                            }
                            break;
                        case "Status":
                            if (Int32.TryParse(oXmlNode.InnerText, out result))
                                this.Status = result;
                            break;
                        case "Error":

                            this.Error = oXmlNode.InnerText;
                            break;

                    }
                }
            }


        }
    }

    /// <summary>
    /// Collects finished update records for one session, together with their XML form.
    /// </summary>
    public class AutoloaderServerSideUpdateRecordList : List<AutoloaderServerSideUpdateRecord>
    {
        public const string SerializationName = "AutoloaderServerSideUpdateRecordList";
        public const Int32 SerializationVersion = 1;


        /// <summary>
        /// The setter is private, so only the constructor or LoadSerialization can set the session.
        /// </summary>
        public string SessionID
        {
            get;
            private set;
        }


        public AutoloaderServerSideUpdateRecordList()
        {

        }

        public AutoloaderServerSideUpdateRecordList(string sessionID)
        {
            this.SessionID = sessionID;
        }


        /// <summary>
        /// Starts a run with status 1, the current time as start, and no end time. The record is
        /// not added here, so a caller that never passes it to RecordUpdateFinished or
        /// RecordUpdateError never sees it serialized.
        /// </summary>
        public AutoloaderServerSideUpdateRecord GetUpdateRecord(int updateType)
        {
            return new AutoloaderServerSideUpdateRecord(updateType, DateTime.Now, null, 1, null);
        }

        /// <summary>
        /// Stamps the end time and status 3, then adds the record; calling it twice for one record
        /// adds it twice.
        /// </summary>
        public void RecordUpdateFinished(AutoloaderServerSideUpdateRecord record)
        {
            record.EndTime = DateTime.Now;
            record.Status = 3; //completed
            this.Add(record);
        }
        /// <summary>
        /// Works like RecordUpdateFinished but sets status 4 and replaces any earlier Error text.
        /// </summary>
        public void RecordUpdateError(AutoloaderServerSideUpdateRecord record, string errorMessage)
        {
            record.EndTime = DateTime.Now;
            record.Status = 4; //error
            record.Error = errorMessage;
            this.Add(record);
        }

        /// <summary>
        /// Handles failures before any record was started. Start and end come from two separate
        /// DateTime.Now calls, so the end may be slightly later than the start.
        /// </summary>
        public void RecordUpdateError(int updateType, string errorMessage)
        {
            this.Add(new AutoloaderServerSideUpdateRecord(updateType, DateTime.Now, DateTime.Now, 4, errorMessage));
        }
        


        /// <summary>
        /// Each record's XML is pasted raw inside Items, and because the record writer leaves out
        /// the XML declaration the combined output stays one well-formed document.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oSettings = XmlSettingHelper.GetSettings();
            using (XmlWriter oXmlWriter = XmlWriter.Create(sb, oSettings))
            {
                IFormatProvider provider = CultureInfo.InvariantCulture;

                oXmlWriter.WriteStartElement(AutoloaderServerSideUpdateRecordList.SerializationName);
                // LoadSerialization never reads this Version attribute back.
                oXmlWriter.WriteAttributeString("Version", AutoloaderServerSideUpdateRecordList.SerializationVersion.ToString());

                if (!string.IsNullOrEmpty(this.SessionID))
                {
                    oXmlWriter.WriteStartElement("SessionID");
                    oXmlWriter.WriteString(this.SessionID.ToString());
                    oXmlWriter.WriteEndElement();
                }

                oXmlWriter.WriteStartElement("Items");
                foreach (AutoloaderServerSideUpdateRecord record in this)
                {
                    oXmlWriter.WriteRaw(record.GetSerialization());
                }
                oXmlWriter.WriteEndElement();

                oXmlWriter.WriteEndElement();
            }

            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
            LoadSerialization(x.DocumentElement);
        }


        /// <summary>
        /// Appends loaded records to any already in the list instead of replacing them, and ignores
        /// elements other than SessionID and Items.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {


            if (rootNode == null)
            {
                return;
            }

            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                if (oXmlNode.NodeType == XmlNodeType.Element)
                {
                    switch (oXmlNode.Name)
                    {
                        case "SessionID":
                            this.SessionID = oXmlNode.InnerText;
                            break;
                        case "Items":
                            if (oXmlNode.HasChildNodes)
                            {
                                // Each child of Items gives one record whatever its element name,
                                // and that record reads its fields from the child's own children.
                                foreach (XmlNode itemNode in oXmlNode.ChildNodes)
                                {
                                    AutoloaderServerSideUpdateRecord record = new AutoloaderServerSideUpdateRecord();
                                    record.LoadSerialization(itemNode);
                                    this.Add(record);
                                }
                            }
                            break;
                    }
                }
            }

        }
    }

}
