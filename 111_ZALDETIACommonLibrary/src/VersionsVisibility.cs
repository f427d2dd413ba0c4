using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Object that represents one rule for which versions are visible to which clients.
    /// </summary>
    /// <remarks>
    /// This object is used client-side and so is heavily tied into the web custom controls.
    /// Therefore, for changes made here that effect those controls can be found by searching
    /// for 10/01/2013.
    /// </remarks>
    public class VersionFilterRule : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the stream and checked on load; any change to the field order below
        /// needs a new value here.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region Standard Properties
        /// <summary>
        /// Identifying rule ID for this rule
        /// </summary>
        public int RuleID { get; set; }

        /// <summary>
        /// Brand ID this rule is specific to
        /// </summary>
        public int BrandID { get; set; }

        /// <summary>
        /// Version of the brand this rule is specific to
        /// </summary>
        public int BrandVersion { get; set; }

        /// <summary>
        /// True if this version is visible to all clients.  
        /// </summary>
        /// <remarks>
        /// In this case the ClientIDs will actually be the pristine version IDs anyway
        /// </remarks>
        public bool AllClients { get; set; }

        /// <summary>
        /// Gets or sets the date when the version becomes visible
        /// </summary>
        public DateTime StartDate { get; set; }

        /// <summary>
        /// Gets or sets the date when the version turns invisibile
        /// </summary>
        public DateTime EndDate { get; set; }
        #endregion

        #region Collections
        /// <summary>
        /// Gets or sets the list of client IDs for whom the version is visible
        /// </summary>
        public List<Guid> ClientIds { get; set; }

        /// <summary>
        /// Gets or sets the list of client groupings for which a version is visible
        /// </summary>
        public List<Guid> ClientGroupingIds { get; set; }
        #endregion


        #region Added 10/01/2013
        /// <summary>
        /// Holds the ID of the version for which this rule is valid/applies
        /// </summary>
        public Guid VersionID { get; set; }

        /// <summary>
        /// Hold catalog, banner, or promo
        /// </summary>
        public VersionType RuleType { get; set; }
        #endregion

        #region Constructors and Clearing
        /// <summary>
        /// Parameterless constructor for use by serialization.
        /// </summary>
        public VersionFilterRule()
        {
            // Clear sets every default, including fresh lists, so the copy constructor can
            // AddRange into them.
            this.Clear();
        }

        /// <summary>
        /// Creator that copies an existing object
        /// </summary>
        /// <param name="copyRule">VersionFilterRule object to be copied</param>
        public VersionFilterRule(VersionFilterRule copyRule) : this()
        {
            this.RuleID = copyRule.RuleID;
            this.BrandID = copyRule.BrandID;
            this.BrandVersion = copyRule.BrandVersion;
            this.AllClients = copyRule.AllClients;
            this.StartDate = copyRule.StartDate;
            this.EndDate = copyRule.EndDate;
            this.ClientIds.AddRange(copyRule.ClientIds);
            this.ClientGroupingIds.AddRange(copyRule.ClientGroupingIds);

            #region Added 10/01/2013
            this.VersionID = copyRule.VersionID;
            this.RuleType = copyRule.RuleType;
            #endregion
        }        

        /// <summary>
        /// Clears the object data and resets to blanks
        /// </summary>
        public void Clear()
        {
            this.RuleID = -1;
            this.BrandID = -1;
            // int.MinValue marks no brand version.
            this.BrandVersion = int.MinValue;
            this.AllClients = false;
            this.ClientIds = new List<Guid>();
            this.ClientGroupingIds = new List<Guid>();
            // Both bounds are derived from StartDate's current value; on construction that is
            // default(DateTime). The result gives a range that spans the smalldatetime limits.
            this.StartDate = DateTimeExtensions.MinValueForSmallDateTime(this.StartDate);
            this.EndDate = DateTimeExtensions.MaxValueForSmallDateTime(this.StartDate);

            #region Added 10/01/2013
            this.VersionID = Guid.Empty;
            this.RuleType = VersionType.Catalog;
            #endregion
        }

        #endregion

        #region Serialization
        /// <summary>
        /// The field order here must match LoadBinarySerialization exactly; the version short comes
        /// first.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(VersionFilterRule.m_iBinarySerializeVersion);
            //---------------------------------
            writer.WriteOptimized(this.RuleID);
            writer.WriteOptimized(this.BrandID);
            writer.WriteOptimized(this.BrandVersion);
            writer.Write(this.StartDate);
            writer.Write(this.EndDate);
            writer.Write(this.AllClients);
            // The ID lists are nested as byte arrays, and the loader reads them back with
            // ReadByteArray.
            writer.Write(BaseSerializationHelper.GetBinarySerialization(this.ClientIds));
            writer.Write(BaseSerializationHelper.GetBinarySerialization(this.ClientGroupingIds));

            #region Added 10/01/2013
            writer.Write(this.VersionID);
            writer.WriteOptimized((int)this.RuleType);
            #endregion

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// A stream written under any other version throws rather than being misread.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != VersionFilterRule.m_iBinarySerializeVersion) 
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));

            this.RuleID = reader.ReadOptimizedInt32();
            this.BrandID = reader.ReadOptimizedInt32();
            this.BrandVersion = reader.ReadOptimizedInt32();
            this.StartDate = reader.ReadDateTime();
            this.EndDate = reader.ReadDateTime();
            this.AllClients = reader.ReadBoolean();
            this.ClientIds = BaseSerializationHelper.LoadBinarySerialization(reader.ReadByteArray());
            this.ClientGroupingIds = BaseSerializationHelper.LoadBinarySerialization(reader.ReadByteArray());

            #region Added 10/01/2013
            this.VersionID = reader.ReadGuid();
            // The enum is stored as its int value, so renumbering VersionType members changes the
            // meaning of stored data.
            this.RuleType = (VersionType)reader.ReadOptimizedInt32();
            #endregion

            // The reader is closed only when this object owns it; when a parent list is reading,
            // the parent keeps reading afterwards.
            if (!CalledFromParent) { reader.Close();}
        }
        #endregion
    }

    /// <summary>
    /// Encapsulates a list of VersionFilterRule objects
    /// </summary>
    public class VersionFilterRuleList : WELLERIABinarySerializationList<VersionFilterRule>
    {
        private const short m_iBinarySerializeVersion = 1;

        public VersionFilterRuleList() : base() { }
        public VersionFilterRuleList(int capacity) : base(capacity) { }
        public VersionFilterRuleList(IEnumerable<VersionFilterRule> collection) : base(collection) { }

        protected override short BinarySerializeVersion
        {
            get { return VersionFilterRuleList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(VersionFilterRule); }
        }
    }

    /// <summary>
    /// This is more of a shell object in that much of the information for a rule is
    /// transient _if at all_ over the wire.  Since Admin _rarely_ looks at information
    /// about the rules, we defer loading everything till it is actually used.
    /// </summary>
    public class VersionFilterRuleForAdmin : WELLERIABinarySerialization
    {
        /// <summary>
        /// Protected so the store-view subclass writes the same version number; a format change
        /// there needs its own handling.
        /// </summary>
        protected const short m_iBinarySerializeVersion = 1;

            /// <summary>
            /// Start and end dates keep default(DateTime), unlike VersionFilterRule, which sets
            /// smalldatetime bounds.
            /// </summary>
            public VersionFilterRuleForAdmin()
        {
            this.RuleID = -1;
            this.BrandVersion = Int32.MinValue;
        this.ConditionDescription = String.Empty;
            this.ClientHierarchyID = -1;
            this.AllClients = false;

            #region Added 10/01/2013
            this.RuleType = VersionType.Catalog;
            #endregion
        }

        #region Standard Properties
        /// <summary>
        /// Identifying rule ID for this rule
        /// </summary>
        public int RuleID { get; set; }

        /// <summary>
        /// Brand version information
        /// </summary>
        public int BrandVersion { get; set; }

        /// <summary>
        /// Text text description of the criteria
        /// </summary>
        public string ConditionDescription { get; set; }

        /// <summary>
        /// Top most hierarchy item
        /// </summary>
        public int ClientHierarchyID { get; set; }

        /// <summary>
        /// True if this version is visible to all clients.  
        /// </summary>
        public bool AllClients { get; set; }

        /// <summary>
        /// Gets or sets the date when the version becomes visible
        /// </summary>
        public DateTime StartDate { get; set; }

        /// <summary>
        /// Gets or sets the date when the version turns invisible
        /// </summary>
        public DateTime EndDate { get; set; }

        #region Added 10/01/2013
        /// <summary>
        /// Hold catalog, banner, or promo
        /// </summary>
        public VersionType RuleType { get; set; }
        #endregion

        #endregion

        #region Serialization
        /// <summary>
        /// The order is RuleID, BrandVersion, description, hierarchy, AllClients, then dates.
        /// LoadBinarySerialization must read in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(VersionFilterRuleForAdmin.m_iBinarySerializeVersion);
            //---------------------------------
            writer.WriteOptimized(this.RuleID);
            writer.WriteOptimized(this.BrandVersion);
            writer.Write(this.ConditionDescription);
            writer.WriteOptimized(this.ClientHierarchyID);
            writer.Write(this.AllClients);
            writer.Write(this.StartDate);
            writer.Write(this.EndDate);

            #region Added 10/01/2013
            writer.WriteOptimized((int)this.RuleType);
            #endregion

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// A version mismatch throws. The reader is closed only when this object is not called from
        /// a parent.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != VersionFilterRuleForAdmin.m_iBinarySerializeVersion) 
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));

            this.RuleID = reader.ReadOptimizedInt32();
            this.BrandVersion = reader.ReadOptimizedInt32();
            this.ConditionDescription = reader.ReadString();
            this.ClientHierarchyID = reader.ReadOptimizedInt32();
            this.AllClients = reader.ReadBoolean();
            this.StartDate = reader.ReadDateTime();
            this.EndDate = reader.ReadDateTime();

            #region Added 10/01/2013
            this.RuleType = (VersionType)reader.ReadOptimizedInt32();
            #endregion

            if (!CalledFromParent) { reader.Close();}
        }
        #endregion
    }

    /// <summary>
    /// Encapsulates a list of VersionFilterRuleForAdmin objects
    /// </summary>
    public class VersionFilterRuleForAdminList : WELLERIABinarySerializationList<VersionFilterRuleForAdmin>
    {
        private const short m_iBinarySerializeVersion = 1;

        public VersionFilterRuleForAdminList() : base() { }
        public VersionFilterRuleForAdminList(int capacity) : base(capacity) { }
        public VersionFilterRuleForAdminList(IEnumerable<VersionFilterRuleForAdmin> collection) : base(collection) { }

        protected override short BinarySerializeVersion
        {
            get { return VersionFilterRuleForAdminList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(VersionFilterRuleForAdmin); }
        }
    }

    /// <summary>
    /// Rule information for the admin view, extended with the brand it belongs to.
    /// </summary>
    public class VersionFilterRuleForStoreView : VersionFilterRuleForAdmin
    {
        public VersionFilterRuleForStoreView()
        {
        }

        public int BrandID { get; set; }
        public string BrandName { get; set; }

        /// <summary>
        /// This replaces the base layout completely rather than extending it: BrandID and BrandName
        /// come after the dates, then RuleType. It shares the same version number, so base and
        /// subclass streams cannot be told apart by version.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(VersionFilterRuleForStoreView.m_iBinarySerializeVersion);
            //---------------------------------
            writer.WriteOptimized(this.RuleID);
            writer.WriteOptimized(this.BrandVersion);
            writer.Write(this.ConditionDescription);
            writer.WriteOptimized(this.ClientHierarchyID);
            writer.Write(this.AllClients);
            writer.Write(this.StartDate);
            writer.Write(this.EndDate);
            writer.WriteOptimized(this.BrandID);
            writer.Write(this.BrandName);
            writer.WriteOptimized((int)this.RuleType);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the fields in exactly the order GetBinarySerialization writes them; a base-class
        /// stream read here would misread the trailing fields.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != VersionFilterRuleForStoreView.m_iBinarySerializeVersion) 
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));

            this.RuleID = reader.ReadOptimizedInt32();
            this.BrandVersion = reader.ReadOptimizedInt32();
            this.ConditionDescription = reader.ReadString();
            this.ClientHierarchyID = reader.ReadOptimizedInt32();
            this.AllClients = reader.ReadBoolean();
            this.StartDate = reader.ReadDateTime();
            this.EndDate = reader.ReadDateTime();
            this.BrandID = reader.ReadOptimizedInt32();
            this.BrandName = reader.ReadString();
            this.RuleType = (VersionType)reader.ReadOptimizedInt32();

            if (!CalledFromParent) { reader.Close(); }
        }
    }

    /// <summary>
    /// Encapsulates a list of VersionFilterRuleForStoreView objects
    /// </summary>
    public class VersionFilterRuleForStoreViewList : WELLERIABinarySerializationList<VersionFilterRuleForStoreView>
    {
        private const short m_iBinarySerializeVersion = 1;

        public VersionFilterRuleForStoreViewList() : base() { }
        public VersionFilterRuleForStoreViewList(int capacity) : base(capacity) { }
        public VersionFilterRuleForStoreViewList(IEnumerable<VersionFilterRuleForStoreView> collection) : base(collection) { }

        protected override short BinarySerializeVersion
        {
            get { return VersionFilterRuleForStoreViewList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(VersionFilterRuleForStoreView); }
        }
    }
}
