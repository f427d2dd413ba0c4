/*
 * Records that a candidate ship date was excluded because a workcenter's labor pool would have to
 * make more units on one day than it can, and renders that as a localized message. It is the
 * unit-count counterpart of the labor-capacity message: units made, unit capacity and percentage
 * made take the place of the labor figures. The constructor sets the fields and the
 * UnitCapacityExceeded type that the factory and the message list use to recreate the class. The
 * XML and binary overrides save and restore the named fields, and each pair keeps the same order
 * and names.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class UnitCapacityExceededShipDateExclusionMessage : AShipDateExclusionMessage
    {
        #region Constructors

        /// <summary>
        /// Parameterless form for the factory, which creates an empty instance before a Load method
        /// fills it; names start empty, the figures start at zero and the date starts at
        /// DateTime.MinValue.
        /// </summary>
        public UnitCapacityExceededShipDateExclusionMessage()
            : this (string.Empty, string.Empty, 0, 0, 0, 0, DateTime.MinValue)
        { }

        public UnitCapacityExceededShipDateExclusionMessage(string laborPoolName, string workcenterName, int workcenterID, double unitsMade, double unitCapacity, double percentageMade, DateTime exceededOnDate)
        {
            this.LaborPoolName = laborPoolName;
            this.WorkcenterName = workcenterName;
            this.WorkcenterID = workcenterID;
            this.UnitsMade = unitsMade;
            this.UnitCapacity = unitCapacity;
            this.PercentageMade = percentageMade;
            this.ExceededOnDate = exceededOnDate;
            // Type must stay UnitCapacityExceeded: the list writes this value ahead of the
            // message, and on load the factory maps it back to this class.
            this.Type = ShipDateExclusionTypes.UnitCapacityExceeded;
            this.LineItemIDs = new System.Collections.Generic.List<Guid>();

        }

        #endregion


        #region Public Methods

        public override string GetMessage()
        {
            // Format arguments are {0} pool name, {1} units made, {2} unit capacity, {3}
            // percentage made, {4} the date in current-culture short form and {5} workcenter name.
            // A resource string that uses different indexes shows the wrong values.
            return string.Format(CommonLibraryResources.Strings.UnitCapacityExceededShipDateExclusionMessage, this.LaborPoolName, this.UnitsMade, this.UnitCapacity, this.PercentageMade, this.ExceededOnDate.ToShortDateString(),this.WorkcenterName);
        }


        #region Properties

        public string LaborPoolName { get; set; }
        
        public string WorkcenterName { get; set; }

        public int WorkcenterID { get; set; }

        public double UnitsMade { get; set; }

        public double UnitCapacity { get; set; }

        public double PercentageMade { get; set; }

        public DateTime ExceededOnDate { get; set; }

        #endregion

        // Xml

        public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
        {
            // LoadExtendedSerialization searches for this wrapper element name, so renaming it on
            // one side breaks loading on the other.
            writer.WriteStartElement("UnitCapacityExceededShipDateExclusionMessage");

            writer.WriteElementString("LaborPoolName", this.LaborPoolName);
            writer.WriteElementString("WorkcenterName", this.WorkcenterName);
            writer.WriteElementString("UnitsMade", this.UnitsMade.ToString(invariantCulture));
            writer.WriteElementString("UnitCapacity", this.UnitCapacity.ToString(invariantCulture));
            writer.WriteElementString("PercentageMade", this.PercentageMade.ToString(invariantCulture));
            // The date is written with the invariant culture and read back with the same culture
            // below, so the text does not depend on server settings; the fraction of a second is
            // not kept.
            writer.WriteElementString("ExceededOnDate", this.ExceededOnDate.ToString(invariantCulture));

            writer.WriteEndElement();
        }

        public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
        {
            XmlNode root = null;

            // Works whether the caller passes this element or the node that contains it; if the
            // element is found in neither place, the method returns without changing anything.
            if (rootNode.Name == "UnitCapacityExceededShipDateExclusionMessage")
            {
                root = rootNode;
            }
            else
            {
                root = rootNode.SelectSingleNode("UnitCapacityExceededShipDateExclusionMessage");
            }

            if (root != null)
            {
                XmlNode node = root.SelectSingleNode("LaborPoolName");
                // A missing child element is not an error, and the property keeps its current
                // value.
                if (node != null)
                    this.LaborPoolName = node.InnerText;

                node = root.SelectSingleNode("WorkcenterName");
                if (node != null)
                    this.WorkcenterName = node.InnerText;

                node = root.SelectSingleNode("UnitsMade");
                if (node != null)
                    this.UnitsMade = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("UnitCapacity");
                if (node != null)
                    this.UnitCapacity = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("PercentageMade");
                if (node != null)
                    this.PercentageMade = Convert.ToDouble((string)node.InnerText, invariantCulture);

                node = root.SelectSingleNode("ExceededOnDate");
                if (node != null)
                    this.ExceededOnDate = Convert.ToDateTime((string)node.InnerText, invariantCulture);
            }
        }

        // Binary

        public override void GetExtendedBinarySerialization(SerializationWriter writer)
        {
            // Field order and types here are the contract with LoadExtendedBinarySerialization:
            // two strings, three doubles, then an optimized date. Any change must be made on both
            // sides, or later fields are read from the wrong bytes.
            writer.Write(this.LaborPoolName);
            writer.Write(this.WorkcenterName);
            writer.Write(this.UnitsMade);
            writer.Write(this.UnitCapacity);
            writer.Write(this.PercentageMade);
            writer.WriteOptimized(this.ExceededOnDate);
        }

        public override void LoadExtendedBinarySerialization(SerializationReader reader)
        {
            this.LaborPoolName = reader.ReadString();
            this.WorkcenterName = reader.ReadString();
            this.UnitsMade = reader.ReadDouble();
            this.UnitCapacity = reader.ReadDouble();
            this.PercentageMade = reader.ReadDouble();
            // The optimized date read matches the WriteOptimized call above.
            this.ExceededOnDate = reader.ReadOptimizedDateTime();
        }
        #endregion // public methods
    }
}
