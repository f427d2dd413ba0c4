/*
 * Holds one attribute's display data (display name, answer, column header, data type and two
 * flags) and converts it to and from a small XML fragment. GetSerialization(string) creates a
 * writer over a StringBuilder and hands it to the XmlWriter overload. That overload writes
 * AnswerName, the data type as an integer, DisplayName and ColumnHeaderName inside an
 * AttributeDisplayRecord element. ConsistencyCheck, LockedForExternal and MatchesPreference are
 * not written. LoadSerialization(string) parses the text and passes the root to the XmlNode
 * overload, which reads the same child elements back by name.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AttributeDisplayRecord
    {
        #region FIELDS

        private string m_sDisplayName;
        private string m_sAnswerName;
        private string m_sColumnHeaderName;
        private bool m_bConsistencyCheck;
        private bool m_bLockedForExternal;

        #endregion

        #region Constructors

        /// <summary>
        /// Only the two flags are set here; the string fields start as null until assigned.
        /// </summary>
        public AttributeDisplayRecord()
        {
            m_bConsistencyCheck = false;
            m_bLockedForExternal = false;
        }

        #endregion

        #region PROPERTIES

        public string DisplayName
        {
            get
            {
                return m_sDisplayName;
            }
            //Trim any leading whitespace to keep the attributeNames standardized
            set
            {
                // Trim removes trailing as well as leading whitespace, and calling it on a null
                // value throws, so DisplayName cannot be set to null.
                m_sDisplayName = value.Trim();
            }
        }

        public string AnswerName
        {
            get
            {
                return m_sAnswerName;
            }
            set
            {
                m_sAnswerName = value;
            }
        }

        public string ColumnHeaderName
        {
            get
            {
                return m_sColumnHeaderName;
            }
            set
            {
                m_sColumnHeaderName = value;
            }
        }

        //This is internal since only the AttributeDisplayRow class should be using it
        internal AttributeDataType AttributeDataType { get; set; }


        public bool ConsistencyCheck
        {
            get
            {
                return m_bConsistencyCheck;
            }
            set
            {
                m_bConsistencyCheck = value;
            }
        }

        public bool LockedForExternal
        {
            get
            {
                return m_bLockedForExternal;
            }
            set
            {
                m_bLockedForExternal = value;
            }
        }

        /// <summary>
        /// Nullable, so it has a third state besides true and false; it is neither written nor read
        /// by the serialization below.
        /// </summary>
        public bool? MatchesPreference { get; set; }
        #endregion

        #region SERIALIZATION

        public string GetSerialization()
        {
            var mem = new StringBuilder();
            // The writer targets the StringBuilder, so the XML text is built in memory using the
            // settings from XmlSettingHelper.
            var w = XmlWriter.Create(mem, XmlSettingHelper.GetSettings());

            GetSerialization(w);

            // Flush and Close must run before reading mem, or buffered output could be missing
            // from the returned string.
            w.Flush();
            w.Close();

            return mem.ToString();
        }


        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
			// Element names come from nameof, so renaming this class or the AnswerName,
			// AttributeDataType, DisplayName or ColumnHeaderName properties changes the stored
			// format and stops older text from loading.
			myXmlTextWriter.WriteStartElement(nameof(AttributeDisplayRecord));

			myXmlTextWriter.WriteStartElement(nameof(AnswerName));
			myXmlTextWriter.WriteString(AnswerName);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement(nameof(AttributeDataType));
			// The enum is stored as its integer, so a member with value 3 is written as "3"; the
			// loader casts the parsed integer back, so enum members must keep their numbers.
			myXmlTextWriter.WriteString(Convert.ToInt32(AttributeDataType).ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement(nameof(DisplayName));
			myXmlTextWriter.WriteString(DisplayName);
			myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement(nameof(ColumnHeaderName));
            myXmlTextWriter.WriteString(ColumnHeaderName);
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
        /// Expects node to be the AttributeDisplayRecord element itself. If AnswerName,
        /// AttributeDataType or DisplayName is missing, SelectSingleNode returns null and reading
        /// InnerText throws; non-integer type text makes int.Parse throw. The two flags keep their
        /// current values.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            var child = node.SelectSingleNode(nameof(AnswerName));
            AnswerName = child.InnerText;

            child = node.SelectSingleNode(nameof(AttributeDataType));
            AttributeDataType = (AttributeDataType)int.Parse(child.InnerText);

            child = node.SelectSingleNode(nameof(DisplayName));
            DisplayName = child.InnerText;

            child = node.SelectSingleNode(nameof(ColumnHeaderName));
            // ColumnHeaderName was added later and may not exist
            // Check for null to determine if it exists
            if (child != null)
            {
                ColumnHeaderName = child.InnerText;
            }
        }



        #endregion
    }
}
