/*
 * Records one change to a client grouping and converts it to and from three forms. GetXml and
 * LoadXml write and read a CustomGroupChangeLog document whose element names come from the
 * constants below, plus a summary line computed from the action-type flags. GetSerialization and
 * LoadSerialization use a second, flatter XML layout rooted at ClientGroupingChangeLog. The binary
 * overrides write every property in a fixed order behind a version number. Details turns the same
 * state into multi-line text and caches it, and the binary path stores that cached text, so a
 * loaded record returns it unchanged. The nested store, hierarchy and user objects produce their
 * own output, and this class decides where that output goes.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Each of the three formats writes a different subset of the properties. Only the binary form
    /// carries every one of them, including ChangedAction and the cached Details text.
    /// </summary>
    public class ClientGroupingChangeLog : WELLERIABinarySerialization
    {
        #region Constants for Xml

        // Constants for Xml
        // WARNING: Changing these constants will break any logs already saved in the db, or any products using them, and will generally be very hard to resolve
        // The case should never be changed
        const string m_sCustomGroupChangeLog = "CustomGroupChangeLog";

        /// <summary>
        /// Used only by GetSerialization and LoadSerialization; the GetXml document has no
        /// timestamp.
        /// </summary>
        const string m_sChangeDateTime = "ChangeDateTime";
        const string m_sGroupName = "GroupName";
        const string m_sPreviousGroupName = "PreviousGroupName";
        const string m_sAddedStores = "AddedStores";
        const string m_sDeletedStores = "DeletedStores";
        const string m_sAddedHierarchies = "AddedHierarchies";
        const string m_sDeletedHierarchies = "DeletedHierarchies";
        const string m_sSummary = "Summary";
        const string m_sChangedAction = "ChangedAction";
        const string m_sUser = "User";
        const string m_sExcludeVendorExport = "ExcludeVendorExport";
        /// <summary>
        /// In GetXml, the new and old version are two attributes on one ChangedVersion element.
        /// GetSerialization reuses the NewVersion and OldVersion names as separate child elements,
        /// so the two layouts cannot be read by each other's loader.
        /// </summary>
        const string m_sChangeVersionDetails = "ChangedVersion";
        const string m_sNewVersion = "NewVersion";
        const string m_sOldVersion = "OldVersion";
        /// <summary>
        /// The same split applies to the type pair: attributes on ChangedType in GetXml, standalone
        /// NewType and OldType elements in GetSerialization.
        /// </summary>
        const string m_sChangeTypeDetails = "ChangedType";
        const string m_sNewType = "NewType";
        const string m_sOldType = "OldType";
        /// <summary>
        /// DeletedGroup and AddedGroup hold the GroupDeleted and GroupAddedBack texts in the GetXml
        /// form. GetSerialization writes those two properties under their own property names
        /// instead.
        /// </summary>
        const string m_sDeletedGroup = "DeletedGroup";
        const string m_sAddedGroup = "AddedGroup";
        #endregion

        #region Constants for Binary Serialization
        /// <summary>
        /// GetBinarySerialization writes this first and LoadBinarySerialization compares it
        /// exactly. Any change to the order or types of the binary fields needs a new value here,
        /// and data carrying any other value is rejected on load.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Constructor
        /// <summary>
        /// Leaves every reference property null. GetSerialization, LoadSerialization and both
        /// binary methods use the four lists and User without null checks, so callers of those
        /// methods must assign them first.
        /// </summary>
        public ClientGroupingChangeLog()
        {
        }
        #endregion

        #region Properties

        public int ID { get; set; }
        public string GroupAddedBack { get; set; }
        public string GroupDeleted { get; set; }
        public DateTime ChangeDateTime { get; set; }
        public Guid GroupID { get; set; }
        public string GroupName { get; set; }
        public string PreviousGroupName { get; set; }
        public string OldType { get; set; }
        public string NewType { get; set; }
        public string OldVersion { get; set; }
        public string NewVersion { get; set; }
        /// <summary>
        /// Carried only by the binary form, stored as its integer value.
        /// </summary>
        public ChangeActionBy ChangedAction { get; set; }
        public ClientGroupingChangeStoreDetailsList AddedStores { get; set; }
        public ClientGroupingChangeStoreDetailsList DeletedStores { get; set; }
        public ClientGroupingChangeHierarchyDetailsList AddedHierarchyDetails { get; set; }
        public ClientGroupingChangeHierarchyDetailsList DeletedHierarchyDetails { get; set; }
        public ClientGroupingChangeUserDetails User { get; set; }
        /// <summary>
        /// GetXml tests this bit by bit, so one entry can record several actions. Each set bit adds
        /// a phrase to the summary, and some bits also add an element.
        /// </summary>
        public ClientGroupingChangeActionType ClientGroupChangeActionType { get; set; }
        public ExcludeFromVendorExportChangedType ExcludeFromVendorExportChangedType { get; set; }

        /// <summary>
        /// A "human-readable" summary of the changes represented in this record
        /// </summary>
        public string Summary { get; set; }

        /// <summary>
        /// Cache for Details. An empty string means "not built yet", so a record whose details come
        /// out empty is rebuilt on every read. LoadBinarySerialization fills this field directly
        /// with the stored text.
        /// </summary>
        string m_Details = string.Empty;
        /// <summary>
        /// "Human readable" description of the changes, built on first access
        /// </summary>
        public string Details
        {
            get {
                // The text is built only once. Property changes made after the first read are not
                // reflected, because the cached text is returned for as long as it is non-empty.
                if (string.IsNullOrEmpty(m_Details))
                {
                    // Each section ends with a blank line. For example, PreviousGroupName "North"
                    // with added stores named "S1" and "S2" gives "North", a blank line, "Stores
                    // Added:", "S1", "S2", and a final blank line.
                    StringBuilder sb = new StringBuilder();
                    if (!string.IsNullOrEmpty(PreviousGroupName))
                    {
                        // The previous name is written on its own, with no label in front of it.
                        sb.Append(PreviousGroupName);
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    // The version and type sections appear only when both sides of the pair are
                    // non-empty; a single side adds nothing.
                    if (!string.IsNullOrEmpty(OldVersion) && !string.IsNullOrEmpty(NewVersion))
                    {
                        sb.Append(string.Format("New Group Version: {0}{1}Old Group Version: {2}",NewVersion,Environment.NewLine,OldVersion));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (!string.IsNullOrEmpty(NewType) && !string.IsNullOrEmpty(OldType))
                    {
                        sb.Append(string.Format("New Type: {0}{1}Old Type: {2}", NewType, Environment.NewLine, OldType));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    // The property has the same name as its enum type, so
                    // ExcludeFromVendorExportChangedType.FalseToTrue here resolves to the enum
                    // member. NoChange, and any value other than the two tested, adds no line.
                    if (ExcludeFromVendorExportChangedType.Equals(ExcludeFromVendorExportChangedType.FalseToTrue))
                    {
                        sb.Append("Include in Vendor Export is now True");
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (ExcludeFromVendorExportChangedType.Equals(ExcludeFromVendorExportChangedType.TrueToFalse))
                    {
                        sb.Append("Include in Vendor Export is now False");
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (!string.IsNullOrEmpty(GroupAddedBack))
                    {
                        sb.Append(string.Format("Group Added Back: {0}", GroupAddedBack));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (!string.IsNullOrEmpty(GroupDeleted))
                    {
                        sb.Append(string.Format("Group Deleted: {0}", GroupDeleted));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }
                    // The Count > 0 guards are required because Aggregate without a seed throws on
                    // an empty sequence. Aggregate joins the names with line breaks and adds none
                    // at the end; the two appends that follow supply them.
                    if (AddedStores != null && AddedStores.Count()>0)
                    {
                        sb.Append("Stores Added:");
                        sb.Append(Environment.NewLine);
                        sb.Append(AddedStores.Select(store=>store.StoreName).Aggregate((store1, store2) => store1 + Environment.NewLine + store2));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (DeletedStores != null && DeletedStores.Count > 0)
                    {
                        sb.Append("Stores Removed:");
                        sb.Append(Environment.NewLine);
                        sb.Append(DeletedStores.Select(store=>store.StoreName).Aggregate((store1, store2)=> store1 + Environment.NewLine + store2));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (AddedHierarchyDetails != null && AddedHierarchyDetails.Count > 0)
                    {
                        // Hierarchy entries are listed by their HierarchyName under the heading
                        // "Groups".
                        sb.Append(String.Format("Groups Added:"));
                        sb.Append(Environment.NewLine);
                        sb.Append(AddedHierarchyDetails.Select(hierarchy=>hierarchy.HierarchyName).Aggregate((store1, store2)=>store1 + Environment.NewLine + store2));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }

                    if (DeletedHierarchyDetails != null && DeletedHierarchyDetails.Count > 0)
                    {
                        sb.Append("Groups Removed:");
                        sb.Append(Environment.NewLine);
                        sb.Append(DeletedHierarchyDetails.Select(hierarchy=>hierarchy.HierarchyName).Aggregate((store1, store2)=> store1 + Environment.NewLine + store2));
                        sb.Append(Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }
                    m_Details = sb.ToString();
                }

                return m_Details;
            }
        }
        #endregion

        #region Xml methods

        /// <summary>
        /// Builds a fresh document on each call and returns XDocument.ToString, which is indented
        /// text. GroupName is always written, as an empty element when unset. Lists are written
        /// only when non-null and non-empty. The Summary property is ignored here, and a new
        /// summary is computed from the action flags.
        /// </summary>
        public string GetXml()
        {
            // Each flag appends ", phrase"; the leading separator is trimmed off when the Summary
            // element is written.
            StringBuilder sbSummary = new StringBuilder();
            XDocument logDoc = new XDocument(
                new XElement(m_sCustomGroupChangeLog, 
                    new XElement(m_sGroupName, string.IsNullOrEmpty(GroupName) ? string.Empty : GroupName)));

            if (!string.IsNullOrEmpty(PreviousGroupName))
            {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sPreviousGroupName, PreviousGroupName));
            }

            if (AddedStores != null && AddedStores.Count>0) 
            {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sAddedStores,
                    from store in AddedStores
                    select new XElement(store.GetXml())));
            }

            if (DeletedStores != null && DeletedStores.Count>0)
            {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sDeletedStores,
                    from store in DeletedStores
                    select new XElement(store.GetXml())));
            }

            if (AddedHierarchyDetails != null && AddedHierarchyDetails.Count>0)
            {
                // Hierarchy entries go under AddedHierarchies and DeletedHierarchies here, but
                // under AddedHierarchyDetails and DeletedHierarchyDetails in GetSerialization.
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sAddedHierarchies,
                    from heirarchy in AddedHierarchyDetails
                    select new XElement(heirarchy.GetXml())));
            }

            if (DeletedHierarchyDetails != null && DeletedHierarchyDetails.Count > 0)
            {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sDeletedHierarchies,
                    from heirarchy in DeletedHierarchyDetails
                    select new XElement(heirarchy.GetXml())));
            }

            // The summary phrase and the element are decided separately. The phrase is added
            // whenever the flag is set; the element is added only when GroupDeleted has text. The
            // AddedBackGroup block below follows the same rule.
            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.DeletedGroup) == ClientGroupingChangeActionType.DeletedGroup)
            {
                if (!string.IsNullOrEmpty(GroupDeleted)) {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sDeletedGroup, GroupDeleted));
                }
                sbSummary.Append(", Deleted Group");
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.AddedBackGroup) == ClientGroupingChangeActionType.AddedBackGroup)
            {
                if (!string.IsNullOrEmpty(GroupAddedBack)) {
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sAddedGroup, GroupAddedBack));
                }
                sbSummary.Append(", Added Back Group");
            }

            // These counts call Count() on the lists directly. Whenever a count flag is set, the
            // matching list must therefore be non-null, even though the element blocks above check
            // for null.
            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.AddedHierarchyNode) == ClientGroupingChangeActionType.AddedHierarchyNode)
            {
                sbSummary.Append(string.Format(", Added {0} Hierarchy Node(s)", AddedHierarchyDetails.Count()));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.DeletedHierarchyNode) == ClientGroupingChangeActionType.DeletedHierarchyNode)
            {
                sbSummary.Append(string.Format(", Deleted {0} Hierarchy Node(s)",DeletedHierarchyDetails.Count()));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.AddedStore) == ClientGroupingChangeActionType.AddedStore)
            {
                sbSummary.Append(string.Format(", Added {0} Store(s)", AddedStores.Count()));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.DeletedStore) == ClientGroupingChangeActionType.DeletedStore)
            {
                sbSummary.Append(string.Format(", Deleted {0} Store(s)", DeletedStores.Count()));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.RenamedGroup) == ClientGroupingChangeActionType.RenamedGroup)
            {
                sbSummary.Append(", Renamed Group");
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.ChangedGroupVersion) == ClientGroupingChangeActionType.ChangedGroupVersion)
            {
                sbSummary.Append(", Group Version Changed");
                // XAttribute rejects a null value, so NewVersion and OldVersion must both be set
                // whenever ChangedGroupVersion is flagged. The same holds for NewType and OldType
                // with ChangedGroupType.
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sChangeVersionDetails,
                    new XAttribute(m_sNewVersion, NewVersion),
                    new XAttribute(m_sOldVersion, OldVersion)));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.ChangedGroupType) == ClientGroupingChangeActionType.ChangedGroupType)
            {
                sbSummary.Append(", Group Type Changed");
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sChangeTypeDetails,
                    new XAttribute(m_sNewType,NewType),
                    new XAttribute(m_sOldType,OldType)));
            }

            if ((ClientGroupChangeActionType & ClientGroupingChangeActionType.ChangedExcludeFromVendor) == ClientGroupingChangeActionType.ChangedExcludeFromVendor)
            {
                sbSummary.Append(", Include in Vendor Export Changed");
                // The enum value is written as its text, and LoadXml reads it back with
                // Enum.Parse.
                logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sExcludeVendorExport,ExcludeFromVendorExportChangedType));
            }
            
            // Example: with AddedStore and RenamedGroup set and three added stores, the builder
            // holds ", Added 3 Store(s), Renamed Group" and the element gets "Added 3 Store(s),
            // Renamed Group". With no flags set, the Summary element is still written, but empty.
            logDoc.Element(m_sCustomGroupChangeLog).Add(new XElement(m_sSummary, sbSummary.ToString().TrimStart(',',' ')));

            if (User != null)
            {
                // The user's own XML is appended last, after Summary.
                logDoc.Element(m_sCustomGroupChangeLog).Add(User.GetXml());
            }
            
            return logDoc.ToString();
        }

        /// <summary>
        /// Fills properties from a GetXml document. Empty input, or a root other than
        /// CustomGroupChangeLog, returns with nothing changed; malformed text makes XDocument.Parse
        /// throw. Missing elements leave their properties as they were, except the vendor-export
        /// value, which is reset to NoChange. ID, GroupID, ChangeDateTime, ChangedAction and the
        /// action flags are never set here.
        /// </summary>
        public void LoadXml(string customGroupChangeLog)
        {
            if (string.IsNullOrEmpty(customGroupChangeLog)) return;

            XElement xElement = XDocument.Parse(customGroupChangeLog).Element(m_sCustomGroupChangeLog);
            if (xElement == null) return;

            if (xElement.Element(m_sExcludeVendorExport) !=null)
            {
                // Enum.Parse throws if the text is neither a member name nor a number.
                ExcludeFromVendorExportChangedType = (ExcludeFromVendorExportChangedType)Enum.Parse(typeof(ExcludeFromVendorExportChangedType), xElement.Element(m_sExcludeVendorExport).Value);
            }
            else
            {
                //For backwards compatability when importing old stuff
                ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.NoChange;
            }

            if (xElement.Element(m_sChangeVersionDetails) != null)
            {
                XElement versionElement = xElement.Element(m_sChangeVersionDetails);
                // The pair is taken only when both attributes are present, so an element carrying
                // one side alone is ignored. The type element below follows the same rule.
                if (versionElement.Attribute(m_sNewVersion)!= null && versionElement.Attribute(m_sOldVersion) !=null)
                {
                    NewVersion = versionElement.Attribute(m_sNewVersion).Value;
                    OldVersion = versionElement.Attribute(m_sOldVersion).Value;
                }
            }
            if (xElement.Element(m_sChangeTypeDetails) != null)
            {
                XElement typeElement = xElement.Element(m_sChangeTypeDetails);
                if (typeElement.Attribute(m_sNewType) != null && typeElement.Attribute(m_sOldType) != null)
                {
                    NewType = typeElement.Attribute(m_sNewType).Value;
                    OldType = typeElement.Attribute(m_sOldType).Value;
                }
            }

            if (xElement.Element(m_sGroupName) != null)
            {
                GroupName = xElement.Element(m_sGroupName).Value;
            }

            if (xElement.Element(m_sPreviousGroupName) != null)
            {
                PreviousGroupName = xElement.Element(m_sPreviousGroupName).Value;
            }

            if (xElement.Element(m_sDeletedGroup) != null)
            {
                GroupDeleted = xElement.Element(m_sDeletedGroup).Value;
            }

            if (xElement.Element(m_sAddedGroup) != null)
            {
                GroupAddedBack = xElement.Element(m_sAddedGroup).Value;
            }

            // Each list found in the XML replaces its property with a new list, so repeated loads
            // do not accumulate entries. One details instance acts as the loader for every child
            // element, and whatever its LoadXml returns is added.
            if (xElement.Element(m_sAddedStores) != null)
            {
                ClientGroupingChangeStoreDetails storeDetails = new ClientGroupingChangeStoreDetails();
                AddedStores = new ClientGroupingChangeStoreDetailsList();
                foreach (XElement store in xElement.Element(m_sAddedStores).Elements())
                {
                    AddedStores.Add(storeDetails.LoadXml(store));
                }
            }

            if (xElement.Element(m_sDeletedStores) != null)
            {
                ClientGroupingChangeStoreDetails storeDetails = new ClientGroupingChangeStoreDetails();
                DeletedStores = new ClientGroupingChangeStoreDetailsList();
                foreach (XElement store in xElement.Element(m_sDeletedStores).Elements())
                {
                    DeletedStores.Add(storeDetails.LoadXml(store));
                }
            }

            if (xElement.Element(m_sAddedHierarchies) != null)
            {
                ClientGroupingChangeHierarchyDetails hierarchyDetails = new ClientGroupingChangeHierarchyDetails();
                AddedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList();
                foreach (XElement heirarchy in xElement.Element(m_sAddedHierarchies).Elements())
                {
                    AddedHierarchyDetails.Add(hierarchyDetails.LoadXml(heirarchy));
                }
            }

            if (xElement.Element(m_sDeletedHierarchies) != null)
            {
                ClientGroupingChangeHierarchyDetails hierarchyDetails = new ClientGroupingChangeHierarchyDetails();
                DeletedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList();
                foreach (XElement heirarchy in xElement.Element(m_sDeletedHierarchies).Elements())
                {
                    DeletedHierarchyDetails.Add(hierarchyDetails.LoadXml(heirarchy));
                }
            }

            if (xElement.Element(m_sSummary) != null)
            {
                Summary = xElement.Element(m_sSummary).Value;
            }

            // User must already be assigned. Its LoadXml result is stored as the user name.
            if (xElement.Element(m_sUser) != null)
            {
                User.UserName = User.LoadXml(xElement.Element(m_sUser));
            }
        }

        #endregion

        #region Serialization

        /// <summary>
        /// Writes the second XML layout, rooted at ClientGroupingChangeLog, using writer settings
        /// from XmlSettingHelper. Scalar elements are omitted when they hold their default: an ID
        /// of zero or less, a null or empty string, DateTime.MinValue or Guid.Empty. The two enum
        /// elements are always written.
        /// </summary>
        public string GetSerialization()
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("ClientGroupingChangeLog");

                if (ID > 0)
                {
                    writer.WriteStartElement("ID");
                    writer.WriteString(ID.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(GroupAddedBack))
                {
                    writer.WriteStartElement("GroupAddedBack");
                    writer.WriteString(GroupAddedBack);
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(GroupDeleted))
                {
                    writer.WriteStartElement("GroupDeleted");
                    writer.WriteString(GroupDeleted);
                    writer.WriteEndElement();
                }
                if (!ChangeDateTime.Equals(DateTime.MinValue))
                {
                    writer.WriteStartElement(m_sChangeDateTime);
                    // Uses a fixed pattern with the invariant culture: 24-hour clock, whole
                    // seconds, and any fraction of a second dropped.
                    writer.WriteString(ChangeDateTime.ToString("yyyy-MM-dd HH:mm:ss", culture));
                    writer.WriteEndElement();
                }
                if (!GroupID.Equals(Guid.Empty))
                {
                    writer.WriteStartElement("GroupID");
                    writer.WriteString(GroupID.ToString());
                    writer.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(GroupName))
                {
                    writer.WriteStartElement(m_sGroupName);
                    writer.WriteString(GroupName.ToString());
                    writer.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(PreviousGroupName))
                {
                    writer.WriteStartElement(m_sPreviousGroupName);
                    writer.WriteString(PreviousGroupName.ToString());
                    writer.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(NewType))
                {
                    writer.WriteStartElement(m_sNewType);
                    writer.WriteString(NewType.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(OldType))
                {
                    writer.WriteStartElement(m_sOldType);
                    writer.WriteString(OldType.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(NewVersion))
                {
                    writer.WriteStartElement(m_sNewVersion);
                    writer.WriteString(NewVersion.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(OldVersion))
                {
                    writer.WriteStartElement(m_sOldVersion);
                    writer.WriteString(OldVersion.ToString());
                    writer.WriteEndElement();
                }

                // Each child's serialization is written with WriteString. Its markup is therefore
                // escaped and sits as text inside the wrapper element, not as nested elements.
                if (AddedStores.Count()>0)
                {
                    writer.WriteStartElement(m_sAddedStores);
                    foreach (ClientGroupingChangeStoreDetails store in AddedStores)
                    {
                        writer.WriteString(store.GetSerialization());
                    }
                    writer.WriteEndElement();
                }

                if (DeletedStores.Count() > 0)
                {
                    writer.WriteStartElement(m_sDeletedStores);
                    foreach (ClientGroupingChangeStoreDetails store in DeletedStores)
                    {
                        writer.WriteString(store.GetSerialization());
                    }
                    writer.WriteEndElement();
                }

                if (AddedHierarchyDetails.Count() > 0)
                {
                    // LoadSerialization matches these wrapper names as literal strings, so they
                    // must stay in step with its switch.
                    writer.WriteStartElement("AddedHierarchyDetails");
                    foreach (ClientGroupingChangeHierarchyDetails AHDetail in AddedHierarchyDetails)
                    {
                        writer.WriteString(AHDetail.GetSerialization());
                    }
                    writer.WriteEndElement();
                }

                if (DeletedHierarchyDetails.Count() > 0)
                {
                    writer.WriteStartElement("DeletedHierarchyDetails");
                    foreach (ClientGroupingChangeHierarchyDetails HierarchyDetail in DeletedHierarchyDetails)
                    {
                        writer.WriteString(HierarchyDetail.GetSerialization());
                    }
                    writer.WriteEndElement();
                }

                if (User != null)
                {
                    writer.WriteStartElement(m_sUser);
                    writer.WriteString(User.GetSerialization());
                    writer.WriteEndElement();
                }

                    // Enum.ToString gives a name, names joined by commas, or a number. Enum.Parse
                    // in LoadSerialization accepts each of those forms, so the value round-trips.
                    writer.WriteStartElement("ClientGroupChangeActionType");
                    writer.WriteString(ClientGroupChangeActionType.ToString());
                    writer.WriteEndElement();

                    writer.WriteStartElement("ExcludeFromVendorExportChangedType");
                    writer.WriteString(ExcludeFromVendorExportChangedType.ToString());
                    writer.WriteEndElement();

                writer.WriteEndElement();
            }

            return sb.ToString();
        }

        /// <summary>
        /// Reads the GetSerialization layout by walking the root's child elements and matching
        /// their names. Element order does not matter, and names not listed in the switch are
        /// skipped. Properties whose elements are absent keep their current values.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode node in doc.DocumentElement.ChildNodes) 
            {
                if (node.NodeType == XmlNodeType.Element) 
                {
                    switch (node.Name)
                    {
                        case "ID":
                            // int.Parse, DateTime.Parse and the Guid constructor throw on
                            // malformed text. The load then stops partway, with the properties
                            // read before it already assigned.
                            this.ID = int.Parse(node.InnerText);
                            break;
                        case "GroupAddedBack":
                            this.GroupAddedBack = node.InnerText;
                            break;
                        case "GroupDeleted":
                            this.GroupDeleted = node.InnerText;
                            break;
                        case m_sChangeDateTime:
                            this.ChangeDateTime = DateTime.Parse(node.InnerText);
                            break;
                        case "GroupID":
                            this.GroupID = new Guid(node.InnerText);
                            break;
                        case m_sGroupName:
                            this.GroupName = node.InnerText;
                            break;
                        case m_sPreviousGroupName:
                            this.PreviousGroupName = node.InnerText;
                            break;
                        case m_sNewType:
                            this.NewType = node.InnerText;
                            break;
                        case m_sOldType:
                            this.OldType = node.InnerText;
                            break;
                        case m_sNewVersion:
                            this.NewVersion = node.InnerText;
                            break;
                        case m_sOldVersion:
                            this.OldVersion = node.InnerText;
                            break;
                        case m_sAddedStores:
                            // Lists load into the objects the properties already hold, so those
                            // must be non-null. The whole wrapper element is passed on for the
                            // list to read.
                            this.AddedStores.LoadSerialization(node);
                            break;
                        case m_sDeletedStores:
                            this.DeletedStores.LoadSerialization(node);
                            break;
                        case "AddedHierarchyDetails":
                            this.AddedHierarchyDetails.LoadSerialization(node);
                            break;
                        case "DeletedHierarchyDetails":
                            this.DeletedHierarchyDetails.LoadSerialization(node);
                            break;
                        case "ClientGroupChangeActionType":
                            this.ClientGroupChangeActionType = (ClientGroupingChangeActionType)Enum.Parse(typeof(ClientGroupingChangeActionType), node.InnerText);
                            break;
                        case "ExcludeFromVendorExportChangedType":
                            this.ExcludeFromVendorExportChangedType = (ExcludeFromVendorExportChangedType)Enum.Parse(typeof(ExcludeFromVendorExportChangedType), node.InnerText);
                            break;
                    }
                }
            }
        }

        #endregion

        #region Binary Serialization

        /// <summary>
        /// Writes every property in a fixed order that LoadBinarySerialization reads back one for
        /// one. Inserting, removing or reordering a field breaks the loading of existing data
        /// unless the version constant changes and the reader is updated to match.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(ID);
            writer.Write(GroupAddedBack);
            writer.Write(GroupDeleted);
            writer.WriteOptimized(ChangeDateTime);
            writer.WriteOptimized(GroupID);
            writer.Write(GroupName);
            writer.Write(PreviousGroupName);
            writer.Write(OldType);
            writer.Write(NewType);
            writer.Write(OldVersion);
            writer.Write(NewVersion);
            // Enums are stored as their int values, so renumbering enum members changes the
            // meaning of data already stored.
            writer.WriteOptimized(Convert.ToInt32(ChangedAction));
            // The nested lists and User write into this same writer, inline between the
            // surrounding fields, so each must be non-null here.
            AddedStores.GetBinarySerialization(writer);
            DeletedStores.GetBinarySerialization(writer);
            AddedHierarchyDetails.GetBinarySerialization(writer);
            DeletedHierarchyDetails.GetBinarySerialization(writer);
            User.GetBinarySerialization(writer);
            writer.WriteOptimized(Convert.ToInt32(ClientGroupChangeActionType));
            writer.WriteOptimized(Convert.ToInt32(ExcludeFromVendorExportChangedType));
            // Reading Details builds and caches the text if needed, so the stored text is exactly
            // what the getter returns at this moment.
            writer.Write(Details);
            writer.Write(Summary);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The version is read before anything else. Any value other than the constant throws
            // before a single property is changed.
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadOptimizedInt32();
            GroupAddedBack = reader.ReadString();
            GroupDeleted = reader.ReadString();
            ChangeDateTime = reader.ReadOptimizedDateTime();
            GroupID = reader.ReadOptimizedGuid();
            GroupName = reader.ReadString();
            PreviousGroupName = reader.ReadString();
            OldType = reader.ReadString();
            NewType = reader.ReadString();
            OldVersion = reader.ReadString();
            NewVersion = reader.ReadString();
            ChangedAction = (ChangeActionBy)reader.ReadOptimizedInt32();
            // Each list is read from this reader, where the writer put it inline, into the object
            // already held by the property, so these properties must be non-null before this
            // method runs.
            AddedStores.LoadBinarySerialization(reader);
            DeletedStores.LoadBinarySerialization(reader);
            AddedHierarchyDetails.LoadBinarySerialization(reader);
            DeletedHierarchyDetails.LoadBinarySerialization(reader);
            User.LoadBinarySerialization(reader);
            ClientGroupChangeActionType = (ClientGroupingChangeActionType)reader.ReadOptimizedInt32();
            ExcludeFromVendorExportChangedType = (ExcludeFromVendorExportChangedType)reader.ReadOptimizedInt32();
            // Assigned to the cache field directly, so Details returns the stored text instead of
            // rebuilding it, unless that text is empty.
            m_Details = reader.ReadString();
            Summary = reader.ReadString();

            // The reader is closed only when CalledFromParent is false. It is left open otherwise,
            // so the caller can keep reading from it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
    
}
