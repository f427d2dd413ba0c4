/*
 * Models one scheduled assembly instance as a bag of properties and round-trips it, and lists of
 * it, through XML. Scalar properties go through the BaseSerialization reflection helpers. The
 * nested schedule list and instruction list are written by hand inside their own wrapper elements
 * and are read back only after the base load reports success. AssemblySequenceList wraps many
 * sequences under an assemblysequencelist root with a Version attribute; on load it selects each
 * assemblysequence element and hands its outer XML to a new item. Enum properties of types
 * AssemblyStatus and ScheduledStatus are restored by an override that converts the stored integer.
 */
using System;
using System.Xml;
using System.Text;
using System.Reflection;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class AssemblySequence : BaseSerialization
    {
        /// <summary>
        /// Sequence, rework code and line item numbers start at -1, and the shipment and client
        /// strings start empty. AssemblySequenceSchedules is not set here and stays null until it
        /// is assigned or loaded.
        /// </summary>
        public AssemblySequence()
        {
            AssemblyInstructions = new AssemblyInstructionList();
            SequenceNumber = -1;
            ReworkCode = -1;
            CurrentShipmentName = "";
            CurrentShipmentNumber = "";
            WorkOrderStatus = ScheduledStatus.Unknown;
            LineItemNumber = -1;
            LineItemMasterNumber = -1;
            LineItemID = Guid.Empty;
            ClientName = "";
        }

        /// <summary>
        /// Shows the sequence number, so a new instance displays as "-1".
        /// </summary>
        public override string ToString()
        {
            return this.SequenceNumber.ToString();
        }

        #region Base Serialization Logic

        /// <summary>
        /// Handles only enum values whose full type name is AssemblyStatus or ScheduledStatus: the
        /// stored text is parsed as an integer and cast, so "2" becomes the member with value 2.
        /// The cast also accepts numbers that match no named member. Any other type falls through
        /// with nothing set here, and non-numeric text makes Convert.ToInt32 throw FormatException.
        /// </summary>
        protected override void OnEventLoadSerialization(Object Object, Type ClassName, String PropertyType, String PropertyName, SerializationType eSerializationType, String Value)
        {
            if (eSerializationType == SerializationType.Enum)
            {
                if (PropertyType == "ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus")
                {
                    PropertyInfo info = ClassName.GetProperty(PropertyName);
                    info.SetValue(Object, (AssemblyStatus)Convert.ToInt32(Value), null);
                    return;
                }
                else if (PropertyType == "ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus")
                {
                    PropertyInfo info = ClassName.GetProperty(PropertyName);
                    info.SetValue(Object, (ScheduledStatus)Convert.ToInt32(Value), null);
                    return;
                }
            }
        }

        /// <summary>
        /// Writes into a writer owned by the caller and leaves it open, so AssemblySequenceList can
        /// emit many sequences into one document. Both wrapper elements are always written, empty
        /// when their list is null, and they hold the standalone strings from the list serializers
        /// inserted raw.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            Type classType = this.GetType();
            oXmlTextWriter.WriteStartElement("assemblysequence");
            PropertyInfo[] objectProperties = classType.GetProperties();
            // Write all of the properties out.
            base.GetSerialization(oXmlTextWriter, classType, this, objectProperties);

            // These wrapper names must match the ones LoadSerialization selects. The instruction
            // wrapper ends up holding an AssemblyInstructionList element, which is exactly the
            // child AssemblyInstructionList.LoadSerialization looks for.
            oXmlTextWriter.WriteStartElement("assemblysequencescheduleslist");
            if (this.AssemblySequenceSchedules != null)
                oXmlTextWriter.WriteRaw(this.AssemblySequenceSchedules.GetSerialization());
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.WriteStartElement("assemblyinstructionslist");
            if (this.AssemblyInstructions != null)
                oXmlTextWriter.WriteRaw(this.AssemblyInstructions.GetSerialization());
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Takes a whole assemblysequence element as a string and parses it twice: once inside the
        /// base loader for the scalar properties, then again here for the two nested lists. If the
        /// base load returns false, nothing further happens.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            Type classType = this.GetType();
            // Get all of the properties available in this class.
            PropertyInfo[] objectProperties = classType.GetProperties();
            // Load up all of the prperties that match the property definition in the XML file.
            if (base.LoadSerialization(sXml, classType, this, objectProperties) == true)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sXml);
                XmlElement xmlRoot = xmlDoc.DocumentElement;
                XmlNode xmlNode;

                xmlNode = xmlRoot.SelectSingleNode("assemblysequencescheduleslist");
                // A wrapper whose InnerText is empty is skipped and the current list is kept. For
                // example, an instruction list with no items, or one whose items all have empty
                // Name and Value, contains no text, so AssemblyInstructions keeps its previous
                // list.
                if ((xmlNode != null) && (xmlNode.InnerText.Length > 0))
                {
                    // The schedule loader receives InnerXml as a string, which is the
                    // masterscheduleinfolist markup without the wrapper, because it parses its own
                    // document and searches it with a descendant path.
                    this.AssemblySequenceSchedules = new MasterScheduleInfoList();
                    // AssemblySegment - It will always have at least one MasterScheduleInfo but may have MORE in the future.
                    this.AssemblySequenceSchedules.LoadSerialization(xmlNode.InnerXml);
                }

                xmlNode = xmlRoot.SelectSingleNode("assemblyinstructionslist");
                if ((xmlNode != null) && (xmlNode.InnerText.Length > 0))
                {
                    this.AssemblyInstructions = new AssemblyInstructionList();
                    // Unlike the schedule list, this passes the wrapper node itself, since the
                    // instruction loader selects its AssemblyInstructionList child directly. The
                    // error text it returns is not checked.
                    this.AssemblyInstructions.LoadSerialization(xmlNode);
                }
                xmlNode = null;
            }
        }
        #endregion Base Serialization Logic

        public bool IsLoaded { get; set; }
        public   int             SkippedDeliveryBackOrderReasonID { get; set; }
        public   string          SkippedDeliveryComment { get; set; }
        public DeliveryStatus DeliveryStatus { get; set; }
        public bool              AddToNewShipment { get; set; }
        public int               AddToNewShipmentID { get; set; }
        public Guid              WorkOrderGroupID { get; set; }
        public int               CurrentShipmentID { get; set; }
        public string            CurrentShipmentName { get; set; }
        public string            CurrentShipmentNumber { get; set; }
        public int               AssemblySequenceID { get; set; }
        public int               SequenceNumber { get; set; }
        public bool              SpecialOrder { get; set; }
        public AssemblyStatus Status { get; set; }
        public string            Location { get; set; }
        public string            SubLocation { get; set; }
        public string            Cart { get; set; }
        public string            Bin { get; set; }
        public int               BatchID { get; set; }
        public DateTime          LastUpdated { get; set; }
        public bool              Rework { get; set; }
        public int               ReworkCode { get; set; }
        public string            ReworkComment { get; set; }
        public bool              Rush { get; set; }
        public bool              Reject { get; set; }
        public string            ReworkCause { get; set; }
        public string            ExtraData1 { get; set; }
        public string            ExtraData2 { get; set; }
        public int AssemblyInstanceBackOrderReasonID { get; set; }
        public string AssemblyInstanceBackOrderComment { get; set; }
        public int               AssemblyID { get; set; }
        public string            AssemblyName { get; set; }
        public string            AssemblyPartNumber { get; set; }
        public string            AssemblyDescription { get; set; }
        public int               WorkOrderID { get; set; }
        public string            WorkOrderNumber { get; set; }
        public string            SalesOrderNumber { get; set; }
        public string            PurchaseOrderNumber { get; set; }
        public ScheduledStatus WorkOrderStatus { get; set; }
        public int LineItemNumber { get; set; }
        public int LineItemMasterNumber { get; set; }
        public Guid LineItemID { get; set; }
        public string LineItemDescription { get; set; }
        public string ClientName { get; set; }
        /// <summary>
        /// These two lists are written and read explicitly in their wrapper elements by
        /// GetSerialization and LoadSerialization. ParentAssemblyID carries the same attribute but
        /// has no hand-written counterpart.
        /// </summary>
        [Serialization(false)]
        public MasterScheduleInfoList AssemblySequenceSchedules { get; set; }
        [Serialization(false)]
        public AssemblyInstructionList            AssemblyInstructions { get; set; }
        [Serialization(false)]
        public int ParentAssemblyID { get; set; }
        // Allows credit hold info to be passed from the database to the assemblysequence view so that
        // orders on credit hold can be shown to the user.
        public bool CreditHold { get; set; }
    }

    /// <summary>
    /// Typed list that serializes its items under assemblysequencelist/assemblysequences, using a
    /// temporary BaseSerialization for the Version attribute and the list-level properties.
    /// </summary>
    public class AssemblySequenceList : List<AssemblySequence>
    {
        /// <summary>
        /// Created on demand at the start of each load or save and reset to null at the end, so no
        /// helper state carries over between calls that complete.
        /// </summary>
        private BaseSerialization m_oBaseSerialization;

        #region Public class accessors.
        /// <summary>
        /// Hides the List indexer with the same element type, so the cast does nothing. Code that
        /// holds a List&lt;AssemblySequence&gt; reference reaches the base indexer instead.
        /// </summary>
        [Serialization(false)]
        new public AssemblySequence this[int index]
        {
            get { return (AssemblySequence)base[index]; }
            set { base[index] = value; }
        }
        #endregion Public class accessors.


        #region Loading and Saving
        public void LoadSerialization(string sXML)
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }

            Type classType = this.GetType();
            PropertyInfo[] classProperties = classType.GetProperties();
            // When the base load returns false, the list is left untouched. Otherwise it is
            // cleared and rebuilt in document order.
            if (m_oBaseSerialization.LoadSerialization(sXML, classType, this, classProperties) == true)
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sXML);

                // The leading // lets the path match at any depth, so assemblysequencelist need
                // not be the document root.
                XmlNodeList nl = xmlDoc.SelectNodes("//assemblysequencelist/assemblysequences/assemblysequence");

                this.Clear();

                for (int i = 0; i < nl.Count; i++)
                {
                    XmlNode node = nl[i];

                    AssemblySequence item = new AssemblySequence();
                    // Each item parses its own copy of its element again, on top of the document
                    // already parsed here.
                    item.LoadSerialization(node.OuterXml);

                    this.Add(item);
                }

                nl = null;
            }

            m_oBaseSerialization = null;
        }

        public string GetSerialization()
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }

            StringBuilder sbXmlData = new StringBuilder();
            XmlWriter oXmlTextWriter;
            oXmlTextWriter = XmlWriter.Create(sbXmlData, XmlSettingHelper.GetSettings());


            oXmlTextWriter.WriteStartElement("assemblysequencelist");
            // The version comes from the helper instance and is written before any child element,
            // since attributes must precede content.
            oXmlTextWriter.WriteAttributeString("Version", m_oBaseSerialization.Version.ToString());

            Type classType = this.GetType();
            PropertyInfo[] objectProperties = classType.GetProperties();
            m_oBaseSerialization.GetSerialization(oXmlTextWriter, classType, this, objectProperties);

            oXmlTextWriter.WriteStartElement("assemblysequences", null);
            // Items go through the shared writer in list order, each producing one
            // assemblysequence element inside assemblysequences.
            foreach (AssemblySequence item in this)
            {
                item.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            m_oBaseSerialization = null;
            return sbXmlData.ToString();
        }
        #endregion Loading and Saving
    }
}
