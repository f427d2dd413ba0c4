/*
 * Models a shipping calendar, an ID, a name, a deleted flag and a list of rows that each give a
 * manufacturing branch with completion, load and ship dates, and moves both types through XML and
 * binary forms. The calendar's XML writer nests each row's own Row element under Rows, and its
 * reader hands each Row node back to ShippingCalendarRow. The calendar's binary writer does not
 * call the row's serializer: after a row count it writes each row's ID, branch, dates and
 * IntegrationID inline, and LoadBinarySerialization reads them back in the same order. CreateCopy
 * builds an unsaved duplicate, and HasValidDates checks that a row's dates run completion, load,
 * ship.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using WeltaRia.WebCommon;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
	public class ShippingCalendar : WELLERIABinarySerialization
    {
        private Guid m_gID;
		private string m_sName;
        private bool m_bDeleted;

        private List<ShippingCalendarRow> m_lShippingCalendarRows;
        /// <summary>
        /// The calendar stream carries only this number; the inline row fields carry no version of
        /// their own.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #region Constructors
	    /// <summary>
	    /// Initializes new instance of the ShippingCalendar object
	    /// </summary>
	    public ShippingCalendar(Guid gID, string sName, List<ShippingCalendarRow> lShippingCalendarRows)
        {
            // The given list is stored itself, not copied, so later changes the caller makes to it
            // show in ShippingCalendarRows.
            m_gID = gID;
	    	m_sName = sName;
            m_lShippingCalendarRows = lShippingCalendarRows;
        }


        /// <summary>
        /// Starts with an empty row list, a Guid.Empty ID, a null name and Deleted false.
        /// </summary>
        public ShippingCalendar()
        {
            m_lShippingCalendarRows = new List<ShippingCalendarRow>();
        }
        #endregion

        #region Properties

        public Guid ID
        {
            get { return m_gID;}
            set { m_gID = value; }
        }

        public string Name
		{
			get{ return m_sName; }
		}

        public bool Deleted
        {
            get { return m_bDeleted; }
        }

	    /// <summary>
	    /// Returns the live list; adding to or removing from it changes the calendar directly.
	    /// </summary>
	    public List<ShippingCalendarRow> ShippingCalendarRows
        {
            get { return m_lShippingCalendarRows; }
        }

	    #endregion

        #region Business Rules
	    /// <summary>
	    /// Only marks the calendar; no rows are removed, and the flag travels in both serialized
	    /// forms.
	    /// </summary>
	    public void Delete()
        {
            m_bDeleted = true;
        }

        public void SetName(string sName)
        {
            m_sName = sName;
        }


        /// <summary>
        /// The copy has a Guid.Empty ID, the new name and Deleted false. Each row is rebuilt with a
        /// new Guid, the same branch and dates, and IsNew true; IntegrationID and the WasAltered
        /// and WasDeleted flags are not carried over. Example: a calendar with two rows yields two
        /// new rows with fresh IDs and equal dates.
        /// </summary>
        public ShippingCalendar CreateCopy(string newName)
        {
            ShippingCalendar newShippingCalendar = new ShippingCalendar();
            newShippingCalendar.ID = Guid.Empty;
            newShippingCalendar.SetName(newName);
            foreach (ShippingCalendarRow row in ShippingCalendarRows)
            {
                newShippingCalendar.ShippingCalendarRows.Add(new ShippingCalendarRow(Guid.NewGuid(), row.ManufacturingBranchID, row.CompletionDate, row.LoadDate, row.ShipDate) { IsNew = true });
            }
            return newShippingCalendar;
        }

        #endregion

        #region XML Serialization Methods

        public  void GetXMLSerialization(XmlWriter xmlWriter)
	    {
	        xmlWriter.WriteStartElement("ShippingCalendar");
	            xmlWriter.WriteStartElement("ID");
	                xmlWriter.WriteValue(ID.ToString());
	            xmlWriter.WriteEndElement();
	            xmlWriter.WriteStartElement("Name");
	                xmlWriter.WriteValue(Name);
	            xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("Deleted");
                    // Deleted is written as 1 or 0; the loader treats only 1 as true.
                    xmlWriter.WriteValue(Deleted ? 1 : 0);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("Rows");
                    foreach (ShippingCalendarRow row in ShippingCalendarRows)
                    {
                        row.GetXMLSerialization(xmlWriter);
                    }
                     // With no rows, a single empty Row element is written inside Rows.
                     if (ShippingCalendarRows.Count == 0)
                     {
                         xmlWriter.WriteStartElement("Row");
                         xmlWriter.WriteEndElement();
                     }
                xmlWriter.WriteEndElement();
	        xmlWriter.WriteEndElement();
	    }

        /// <summary>
        /// Writes every calendar under a ShippingCalendars root and returns the text once Close has
        /// flushed the writer.
        /// </summary>
        public static string GetXMLSerializationForMultiple(IEnumerable<ShippingCalendar> calendars)
        {
	       System.Text.StringBuilder sb = new System.Text.StringBuilder();
           XmlWriterSettings settings = XmlSettingHelper.GetSettings();
	       XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement("ShippingCalendars");
            foreach (ShippingCalendar calendar in calendars)
            {
                calendar.GetXMLSerialization(writer);
            }
	        writer.WriteEndElement();
	        writer.Close();
	        return sb.ToString();
        }

        /// <summary>
        /// Looks for a ShippingCalendar child directly under rootNode; for an XmlDocument that
        /// means the document element itself. A null node or no match leaves the instance
        /// unchanged.
        /// </summary>
        public void LoadXmlSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                XmlNode shippingCalendarNode = rootNode.SelectSingleNode("ShippingCalendar");
	            LoadXmlSerializationForShippingCalendarNode(shippingCalendarNode);
            }
        }

        /// <summary>
        /// ID, Name, Deleted and Rows are all required; a missing element, an empty Name (which has
        /// no child text node) or non-numeric Deleted text throws. The row list is replaced, not
        /// appended to.
        /// </summary>
        private void LoadXmlSerializationForShippingCalendarNode(XmlNode shippingCalendarNode)
        {
            if (shippingCalendarNode != null)
            {
                m_gID = new Guid(shippingCalendarNode.SelectSingleNode("ID").FirstChild.Value);
                m_sName = shippingCalendarNode.SelectSingleNode("Name").FirstChild.Value;
                m_bDeleted = ((int.Parse(shippingCalendarNode.SelectSingleNode("Deleted").FirstChild.Value) == 1) ? true : false);
                XmlNodeList rows = shippingCalendarNode.SelectSingleNode("Rows").SelectNodes("Row");
                m_lShippingCalendarRows = new List<ShippingCalendarRow>();
                foreach (XmlNode rowNode in rows)
                {
                    // The empty Row written for a calendar with no rows carries no data.
                    if (!rowNode.HasChildNodes)
                        continue;
                    ShippingCalendarRow row = new ShippingCalendarRow();
                    row.LoadXmlSerialization(rowNode);
                    m_lShippingCalendarRows.Add(row);
                }
            }
            
        }
        
        /// <summary>
        /// Null or empty text leaves the instance unchanged; otherwise the parsed document goes to
        /// the XmlNode overload, so the text's root must be ShippingCalendar.
        /// </summary>
        public void LoadXmlSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                LoadXmlSerialization(doc);
            }
        }

        /// <summary>
        /// Requires a ShippingCalendars document element and loads each ShippingCalendar child, in
        /// document order.
        /// </summary>
        public static List<ShippingCalendar>LoadXmlSerializationForMultiple(String xml)
        {
            List<ShippingCalendar> calendars = new List<ShippingCalendar>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNode parentNode = doc.SelectSingleNode("ShippingCalendars");
            foreach (XmlNode calendarNode in parentNode.SelectNodes("ShippingCalendar"))
            {
                ShippingCalendar calendar = new ShippingCalendar();
                calendar.LoadXmlSerializationForShippingCalendarNode(calendarNode);
                calendars.Add(calendar);
            }
            return calendars;
        }

        #endregion

        #region Optimized Serialization
        /// <summary>
        /// Layout: version, ID, name, deleted flag, row count, then per row its ID, branch,
        /// completion, load and ship dates and IntegrationID. The row flags WasAltered, WasDeleted
        /// and IsNew are not written, so they read back false.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_gID);
            writer.WriteOptimized(m_sName);
            writer.Write(m_bDeleted);
            writer.WriteOptimized(ShippingCalendarRows.Count);
            foreach (var row in ShippingCalendarRows)
            {
                writer.WriteOptimized(row.ID);
                writer.WriteOptimized(row.ManufacturingBranchID);
                writer.WriteOptimized(row.CompletionDate);
                writer.WriteOptimized(row.LoadDate);
                writer.WriteOptimized(row.ShipDate);
                writer.WriteOptimized(row.IntegrationID);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Throws before reading when the stored version is not 1. The loop counts down from the
        /// stored row count, so a count of 0 reads no rows. Rows are appended to the list already
        /// held, which is empty for a calendar made by the parameterless constructor.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");

            m_gID = reader.ReadOptimizedGuid();
            m_sName = reader.ReadOptimizedString();
            m_bDeleted = reader.ReadBoolean();

            for (int i = reader.ReadOptimizedInt32(); i > 0; i--)
            {
                Guid rowID = reader.ReadOptimizedGuid();
                int manufacturingBranchID = reader.ReadOptimizedInt32();
                DateTime completionDate = reader.ReadOptimizedDateTime();
                DateTime loadDate = reader.ReadOptimizedDateTime();
                DateTime shipDate = reader.ReadOptimizedDateTime();
                var integrationID = reader.ReadOptimizedString();

                m_lShippingCalendarRows.Add(new ShippingCalendarRow(rowID, manufacturingBranchID, completionDate, loadDate, shipDate) { IntegrationID = integrationID });
            }

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    public class ShippingCalendarRow : WELLERIABinarySerialization
    {
        #region Fields

        private Guid m_gID;
        private int m_iManufacturingBranchID;
        private DateTime m_dtCompletionDate;
        private DateTime m_dtLoadDate;
        private DateTime m_dtShipDate;
        /// <summary>
        /// Used only by the row's own binary methods, not by the calendar's inline row data.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 3;
        #endregion

        #region Properties

        public ShippingCalendarRow(Guid gID, int iMfrBranchID, DateTime dtCompDate,
                                    DateTime dtLoadDate, DateTime dtShipDate)
        {
            m_gID = gID;
            m_iManufacturingBranchID = iMfrBranchID;
            m_dtCompletionDate = dtCompDate;
            m_dtLoadDate = dtLoadDate;
            m_dtShipDate = dtShipDate;
        }

        /// <summary>
        /// Used before loading; leaves ID as Guid.Empty, branch as 0 and the three dates as
        /// DateTime.MinValue.
        /// </summary>
        public ShippingCalendarRow() {}

        public Guid ID
        {
            get { return m_gID; }
        }

        public int ManufacturingBranchID
        {
            get { return m_iManufacturingBranchID; }
            set { m_iManufacturingBranchID = value; }
        }

        public DateTime CompletionDate
        {
            get { return m_dtCompletionDate; }
            set { m_dtCompletionDate = value; }
        }

        public DateTime LoadDate
        {
            get { return m_dtLoadDate; }
            set { m_dtLoadDate = value; }
        }

        public DateTime ShipDate
        {
            get { return m_dtShipDate; }
            set { m_dtShipDate = value; }
        }
        public String IntegrationID { get; set; }

        public bool WasDeleted { get; set; }

        public Boolean WasAltered { get; set; }

        public bool IsNew { get; set; }    

        /// <summary>
        /// The hash joins the branch number and the default string forms of the three dates, so ID,
        /// IntegrationID and flags do not affect it; two rows with branch 7 and equal dates hash
        /// alike. The date text follows the current culture.
        /// </summary>
        public override int GetHashCode()
        {
            return (m_iManufacturingBranchID.ToString() + m_dtCompletionDate.ToString() + m_dtLoadDate.ToString() + m_dtShipDate.ToString()).GetHashCode();
        }

        /// <summary>
        /// Returns the first broken ordering as a formatted message, or String.Empty when
        /// completion is at or before load and load at or before ship. Checks run completion
        /// against ship, load against ship, then completion against load. Example: completion on
        /// the 5th, load on the 3rd, ship on the 4th fails the first check and reports
        /// ship-before-completion, although load is also before completion.
        /// </summary>
        public String HasValidDates()
        {
            if (CompletionDate.CompareTo(ShipDate) > 0)
                return String.Format(CommonLibraryResources.Strings.ShipDateIsBeforeCompletionDate, ShipDate.ToShortDateString(), CompletionDate.ToShortDateString());
            if (LoadDate.CompareTo(ShipDate) > 0)
                return String.Format(CommonLibraryResources.Strings.ShipDateIsBeforeLoadDate, ShipDate.ToShortDateString(), LoadDate.ToShortDateString());
            if (CompletionDate.CompareTo(LoadDate) > 0)
                return String.Format(CommonLibraryResources.Strings.LoadDateIsBeforeCompletionDate, LoadDate.ToShortDateString(), CompletionDate.ToShortDateString());
            return String.Empty;
        }
        #endregion

        #region XML Serialization Methods
        /// <summary>
        /// Dates are written with ToShortDateString, so time of day is dropped and the text follows
        /// the current culture; flags go through WriteValue(bool) as true or false.
        /// </summary>
        public void GetXMLSerialization(XmlWriter xmlWriter)
        {
            xmlWriter.WriteStartElement("Row");
                xmlWriter.WriteStartElement("RowID");
                    xmlWriter.WriteValue(ID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ManufacturerBranchID");
                    xmlWriter.WriteValue(ManufacturingBranchID );
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("CompletionDate");
                    xmlWriter.WriteValue(CompletionDate.ToShortDateString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("LoadDate");
                    xmlWriter.WriteValue(LoadDate.ToShortDateString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ShipDate");
                    xmlWriter.WriteValue(ShipDate.ToShortDateString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("IntegrationID");
                    xmlWriter.WriteValue(IntegrationID);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("WasAltered");
                    xmlWriter.WriteValue(WasAltered);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("WasDeleted");
                    xmlWriter.WriteValue(WasDeleted);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("IsNew");
                    xmlWriter.WriteValue(IsNew);
                xmlWriter.WriteEndElement();    
            xmlWriter.WriteEndElement();

        }

        /// <summary>
        /// Every element except IntegrationID is required; IntegrationID reads as null when its
        /// element is missing or empty. Dates are parsed with DateTime.Parse under the current
        /// culture.
        /// </summary>
        public void LoadXmlSerialization(XmlNode rootNode)
        {
            if (rootNode != null)
            {
                m_gID = new Guid(rootNode.SelectSingleNode("RowID").FirstChild.Value);
                m_iManufacturingBranchID = int.Parse(rootNode.SelectSingleNode("ManufacturerBranchID").FirstChild.Value);
                m_dtCompletionDate = DateTime.Parse(rootNode.SelectSingleNode("CompletionDate").FirstChild.Value);
                m_dtLoadDate = DateTime.Parse(rootNode.SelectSingleNode("LoadDate").FirstChild.Value);
                m_dtShipDate = DateTime.Parse(rootNode.SelectSingleNode("ShipDate").FirstChild.Value);
                IntegrationID = rootNode.SelectSingleNode("IntegrationID")?.FirstChild?.Value;
                WasAltered = Boolean.Parse(rootNode.SelectSingleNode("WasAltered").FirstChild.Value);
                WasDeleted = Boolean.Parse(rootNode.SelectSingleNode("WasDeleted").FirstChild.Value);
                IsNew = Boolean.Parse(rootNode.SelectSingleNode("IsNew").FirstChild.Value);
            }
        }

        /// <summary>
        /// Unlike the calendar's string overload, this passes the document element itself, so the
        /// text's root must be Row.
        /// </summary>
        public void LoadXmlSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);
                LoadXmlSerialization(doc.DocumentElement);
            }
        }


        #endregion

        #region Optimized Serialization
        /// <summary>
        /// Order must match LoadBinarySerialization; unlike the calendar's inline row data, this
        /// form includes the three flags.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_gID);
            writer.WriteOptimized(m_iManufacturingBranchID);
            writer.WriteOptimized(m_dtCompletionDate);
            writer.WriteOptimized(m_dtLoadDate);
            writer.WriteOptimized(m_dtShipDate);
            writer.WriteOptimized(IntegrationID);
            writer.Write(WasAltered);
            writer.Write(WasDeleted);
            writer.Write(IsNew);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Throws before reading when the stored version is not 3; the reader is closed only when
        /// the row is not read as part of a parent.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");

            m_gID = reader.ReadOptimizedGuid();
            m_iManufacturingBranchID = reader.ReadOptimizedInt32();
            m_dtCompletionDate = reader.ReadOptimizedDateTime();
            m_dtLoadDate = reader.ReadOptimizedDateTime();
            m_dtShipDate = reader.ReadOptimizedDateTime();
            IntegrationID = reader.ReadOptimizedString();
            WasAltered = reader.ReadBoolean();
            WasDeleted = reader.ReadBoolean();
            IsNew = reader.ReadBoolean();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

}
