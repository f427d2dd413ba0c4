/*
 * Records that a candidate ship date was excluded because a labor pool at a workcenter was booked
 * beyond its capacity on one day, and renders that as a localized message. The constructor fills
 * the fields and tags the instance with the LaborCapacityExceeded type, and GetMessage formats the
 * fields through a resource string. Two pairs of overrides move the named fields to and from XML
 * and a binary stream. In each pair the fields must appear in the same order and under the same
 * element names, so that what one side writes the other can read.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class LaborCapacityExceededShipDateExclusionMessage : AShipDateExclusionMessage
    {
        #region Constructors

        /// <summary>
        /// Parameterless form for code that creates an empty instance and then fills it with one of
        /// the Load methods; names start empty, the figures start at zero and the date starts at
        /// DateTime.MinValue.
        /// </summary>
        public LaborCapacityExceededShipDateExclusionMessage()
            : this (string.Empty,string.Empty, 0, 0, 0, 0, DateTime.MinValue)
        { }

        public LaborCapacityExceededShipDateExclusionMessage(string laborPoolName, string workcenterName, int workcenterID, double laborUsed,double laborCapacity, double percentageUsed, DateTime exceededOnDate)
        {
            this.LaborPoolName = laborPoolName;
            this.WorkcenterName = workcenterName;
            this.WorkcenterID = workcenterID;
            this.LaborUsed = laborUsed;
            this.LaborCapacity = laborCapacity;
            this.PercentageUsed = percentageUsed;
            this.ExceededOnDate = exceededOnDate;
            // Type must stay LaborCapacityExceeded: the message list writes this value ahead of
            // each message, and the factory in ShipDateExclusionsStatic switches on it to recreate
            // this class.
            this.Type = ShipDateExclusionTypes.LaborCapacityExceeded;
            // Each instance gets its own empty list of line item IDs, and none are added here.
            this.LineItemIDs = new System.Collections.Generic.List<Guid>();

        }

        #endregion


        #region Public Methods

        public override string GetMessage()
        {
            // Format arguments are {0} pool name, {1} labor used, {2} capacity, {3} percentage,
            // {4} date and {5} workcenter name. The date uses ToShortDateString, so it follows the
            // current culture, unlike the invariant text used in serialization.
            return string.Format(CommonLibraryResources.Strings.LaborCapacityExceededShipDateExclusionMessage,this.LaborPoolName, this.LaborUsed, this.LaborCapacity, this.PercentageUsed, this.ExceededOnDate.ToShortDateString(),this.WorkcenterName);
        }


        #region Properties

        public string LaborPoolName { get; set; }
        public int WorkcenterID { get; set; }
        public string WorkcenterName { get; set; }
        public double LaborUsed { get; set; }
        public double LaborCapacity { get; set; }
        public double PercentageUsed { get; set; }
        public DateTime ExceededOnDate { get; set; }

        #endregion


        // Xml

        public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
        {
            // The fields are nested in an element named after the class, and
            // LoadExtendedSerialization searches for this same name.
            writer.WriteStartElement("LaborCapacityExceededShipDateExclusionMessage");

            writer.WriteElementString("LaborPoolName", this.LaborPoolName);
            writer.WriteElementString("WorkcenterName", this.WorkcenterName);
            writer.WriteElementString("LaborUsed", this.LaborUsed.ToString(invariantCulture));
            writer.WriteElementString("LaborCapacity", this.LaborCapacity.ToString(invariantCulture));
            writer.WriteElementString("PercentageUsed", this.PercentageUsed.ToString(invariantCulture));
            // Invariant DateTime.ToString writes a general date and time pattern with whole
            // seconds, so any fraction of a second is lost on the round trip.
            writer.WriteElementString("ExceededOnDate", this.ExceededOnDate.ToString(invariantCulture));

            writer.WriteEndElement();
        }

        public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
        {
            XmlNode root = null;

            // The caller may pass either this element itself or its parent, and both resolve to
            // the same root; when neither matches, nothing is loaded and the current values stay.
            if (rootNode.Name == "LaborCapacityExceededShipDateExclusionMessage")
            {
                root = rootNode;
            }
            else
            {
                root = rootNode.SelectSingleNode("LaborCapacityExceededShipDateExclusionMessage");
            }

            if (root != null)
            {
                XmlNode node = root.SelectSingleNode("LaborPoolName");
                // Each field is optional: a missing element leaves the value set by the
                // constructor or by an earlier load.
                if (node != null)
                    this.LaborPoolName = node.InnerText;
                
                node = root.SelectSingleNode("WorkcenterName");
                if (node != null)
                    this.WorkcenterName = node.InnerText;

                node = root.SelectSingleNode("LaborUsed");
                if (node != null)
                    this.LaborUsed = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("LaborCapacity");
                if (node != null)
                    this.LaborCapacity = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("PercentageUsed");
                if (node != null)
                    this.PercentageUsed = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("ExceededOnDate");
                if (node != null)
                    this.ExceededOnDate = Convert.ToDateTime((string)node.InnerText, invariantCulture);
            }
        }

        // Binary

        public override void GetExtendedBinarySerialization(SerializationWriter writer)
        {
            // The reader below consumes values strictly in this order and with these types: two
            // strings, three doubles, then an optimized date. Adding, removing or reordering a
            // field here without the same change there shifts every later read in the stream.
            writer.Write(this.LaborPoolName);
            writer.Write(this.WorkcenterName);
            writer.Write(this.LaborUsed);
            writer.Write(this.LaborCapacity);
            writer.Write(this.PercentageUsed);
            writer.WriteOptimized(this.ExceededOnDate);
        }

        public override void LoadExtendedBinarySerialization(SerializationReader reader)
        {
            this.LaborPoolName = reader.ReadString();
            this.WorkcenterName = reader.ReadString();
            this.LaborUsed = reader.ReadDouble();
            this.LaborCapacity = reader.ReadDouble();
            this.PercentageUsed = reader.ReadDouble();
            // ReadOptimizedDateTime pairs with the WriteOptimized call for ExceededOnDate; mixing
            // plain and optimized forms between the two sides would misalign the stream.
            this.ExceededOnDate = reader.ReadOptimizedDateTime();
        }
        #endregion // public methods
    }
}
