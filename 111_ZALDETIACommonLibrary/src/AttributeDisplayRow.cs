/*
 * Represents one row of attribute display data: scalar row fields plus an
 * AttributeDisplayRecordList of attribute records. The AddDisplayRecord overloads chain from fewer
 * to more arguments down to the one that builds and appends a record. SortDisplayRecords orders
 * the records by data type. Serialization writes an AttributeDisplayRow element holding the nested
 * record list and, unless forUnitConfigurationHistory is true, the scalar fields; UnitNumber is
 * written in both forms. Loading reads child elements by name in any order, so it accepts both
 * forms.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AttributeDisplayRow
    {

        #region FIELDS

        private string m_sLineNumber;
        private string m_sDescription;
        private int m_iLevel;
        private string m_sUnitType;
        private Guid m_gID;
        private string m_sRoomLocation;
        private float m_fQuantity;

        /// <summary>
        /// The setter stores the given list itself and the getter returns it, so a caller editing
        /// the list edits this row's records.
        /// </summary>
        private AttributeDisplayRecordList m_alAttributeDisplay;

        #endregion

        #region Constructors

        public AttributeDisplayRow()
        {
            m_alAttributeDisplay = new AttributeDisplayRecordList();
        }
        #endregion

        /// <summary>
        /// Unlike the other scalar fields, UnitNumber is also written in the unit configuration
        /// history form.
        /// </summary>
        public string UnitNumber { get; set; }

        #region PROPERTIES

        public string LineNumber
        {
            get
            {
                return m_sLineNumber;
            }
            set
            {
                m_sLineNumber = value;
            }
        }

        public string Description
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }

        public int Level
        {
            get
            {
                return m_iLevel;
            }
            set
            {
                m_iLevel = value;
            }
        }

        public string UnitType
        {
            get
            {
                return m_sUnitType;
            }
            set
            {
                m_sUnitType = value;
            }
        }

        public string RoomLocation
        {
            get
            {
                return m_sRoomLocation;
            }
            set
            {
                m_sRoomLocation = value;
            }
        }

        public float Quantity
        {
            get
            {
                return m_fQuantity;
            }
            set
            {
                m_fQuantity = value;
            }
        }

        public Guid ID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        public AttributeDisplayRecordList AttributeDisplay
        {
            get
            {
                return m_alAttributeDisplay;
            }
            set
            {
                m_alAttributeDisplay = value;
            }
        }
        #endregion


        #region ADD Records

        /// <summary>
        /// Public entry point; the chained overloads give the record AttributeDataType.Unset and an
        /// empty column header.
        /// </summary>
        public AttributeDisplayRecord AddDisplayRecord(string Name, string Value)
        {
            //AttributeDataType is set to Unset, but will be determined later
            return AddDisplayRecord(Name, Value, AttributeDataType.Unset);
        }

        internal AttributeDisplayRecord AddDisplayRecord(string Name, string Value, AttributeDataType AttributeDataType)
        {
            //ColumnHeaderName is set to empty, but will be set later
            return AddDisplayRecord(Name, Value, AttributeDataType, String.Empty);
        }

        /// <summary>
        /// Name becomes DisplayName, which is trimmed and must not be null, and Value becomes
        /// AnswerName. The record is appended and returned so the caller can set further fields.
        /// </summary>
        internal AttributeDisplayRecord AddDisplayRecord(string Name, string Value, AttributeDataType AttributeDataType, string ColumnHeaderName)
        {
            var oADR = new AttributeDisplayRecord();
            oADR.AnswerName = Value;
            oADR.DisplayName = Name;
            oADR.AttributeDataType = AttributeDataType;
            oADR.ConsistencyCheck = false;
            oADR.LockedForExternal = false;
            oADR.ColumnHeaderName = ColumnHeaderName;
            m_alAttributeDisplay.Add(oADR);

            return oADR;
        }

        /// <summary>
        /// Appends the given instance itself; when AttributeDisplayRowList adds one record to all
        /// rows, every row holds the same object, so a change made through one row shows in all.
        /// </summary>
        internal AttributeDisplayRecord AddDisplayRecord(AttributeDisplayRecord oAttrDispRec)
        {
            m_alAttributeDisplay.Add(oAttrDispRec);
            return oAttrDispRec;
        }
        #endregion

        public void SortDisplayRecords()
        {
            // Ordering follows the enum's numeric values. List.Sort is not stable, so records with
            // equal data types, such as several still Unset, may come out in any relative order.
            m_alAttributeDisplay.Sort((a, b) => a.AttributeDataType.CompareTo(b.AttributeDataType));
        }

        #region SERIALIZATION

        public string GetSerialization(bool forUnitConfigurationHistory)
        {
            var mem = new StringBuilder();
            var w = XmlWriter.Create(mem, XmlSettingHelper.GetSettings());

            // The flag is passed through so the nested call writes the same form as this one.
            GetSerialization(w, forUnitConfigurationHistory);

            w.Flush();
            // Closing flushes the writer into mem; reading mem earlier could return incomplete
            // XML.
            w.Close();

            return mem.ToString();
        }


        public void GetSerialization(XmlWriter myXmlTextWriter, bool forUnitConfigurationHistory)
        {
            myXmlTextWriter.WriteStartElement(nameof(AttributeDisplayRow));

            // The record list is nested inside an AttributeDisplay element, giving
            // AttributeDisplayRow, then AttributeDisplay, then AttributeDisplayRecordList, then
            // each AttributeDisplayRecord; the loader walks down the same path.
            myXmlTextWriter.WriteStartElement(nameof(AttributeDisplay));
            AttributeDisplay.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            // In the history form, each scalar block below is skipped, leaving only
            // AttributeDisplay and UnitNumber.
            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(Description));
                myXmlTextWriter.WriteString(Description);
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(Level));
                myXmlTextWriter.WriteString(Level.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(LineNumber));
                myXmlTextWriter.WriteString(LineNumber);
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(Quantity));
                // The invariant culture keeps a period as the decimal separator, so 2.5 is written
                // as "2.5" rather than "2,5" on any locale, matching the invariant parse on load.
                myXmlTextWriter.WriteString(Quantity.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(RoomLocation));
                myXmlTextWriter.WriteString(RoomLocation);
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                myXmlTextWriter.WriteStartElement(nameof(UnitType));
                myXmlTextWriter.WriteString(UnitType);
                myXmlTextWriter.WriteEndElement();
            }

            if (!forUnitConfigurationHistory)
            {
                // The ID is stored under the literal name LIMID rather than nameof(ID); the
                // loader's switch matches the same literal.
                myXmlTextWriter.WriteStartElement("LIMID");
                myXmlTextWriter.WriteString(ID.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            // Written outside the history checks, so it appears in both forms.
            myXmlTextWriter.WriteStartElement(nameof(UnitNumber));
            myXmlTextWriter.WriteString(UnitNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }


        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }


        /// <summary>
        /// Only element children are read, and unknown element names fall through the switch, so
        /// text with extra elements still loads. Fields whose elements are absent keep their
        /// current values.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    string childName = child.Name;
                    if (childName == nameof(AttributeDisplay))
                    {
                        foreach (XmlNode grandchild in child.ChildNodes)
                        {
                            if (grandchild.NodeType == XmlNodeType.Element)
                            {
                                // Each element under AttributeDisplay is treated as a list root
                                // whose children are appended as records; the usual single
                                // AttributeDisplayRecordList element yields every record. Records
                                // add to the existing list rather than replacing it.
                                AttributeDisplay.LoadSerialization(grandchild);
                            }
                        }
                    }
                    else
                    {
                        string innerText = child.InnerText;
                        switch (childName)
                        {
                            case nameof(Description):
                                Description = innerText;
                                break;
                            case nameof(Level):
                                // int.Parse uses the current culture and throws on empty or
                                // non-numeric text.
                                Level = int.Parse(innerText);
                                break;
                            case nameof(LineNumber):
                                LineNumber = innerText;
                                break;
                            case nameof(Quantity):
                                // Parsing with the invariant culture matches how Quantity is
                                // written, so "2.5" reads back as 2.5 regardless of the machine's
                                // locale.
                                Quantity = float.Parse(innerText, CultureInfo.InvariantCulture);
                                break;
                            case nameof(RoomLocation):
                                RoomLocation = innerText;
                                break;
                            case nameof(UnitType):
                                UnitType = innerText;
                                break;
                            case nameof(UnitNumber):
                                UnitNumber = innerText;
                                break;
                            case "LIMID":
                                // The Guid constructor throws FormatException if the text is not a
                                // valid GUID.
                                ID = new Guid(innerText);
                                break;
                        }
                    }
                }
            }
        }


        #endregion
    }
}
