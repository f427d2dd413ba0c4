#region Using Directives

using System;

using System.Globalization;


using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// The PreferenceTotalsInfo represents the totals information for a given
    /// preference (such as Vendor Auto-Show or Export to PDF) for a day.  The
    /// information collected is the average per line.
    /// </summary>
    public class PreferenceTotalsInfo 
    {
        #region Private Fields

        /// <summary>
        /// The type of preference totals.
        /// </summary>
        private PreferenceTypes m_ePreference;

        /// <summary>
        /// The average per line.  In actuality, this is the sum of the number
        /// of lines for each of the operations that the preference was applicable
        /// for.
        /// </summary>
        private double m_dAvgPerLine;

        #endregion

        #region Public Properties

        /// <summary>
        /// The type of preference totals.
        /// </summary>
        public PreferenceTypes Preference
        {
            get { return m_ePreference; }
            set { m_ePreference = value; }
        }

        /// <summary>
        /// The average per line.  In actuality, this is the sum of the number
        /// of lines for each of the operations that the preference was applicable
        /// for.
        /// </summary>
        public double AvgPerLine
        {
            get { return m_dAvgPerLine; }
            set { m_dAvgPerLine = value; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Zero-param constructor.
        /// </summary>
        public PreferenceTotalsInfo()
        {
            // These defaults are the values that GetSerialization leaves out of the XML.
            Preference = PreferenceTypes.None;
            AvgPerLine = 0;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Get a copy of this PreferenceTotalsInfo.
        /// </summary>
        /// <returns></returns>
        public PreferenceTotalsInfo Clone()
        {
            PreferenceTotalsInfo PTI = new PreferenceTotalsInfo();
            PTI.Preference = Preference;
            PTI.AvgPerLine = AvgPerLine;

            return PTI;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfo");

            if(Preference != PreferenceTypes.None)
            {
                oWriter.WriteStartElement("Preference");
                oWriter.WriteString(((int)Preference).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // A zero value is not written, so it reads back as the default 0 when loading into a
            // new instance.
            if(AvgPerLine > 0)
            {
                oWriter.WriteStartElement("AvgPerLine");
                oWriter.WriteString(AvgPerLine.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            // A missing element leaves the current value unchanged.
            XmlNode n = node.SelectSingleNode("Preference");
            if (n != null) Preference = (PreferenceTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("AvgPerLine");
            if (n != null) AvgPerLine = Convert.ToDouble(n.InnerText, CultureInfo.InvariantCulture);
        }

        #endregion
    }
}
