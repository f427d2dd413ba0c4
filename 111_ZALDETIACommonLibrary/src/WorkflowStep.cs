/*
 * Describes one step of a workflow by its name, display order, start day and length in days, and
 * derives its last day. It converts to and from XML text, where missing or unparsable elements
 * keep their current values. It also converts to and from a versioned binary stream whose field
 * order is fixed by the paired write and read methods. Clone copies the four stored values into a
 * new step.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowStep : WELLERIABinarySerialization
    {
        #region Constants
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Member Variables
        private string m_sName;
        private int m_iOrder;
        private int m_iNumDays;
        private int m_iStartDay;
        #endregion

        #region Constructors
        /// <summary>
        /// The name comes from the library's string resources. A new step starts at day 0, lasts
        /// one day and has order 0.
        /// </summary>
        public WorkflowStep()
        {
            m_sName = CommonLibraryResources.Strings.NewStep;
            m_iOrder = 0;
            m_iNumDays = 1;
            m_iStartDay = 0;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Builds through the default constructor and then overwrites all four stored fields, so
        /// the copy does not depend on the resource default name.
        /// </summary>
        public WorkflowStep Clone()
        {
            WorkflowStep oNewStep = new WorkflowStep();
            oNewStep.Order = Order;
            oNewStep.Name = Name;
            oNewStep.NumDays = NumDays;
            oNewStep.StartDay = StartDay;
            return oNewStep;
        }

        public override string ToString()
        {
            return Name;
        }
        #endregion Methods

        #region Properties
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public int Order
        {
            get { return m_iOrder; }
            set { m_iOrder = value; }
        }

        public int NumDays
        {
            get { return m_iNumDays; }
            set { m_iNumDays = value; }
        }

        public int StartDay
        {
            get { return m_iStartDay; }
            set { m_iStartDay = value; }
        }

        /// <summary>
        /// This is the inclusive last day. With StartDay 3 and NumDays 2, EndDay is 3 + 2 − 1 = 4,
        /// covering days 3 and 4. With NumDays 0, EndDay falls one day before StartDay.
        /// </summary>
        public int EndDay
        {
            get { return m_iStartDay + m_iNumDays - 1; }
        }
        #endregion

        #region Serializing

        /// <summary>
        /// Writes a WorkflowStep element with Name, Order, NumDays and StartDay children, with
        /// numbers formatted in the invariant culture. WorkflowStepList embeds this text raw inside
        /// its own element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            IFormatProvider iFormat = CultureInfo.InvariantCulture;

            wWriter.WriteStartElement("WorkflowStep");

            wWriter.WriteStartElement("Name");
            wWriter.WriteString(Name);
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("Order");
            wWriter.WriteString(Order.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("NumDays");
            wWriter.WriteString(NumDays.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteStartElement("StartDay");
            wWriter.WriteString(StartDay.ToString(iFormat));
            wWriter.WriteEndElement();

            wWriter.WriteEndElement();

            wWriter.Flush();
            wWriter.Close();

            return sbXML.ToString();
        }


        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement as XmlNode);
        }

        /// <summary>
        /// Trims surrounding whitespace from the name. The three integers are parsed with the
        /// invariant culture, matching how they were written, and a bad value is skipped rather
        /// than thrown.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode oNode;
            IFormatProvider iFormat = CultureInfo.InvariantCulture;

            oNode = node.SelectSingleNode("Name");
            if (oNode != null)
            {
                Name = oNode.InnerText.ToString().Trim();
            }

            oNode = node.SelectSingleNode("Order");
            int order;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out order))
            {
                Order = order;
            }

            oNode = node.SelectSingleNode("NumDays");
            int numDays;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out numDays))
            {
                NumDays = numDays;
            }

            oNode = node.SelectSingleNode("StartDay");
            int startDay;
            if (oNode != null && int.TryParse(oNode.InnerText, NumberStyles.Integer, iFormat, out startDay))
            {
                StartDay = startDay;
            }
        }
        #endregion

        #region Binary Serialization

        /// <summary>
        /// Layout is the version number, then name, order, days and start day.
        /// LoadBinarySerialization reads them back in this exact order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)m_iBinarySerializeVersion);
            writer.WriteOptimized(this.m_sName);
            writer.WriteOptimized(this.m_iOrder);
            writer.WriteOptimized(this.m_iNumDays);
            writer.WriteOptimized(this.m_iStartDay);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.m_sName = reader.ReadOptimizedString();
            this.m_iOrder = reader.ReadOptimizedInt32();
            this.m_iNumDays = reader.ReadOptimizedInt32();
            this.m_iStartDay = reader.ReadOptimizedInt32();

            // The reader is closed only for a top-level load. A parent that passes true keeps it
            // open for the fields that follow.
            if (CalledFromParent == false)
                reader.Close();
        }
        #endregion
    }
}
