/*
 * Holds a drawing's name, section, unit-drawing hash and check digit, but not the image, so a
 * drawing can be compared against a cached copy. Initialize fills the fields from a
 * LineItemDrawing. GetSerialization writes them as one XML element, and LoadSerialization reads
 * that element's children back into the same fields. Line item and master comparisons create one
 * of these for each of their additional drawings.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Used to compare unit drawings in a line item against what we hold in soft cache.
    /// Does not hold the images itself, only info needed to know if the underlying unit drawing
    /// hashcode is different and we need to resend the image from the server
    /// </summary>
    public class AdditionalDrawingsUnitDrawingComparison
    {
        #region "Private variables and corresponding public properties"

        private string m_sUnitDrawingHashCode;
        /// <summary>
        /// Holds -1 when no check digit is known. The constructor sets it, Initialize sets it for
        /// drawings whose primes are not loaded, and LoadSerialization sets it when the stored text
        /// does not parse.
        /// </summary>
        private int m_iUnitDrawingHashCheckDigit;
        /// <summary>
        /// Forms part of the lookup key with the drawing name, and is -1 until Initialize or
        /// LoadSerialization supplies a section.
        /// </summary>
        private int m_iDrawingSection;
        private string m_sDrawingName;

        #region Properties
        public string UnitDrawingHashCode
        {
            get { return m_sUnitDrawingHashCode; }
            set { m_sUnitDrawingHashCode = value; }
        }
        public string DrawingName
        {
            get { return m_sDrawingName; }
            set { m_sDrawingName = value; }
        }
        public int DrawingSection
        {
            get { return m_iDrawingSection; }
            set { m_iDrawingSection = value; }
        }

        public int HashCodeCheckDigit
        {
            get { return m_iUnitDrawingHashCheckDigit; }
            set { m_iUnitDrawingHashCheckDigit = value; }
        }
        #endregion
        #endregion

        #region Serialization Methods

        /// <summary>
        /// Writes one AdditionalDrawingsUnitDrawingComparison element with Name, DrawingSection,
        /// HashCode and HashCodeCheckDigit children, whose names must match what LoadSerialization
        /// selects. Integers are written with ToString. A null writer writes nothing.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            if (myXmlTextWriter == null)
                return;

			myXmlTextWriter.WriteStartElement("AdditionalDrawingsUnitDrawingComparison");
            myXmlTextWriter.WriteStartElement("Name"); myXmlTextWriter.WriteString(m_sDrawingName); myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DrawingSection"); myXmlTextWriter.WriteString(m_iDrawingSection.ToString()); myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HashCode"); myXmlTextWriter.WriteString(m_sUnitDrawingHashCode); myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HashCodeCheckDigit"); myXmlTextWriter.WriteString(m_iUnitDrawingHashCheckDigit.ToString()); myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement(); //"AdditionalDrawingsUnitDrawingComparison"
        }

        /// <summary>
        /// rootNode must be the AdditionalDrawingsUnitDrawingComparison element itself, because
        /// children are selected by relative name. A missing child element leaves its field
        /// unchanged, so a fresh object keeps the constructor defaults.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            System.Xml.XmlNode myNode = rootNode.SelectSingleNode("Name");
            if (myNode != null) { m_sDrawingName = myNode.InnerText; }

            myNode = rootNode.SelectSingleNode("DrawingSection");
            if (myNode != null)
            {
                // TryParse writes 0 to the field when it fails, so the -1 assignment restores the
                // unknown marker. For example, "3" gives 3 and "x" gives -1.
                if (!int.TryParse(myNode.InnerText, out m_iDrawingSection))
                    m_iDrawingSection = -1;
            }

            myNode = rootNode.SelectSingleNode("HashCode");
            if (myNode != null) { m_sUnitDrawingHashCode = myNode.InnerText; }

            myNode = rootNode.SelectSingleNode("HashCodeCheckDigit");
            if (myNode != null)
            {
                if (!int.TryParse(myNode.InnerText, out m_iUnitDrawingHashCheckDigit))
                    m_iUnitDrawingHashCheckDigit = -1;
            }
        }
        #endregion

        #region "Constructors and initialization method"

        /// <summary>
        /// Starts with empty strings and -1 markers, which are the same values Initialize uses for
        /// a drawing without loaded primes.
        /// </summary>
        public AdditionalDrawingsUnitDrawingComparison()
            : base()
        {
            m_sDrawingName = "";
            m_sUnitDrawingHashCode = "";
            m_iUnitDrawingHashCheckDigit = -1;
            m_iDrawingSection = -1;
        }

        /// <summary>
        /// Take the drawing we were passed in and fill our local member variables with the
        /// information we use in compare.
        /// </summary>
        /// <param name="Drawing"></param>
        public void Initialize(LineItemDrawing Drawing)
        {
            // A null drawing leaves every field as it was.
            if (Drawing == null)
                return;

            // Without loaded primes, the hash fields fall back to an empty string and -1, so the
            // comparison carries no hash from that drawing.
            if (Drawing.HasHadPrimesLoaded)
            {
                m_sUnitDrawingHashCode = Drawing.UnitDrawingHashCode;
                m_iUnitDrawingHashCheckDigit = Drawing.UnitDrawingHashCheckDigit;
            }
            else
            {
                m_sUnitDrawingHashCode = "";
                m_iUnitDrawingHashCheckDigit = -1;
            }

            // Name and section are copied in both cases, because together they are the key that
            // FindAdditionalDrawingUnitDrawingComparison matches on.
            m_iDrawingSection = Drawing.DrawingSection;
            m_sDrawingName = Drawing.Name;
        }
        #endregion
    }
}
