/*
 * Holds scheduling configuration objects and turns the nested ones into XML and back. A
 * ParentMasterSchedule writes a parentmasterschedulelist root, lets the reflection-based
 * BaseSerialization emit its simple properties, then embeds its ParentMasterScheduleChildList.
 * That list writes a masterschedules wrapper with one masterschedule element per MasterSchedule,
 * each optionally carrying a batchobj element. Loading reverses this path: the base properties are
 * read first, and only if that succeeds is the string parsed again with XPath to rebuild the child
 * list, its MasterSchedule entries and their Batch objects. The element names that are written and
 * the XPath queries that are read must stay in step.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Reflection;
using System.IO;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Top-level schedule record that inherits the reflection-driven property reading and writing
    /// from BaseSerialization and adds its nested child list on top.
    /// </summary>
    public class ParentMasterSchedule : ZALDETIA.CommonLibrary.BaseSerialization
    {
        private int m_iScheduleID;
        private string m_sName;
        private int m_iLeadTime;
        private string m_sBatchingAssembly;
        private string m_sBatchingClass;
        private ScheduleTypes m_stScheduleType;
        private bool m_bHasBatching;
        private int m_iSequence;
        private string m_sBinningAssembly;
        private string m_sBinningClass;
        private int m_iDefaultViewID;
        private bool m_bHasLinealOptimization;
        /// <summary>
        /// The constructor creates this list empty, so it is non-null unless a caller assigns null;
        /// GetSerialization checks for null before writing it.
        /// </summary>
        private ParentMasterScheduleChildList m_ChildSchedule;
        private bool m_bInvisible;


        /// <summary>
        /// Hook called by BaseSerialization during loading. Only the Enum case whose property type
        /// name is exactly "ZALDETIA.SchedulerNET.ScheduleTypes" is handled. The stored text is
        /// parsed as an integer and cast, so Value "2" sets the property to (ScheduleTypes)2 even
        /// if no member has that number. Other enum types and serialization types fall through and
        /// are not set here. Non-numeric text makes Convert.ToInt32 throw a FormatException.
        /// </summary>
        protected override void OnEventLoadSerialization(object Object, Type ClassName, string PropertyType, string PropertyName, ZALDETIA.CommonLibrary.SerializationType eSerializationType, string Value)
        {
            switch (eSerializationType)
            {
                case CommonLibrary.SerializationType.Enum:
                    {
                        switch (PropertyType)
                        {
                            case "ZALDETIA.SchedulerNET.ScheduleTypes":
                                ClassName.GetProperty(PropertyName).SetValue(Object, (ScheduleTypes)Convert.ToInt32(Value), null);
                                break;
                        }
                        break;
                    }
            }
        }

        /// <summary>
        /// Fills this instance from XML produced by GetSerialization. The base call reads the
        /// simple properties from the full string. When it reports success, the string is parsed a
        /// second time so the child list can be rebuilt.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            if (base.LoadSerialization(sXML, this.GetType(), this, oProperties))
            {
                XmlDocument oXmlDocument = new XmlDocument();
                oXmlDocument.LoadXml(sXML);
                // The leading // matches the element pair anywhere in the document. Each match
                // builds a fresh list and assigns it to ChildSchedule, so with several matches the
                // last one is kept. With no match, the list from the constructor or an earlier
                // assignment remains.
                XmlNodeList oMasterScheduleChildList = oXmlDocument.SelectNodes("//parentmasterschedulelist/parentmasterschedulechildlist");
                for (int i = 0; i < oMasterScheduleChildList.Count; i++)
                {
                    XmlNode node = oMasterScheduleChildList[i];
                    ParentMasterScheduleChildList oChildSchedule = new ParentMasterScheduleChildList();
                    // OuterXml passes the whole element, including its own tag, because the child
                    // list's XPath starts at parentmasterschedulechildlist.
                    oChildSchedule.LoadSerialization(node.OuterXml);
                    this.ChildSchedule = oChildSchedule;
                }
                oMasterScheduleChildList = null;
                oXmlDocument = null;
            }
        }

        /// <summary>
        /// Returns the whole schedule, child list included, as one XML string built in memory with
        /// the writer settings from XmlSettingHelper.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objXmlStringBuilder = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(objXmlStringBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            oXmlTextWriter.WriteStartElement("parentmasterschedulelist");
            // Version comes from BaseSerialization and is written as an attribute of the root
            // before any content, since XmlWriter only accepts attributes before child content.
            oXmlTextWriter.WriteAttributeString("Version", Version.ToString());
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, oProperties);
            if (this.ChildSchedule != null)
            {
                // WriteRaw inserts the child list's serialized string unescaped, so it appears as
                // a nested element. This must happen before WriteEndElement, or the element would
                // fall outside the root where LoadSerialization's XPath looks for it.
                oXmlTextWriter.WriteRaw(this.ChildSchedule.GetSerialization());
            }
            oXmlTextWriter.WriteEndElement();
            // Flush and Close push buffered output into the StringBuilder; reading the builder
            // before this could return incomplete XML.
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();
            return objXmlStringBuilder.ToString();
        }

        /// <summary>
        /// New schedules start as WorkOrder type with zero IDs, an empty name and an empty child
        /// list. The batching and binning assembly and class strings stay null until set.
        /// </summary>
        public ParentMasterSchedule()
        {
            m_iScheduleID = 0;
            m_iDefaultViewID = 0;
            m_sName = "";
            m_iLeadTime = 0;
            m_stScheduleType = ScheduleTypes.WorkOrder;
            m_bHasBatching = false;
            m_iSequence = 0;
            m_bHasLinealOptimization = false;
            m_ChildSchedule = new ParentMasterScheduleChildList();
            m_bInvisible = false;
        }

        /// <summary>
        /// Read and written explicitly as nested XML by this class's LoadSerialization and
        /// GetSerialization. It carries the Serialization(false) attribute, unlike the plain value
        /// properties below.
        /// </summary>
        [ZALDETIA.CommonLibrary.Serialization(false)]
        public ParentMasterScheduleChildList ChildSchedule
        {
            get { return m_ChildSchedule; }
            set { m_ChildSchedule = value; }
        }

        public int ScheduleID
        {
            get { return m_iScheduleID; }
            set { m_iScheduleID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public int LeadTime
        {
            get { return m_iLeadTime; }
            set { m_iLeadTime = value; }
        }

        public string BatchingAssembly
        {
            get { return m_sBatchingAssembly; }
            set { m_sBatchingAssembly = value; }
        }

        public string BatchingClass
        {
            get { return m_sBatchingClass; }
            set { m_sBatchingClass = value; }
        }

        public ScheduleTypes ScheduleType
        {
            get { return m_stScheduleType; }
            set { m_stScheduleType = value; }
        }

        public bool HasBatching
        {
            get { return m_bHasBatching; }
            set { m_bHasBatching = value; }
        }

        public bool HasLinealOptimization
        {
            get { return m_bHasLinealOptimization; }
            set { m_bHasLinealOptimization = value; }
        }

        public int Sequence
        {
            get { return m_iSequence; }
            set { m_iSequence = value; }
        }

        /// <summary>
        /// Returns Name, so converting a new instance to a string yields an empty string rather
        /// than the type name.
        /// </summary>
        public override string ToString()
        {
            return m_sName;
        }

        public string BinningAssembly
        {
            get { return m_sBinningAssembly; }
            set { m_sBinningAssembly = value; }
        }

        public string BinningClass
        {
            get { return m_sBinningClass; }
            set { m_sBinningClass = value; }
        }

        public int DefaultViewID
        {
            get { return m_iDefaultViewID; }
            set { m_iDefaultViewID = value; }
        }

        public bool Invisible
        {
            get { return m_bInvisible; }
            set { m_bInvisible = value; }
        }
    }


    /// <summary>
    /// Pairs a list of LinkToReport entries with one ScheduleLinkType, which defaults to Label. The
    /// list is created empty, but the setter also accepts null.
    /// </summary>
    public class LinkToReportListGroup
    {
        List<LinkToReport> mLinkToReportList;

        public LinkToReportListGroup()
        {
            mLinkToReportList = new List<LinkToReport>();
        }

        private ScheduleLinkType mScheduleLinkType = ScheduleLinkType.Label;
        public List<LinkToReport> LinkToReportList
        {
            get { return mLinkToReportList; }
            set { mLinkToReportList = value; }
        }

        public ScheduleLinkType ScheduleLinkType
        {
            set { mScheduleLinkType = value; }
            get { return mScheduleLinkType; }
        }
    }

    /// <summary>
    /// Describes one link from a from item to a to item within a schedule, with a name and a link
    /// type for each end. Names default to empty strings, both link types to Label, and ViceVersa
    /// to false.
    /// </summary>
    public class LinkToReport
    {
        private int m_iID;
        private int m_iFromItemID;
        private int m_iToItemID;
        private int m_iScheduleID;
        private string msFromName = string.Empty;
        private string msToName = string.Empty;
        private bool mbViceVersa;
        private ScheduleLinkType mFromScheduleLinkType = ScheduleLinkType.Label;
        private ScheduleLinkType mToScheduleLinkType = ScheduleLinkType.Label;

        public bool ViceVersa
        {
            get { return mbViceVersa; }
            set { mbViceVersa = value; }
        }

        public ScheduleLinkType FromScheduleLinkType
        {
            get { return mFromScheduleLinkType; }
            set { mFromScheduleLinkType = value; }
        }

        public ScheduleLinkType ToScheduleLinkType
        {
            get { return mToScheduleLinkType; }
            set { mToScheduleLinkType = value; }
        }

        public int FromItemID
        {
            get { return m_iFromItemID; }
            set { m_iFromItemID = value; }
        }

        public int ToItemID
        {
            get { return m_iToItemID; }
            set { m_iToItemID = value; }
        }

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public string FromName
        {
            get { return msFromName; }
            set { msFromName = value; }
        }

        public string ToName
        {
            get { return msToName; }
            set { msToName = value; }
        }

        public int ScheduleID
        {
            get { return m_iScheduleID; }
            set { m_iScheduleID = value; }
        }
    }

    /// <summary>
    /// Child schedule entry held by ParentMasterScheduleChildList. It relies on BaseSerialization
    /// for its simple properties, but it writes into a caller-supplied XmlWriter instead of
    /// returning a string. It carries an optional Batch as a nested batchobj element.
    /// </summary>
    public class MasterSchedule : ZALDETIA.CommonLibrary.BaseSerialization
    {

        private int m_ItemCount;
        private List<LinkToReport> m_LinkToReportLists;
        private List<int> m_ParentMasterScheduleID;
        private string m_gGroupingAssemblyInstruction;
        private int m_iScheduleID;
        private string m_sName;
        private int m_iLeadTime;
        private bool m_LeadTimeSetByWorkCenter;
        private List<Schedule> m_oSchedules;
        private string m_sBatchingAssembly;
        private string m_sBatchingClass;
        private ScheduleTypes m_stScheduleType;
        private bool m_bHasBatching;
        private int m_iSequence;
        private string m_sBinningAssembly;
        private string m_sBinningClass;
        private int m_iBinsPerCart;
        private int m_iDefaultViewID;
        private bool m_bHasLinealOptimization;
        private bool m_bWOSort;
        private bool m_bInvisible;
        private bool m_bReleaseLocked;
        private bool m_AvailableUsers;
        private ToUser.ItemsToUserList m_Users;
        private Batch m_oBatchObj;
        private AssemblySequencesList m_AssemblySequencesObj;
        private string m_sSecuritySetting;

        /// <summary>
        /// ItemCount, BatchObj, AssemblySequencesObj, LinkToReportLists, Users,
        /// ParentMasterScheduleID and Schedules all carry Serialization(false). Of these, only
        /// BatchObj is written and read again by this class.
        /// </summary>
        [ZALDETIA.CommonLibrary.Serialization(false)]
        public int ItemCount
        {
            get { return m_ItemCount; }
            set { m_ItemCount = value; }
        }
        [ZALDETIA.CommonLibrary.Serialization(false)]
        public Batch BatchObj
        {
            get { return m_oBatchObj; }
            set { m_oBatchObj = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public AssemblySequencesList AssemblySequencesObj
        {
            get { return m_AssemblySequencesObj; }
            set { m_AssemblySequencesObj = value; }
        }

        /// <summary>
        /// Same enum hook as in ParentMasterSchedule: only ScheduleTypes properties are set, from
        /// the integer text in Value.
        /// </summary>
        protected override void OnEventLoadSerialization(object Object, Type ClassName, string PropertyType, string PropertyName, ZALDETIA.CommonLibrary.SerializationType eSerializationType, string Value)
        {
            switch (eSerializationType)
            {
                case CommonLibrary.SerializationType.Enum:
                    {
                        switch (PropertyType)
                        {
                            case "ZALDETIA.SchedulerNET.ScheduleTypes":
                                ClassName.GetProperty(PropertyName).SetValue(Object, (ScheduleTypes)Convert.ToInt32(Value), null);
                                break;
                        }
                        break;
                    }
            }
        }

        /// <summary>
        /// Reads the simple properties through the inherited four-argument LoadSerialization and
        /// then, if that succeeds, looks for batchobj elements. Each match replaces BatchObj with a
        /// new Batch loaded from that element's OuterXml, so the last match wins. With no match,
        /// BatchObj keeps its previous value, which is null for a new instance.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            if (LoadSerialization(sXml, this.GetType(), this, oProperties))
            {
                //load batch object
                XmlDocument oXmlDoc = new XmlDocument();
                XmlNode oBatchXml = null;
                oXmlDoc.LoadXml(sXml);
                // The path begins at masterschedule, which is the root element when
                // ParentMasterScheduleChildList hands over a single element's OuterXml.
                XmlNodeList oChildNodeList = oXmlDoc.SelectNodes("//masterschedule/batchobj");
                for (int i = 0; i < oChildNodeList.Count; i++)
                {
                    oBatchXml = oChildNodeList[i];
                    BatchObj = new Batch();
                    BatchObj.LoadSerialization(oBatchXml.OuterXml);
                }

                oChildNodeList = null;
                oXmlDoc = null;
            }
        }

        /// <summary>
        /// Appends a masterschedule element to a writer owned by the caller and neither flushes nor
        /// closes it. Unlike the other serializers here, it writes no Version attribute. The batch
        /// text is inserted raw inside a batchobj wrapper, matching the path LoadSerialization
        /// queries.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("masterschedule");
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, oProperties);
            if (BatchObj != null)
            {
                oXmlTextWriter.WriteStartElement("batchobj");
                oXmlTextWriter.WriteRaw(BatchObj.GetSerialization());
                oXmlTextWriter.WriteEndElement();
            }
            oXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Defaults are the Assembly schedule type, a BinsPerCart of -1, empty ID and link lists,
        /// and an empty security setting. Schedules is explicitly null, and Users, BatchObj and
        /// AssemblySequencesObj are left null, so callers must check them before use.
        /// </summary>
        public MasterSchedule()
        {
            m_ParentMasterScheduleID = new List<int>();
            m_gGroupingAssemblyInstruction = "";
            m_iScheduleID = 0;
            m_iDefaultViewID = 0;
            m_sName = "";
            m_iLeadTime = 0;
            m_stScheduleType = ScheduleTypes.Assembly;
            m_bHasBatching = false;
            m_iSequence = 0;
            m_bHasLinealOptimization = false;
            m_bWOSort = false;
            m_oSchedules = null;
            m_bInvisible = false;
            m_bReleaseLocked = false;
            m_AvailableUsers = false;
            this.m_LinkToReportLists = new List<LinkToReport>();
            m_iBinsPerCart = -1;
            this.ReleaseChildAssembliesByWorkOrder = false;
            this.IncludeUnscheduledItems = false;
            m_sSecuritySetting = string.Empty;
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public List<LinkToReport> LinkToReportLists
        {
            get { return m_LinkToReportLists; }
            set { this.m_LinkToReportLists = value; }
        }

        public bool AvailableUsers
        {
            get { return m_AvailableUsers; }
            set { m_AvailableUsers = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public ToUser.ItemsToUserList Users
        {
            get { return m_Users; }
            set { m_Users = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public List<int> ParentMasterScheduleID
        {
            get { return m_ParentMasterScheduleID; }
            set { m_ParentMasterScheduleID = value; }
        }

        public string GroupingAssemblyInstruction
        {
            get { return m_gGroupingAssemblyInstruction; }
            set { m_gGroupingAssemblyInstruction = value; }
        }

        public bool ApplyWOSort
        {
            get { return m_bWOSort; }
            set { m_bWOSort = value; }
        }

        public int ScheduleID
        {
            get { return m_iScheduleID; }
            set { m_iScheduleID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public int LeadTime
        {
            get { return m_iLeadTime; }
            set { m_iLeadTime = value; }
        }

        public bool LeadTimeSetInWorkcenters
        {
            get { return m_LeadTimeSetByWorkCenter; }
            set { m_LeadTimeSetByWorkCenter = value; }
        }

        [ZALDETIA.CommonLibrary.Serialization(false)]
        public List<Schedule> Schedules
        {
            get { return m_oSchedules; }
            set { m_oSchedules = value; }
        }

        public string BatchingAssembly
        {
            get { return m_sBatchingAssembly; }
            set { m_sBatchingAssembly = value; }
        }

        public string BatchingClass
        {
            get { return m_sBatchingClass; }
            set { m_sBatchingClass = value; }
        }

        public ScheduleTypes ScheduleType
        {
            get { return m_stScheduleType; }
            set { m_stScheduleType = value; }
        }

        public bool HasBatching
        {
            get { return m_bHasBatching; }
            set { m_bHasBatching = value; }
        }

        public bool HasLinealOptimization
        {
            get { return m_bHasLinealOptimization; }
            set { m_bHasLinealOptimization = value; }
        }

        public bool Invisible
        {
            get { return m_bInvisible; }
            set { m_bInvisible = value; }
        }

        public bool ReleaseLocked
        {
            get { return m_bReleaseLocked; }
            set { m_bReleaseLocked = value; }
        }

        public int Sequence
        {
            get { return m_iSequence; }
            set { m_iSequence = value; }
        }

        public override string ToString()
        {
            return m_sName;
        }

        public string BinningAssembly
        {
            get { return m_sBinningAssembly; }
            set { m_sBinningAssembly = value; }
        }

        public string BinningClass
        {
            get { return m_sBinningClass; }
            set { m_sBinningClass = value; }
        }

        public int BinsPerCart
        {
            get { return m_iBinsPerCart; }
            set { m_iBinsPerCart = value; }
        }

        public int DefaultViewID
        {
            get { return m_iDefaultViewID; }
            set { m_iDefaultViewID = value; }
        }

        /// <summary>
        /// Auto-property with no named backing field; the constructor sets it and
        /// IncludeUnscheduledItems to false explicitly.
        /// </summary>
        public bool ReleaseChildAssembliesByWorkOrder
        {
            get;
            set;
        }

        public bool IncludeUnscheduledItems
        {
            get;
            set;
        }

        public string SecuritySettings
        {
            get { return m_sSecuritySetting; }
            set { m_sSecuritySetting = value; }
        }
    }



    /// <summary>
    /// List of MasterSchedule that borrows a BaseSerialization instance for the property pass,
    /// because it derives from List rather than from BaseSerialization. The instance is created at
    /// the start of each load or save and set back to null at the end, so none is kept between
    /// calls.
    /// </summary>
    public class ParentMasterScheduleChildList : List<MasterSchedule>
    {
        ZALDETIA.CommonLibrary.BaseSerialization m_BaseSerialization;

        /// <summary>
        /// Rebuilds entries from XML written by GetSerialization. Loaded schedules are appended
        /// with Add and existing entries are not cleared, so loading the same XML twice leaves each
        /// schedule in the list twice.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            if (m_BaseSerialization == null)
            {
                m_BaseSerialization = new ZALDETIA.CommonLibrary.BaseSerialization();
            }

            PropertyInfo[] oProperties = this.GetType().GetProperties();
            if (m_BaseSerialization.LoadSerialization(sXML, this.GetType(), this, oProperties))
            {
                XmlDocument oXmlDocument = new XmlDocument();
                oXmlDocument.LoadXml(sXML);
                // The path mirrors the nesting written by GetSerialization: root, then the
                // masterschedules wrapper, then one masterschedule per entry. Each entry is loaded
                // from its OuterXml and added in document order.
                XmlNodeList oMasterScheduleChildList = oXmlDocument.SelectNodes("//parentmasterschedulechildlist/masterschedules/masterschedule");
                for (int i = 0; i < oMasterScheduleChildList.Count; i++)
                {
                    XmlNode node = oMasterScheduleChildList[i];
                    MasterSchedule oMasterSchedule = new MasterSchedule();
                    oMasterSchedule.LoadSerialization(node.OuterXml);
                    base.Add(oMasterSchedule);
                }
                oMasterScheduleChildList = null;
                oXmlDocument = null;
            }
            m_BaseSerialization = null;
        }

        /// <summary>
        /// Writes the list as a standalone XML string: a root with a Version attribute, the base
        /// property output, and then a masterschedules wrapper. Each MasterSchedule writes itself
        /// into that wrapper through the same writer, in list order. An empty list still produces
        /// the empty wrapper element.
        /// </summary>
        public string GetSerialization()
        {
            if (m_BaseSerialization == null)
            {
                m_BaseSerialization = new ZALDETIA.CommonLibrary.BaseSerialization();
            }

            StringBuilder objXmlStringBuilder = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(objXmlStringBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            oXmlTextWriter.WriteStartElement("parentmasterschedulechildlist");
            oXmlTextWriter.WriteAttributeString("Version", m_BaseSerialization.Version.ToString());
            PropertyInfo[] oProperties = this.GetType().GetProperties();
            m_BaseSerialization.GetSerialization(oXmlTextWriter, this.GetType(), this, oProperties);
            oXmlTextWriter.WriteStartElement("masterschedules");
            foreach (MasterSchedule oMasterSchedule in this)
            {
                oMasterSchedule.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();
            // The first WriteEndElement closes masterschedules and the second closes the root,
            // giving the nesting that LoadSerialization's XPath expects.
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();
            m_BaseSerialization = null;
            return objXmlStringBuilder.ToString();
        }

    }

    /// <summary>
    /// Plain data holder for one scheduled line item, with no serialization or logic of its own.
    /// </summary>
    public class ScheduleItem
    {
        /// <summary>
        /// unique id of object or line item row id
        /// </summary>
        private Guid m_gLineItemID;
        /// <summary>
        /// wo id
        /// </summary>
        private int m_iWorkOrderID;
        /// <summary>
        /// wo number
        /// </summary>
        private string m_sWONumber;
        /// <summary>
        /// status of a line item object
        /// </summary>
        private ScheduleStatus m_eStatus;
        /// <summary>
        /// completion date
        /// </summary>
        private DateTime m_dtCompletionDate;
        /// <summary>
        /// batch id
        /// </summary>
        private int m_iBatchID;
        /// <summary>
        /// batch name
        /// </summary>
        private string m_sBatch;
        /// <summary>
        /// used to determine if the LineItem does not have available inventory for assembly, assembly is pulling from stock.
        /// </summary>
        private bool m_bPullFromStock;
        /// <summary>
        /// constructor
        /// </summary>
        public ScheduleItem()
        {
            // LineItemID remains Guid.Empty, the IDs stay 0, CompletionDate stays
            // DateTime.MinValue and Status stays the zero value of ScheduleStatus until assigned.
            m_sWONumber = "";
            m_sBatch = "";
            m_bPullFromStock = false;
        }

        /// <summary>
        /// unique id of object or line item row id
        /// </summary>
        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
        }

        /// <summary>
        /// wo id
        /// </summary>
        public int WorkOrderID
        {
            get { return m_iWorkOrderID; }
            set { m_iWorkOrderID = value; }
        }

        /// <summary>
        /// wo number
        /// </summary>
        public string WorkOrderNumber
        {
            get { return m_sWONumber; }
            set { m_sWONumber = value; }
        }

        /// <summary>
        /// status of a line item object
        /// </summary>
        public ScheduleStatus Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }

        /// <summary>
        /// completion date
        /// </summary>
        public DateTime CompletionDate
        {
            get { return m_dtCompletionDate; }
            set { m_dtCompletionDate = value; }
        }

        /// <summary>
        /// batch id
        /// </summary>
        public int BatchID
        {
            get { return m_iBatchID; }
            set { m_iBatchID = value; }
        }

        /// <summary>
        /// batch name
        /// </summary>
        public string Batch
        {
            get { return m_sBatch; }
            set { m_sBatch = value; }
        }

        /// <summary>
        /// used to determine if the LineItem does not have available inventory for assembly, assembly is pulling from stock.
        /// </summary>
        public bool PullFromStock
        {
            get { return m_bPullFromStock; }
            set { m_bPullFromStock = value; }
        }
    }
}
