/*
 * Holds centralized product filter rules, moves them to and from XML, and turns them into a lookup
 * from a product group key to a filtering outcome. CentralizedProductFilterRuleSets loads UTF-8
 * XML into one CentralizedProductFilterRuleSet per brand, and each set parses its Rule elements
 * into CentralizedProductFilterRule objects. Loading empties each set's FilterRulesHash, so
 * BuildFilterRulesHashTable must run after every load or edit and before
 * DetermineObjectRuleFilterType is called, or every key answers NotFiltered. The lookup keeps only
 * each rule's key and action; the client lists, AllClients and the dates are carried and
 * serialized but never consulted by it.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    /// <summary>
    /// One centralized product filter rule: the object it targets (a product group key made of the
    /// target type and up to two GUIDs and two ints), what it does to it, and whom and when it
    /// applies to.
    /// </summary>
    public class CentralizedProductFilterRule
    {
        public int RuleID { get; set; }
        public int RuleOrder { get; set; }
        public LinkedObjectsForProductGroups TargetType { get; set; }
        public CentralizedProductFilteringActions ActionType { get; set; }
        /// <summary>
        /// These are the optional parts of the key. A part with no value writes no attribute and
        /// loads back as null.
        /// </summary>
        public Guid? ObjectIDGuid1 { get; set; }
        public Guid? ObjectIDGuid2 { get; set; }
        public int? ObjectIDInt1 { get; set; }
        public int? ObjectIDInt2 { get; set; }
        public bool AllClients { get; set; }
        /// <summary>
        /// Both ID lists start empty. The loaders and the copy constructor replace them with new
        /// lists, but a caller may still set null, and GetSerialization then writes no children for
        /// it.
        /// </summary>
        public List<Guid> ClientIds { get; set; } = new List<Guid>();
        public List<Guid> ClientGroupingIds { get; set; } = new List<Guid>();
        /// <summary>
        /// The defaults span the whole DateTime range. In the 'o' format, MaxValue is written as
        /// 9999-12-31T23:59:59.9999999.
        /// </summary>
        public DateTime EffectiveDate { get; set; } = DateTime.MinValue;
        public DateTime EndDate { get; set; } = DateTime.MaxValue;

        public CentralizedProductFilterRule()
        {
        }

        /// <summary>A copy of every setting of the source, with ID lists of its own.</summary>
        public CentralizedProductFilterRule(CentralizedProductFilterRule source)
        {
            RuleID = source.RuleID;
            RuleOrder = source.RuleOrder;
            TargetType = source.TargetType;
            ActionType = source.ActionType;
            ObjectIDGuid1 = source.ObjectIDGuid1;
            ObjectIDGuid2 = source.ObjectIDGuid2;
            ObjectIDInt1 = source.ObjectIDInt1;
            ObjectIDInt2 = source.ObjectIDInt2;
            AllClients = source.AllClients;
            // A null list in the source becomes an empty list here rather than null.
            ClientIds = new List<Guid>(source.ClientIds ?? new List<Guid>());
            ClientGroupingIds = new List<Guid>(source.ClientGroupingIds ?? new List<Guid>());
            EffectiveDate = source.EffectiveDate;
            EndDate = source.EndDate;
        }

        /// <summary>Writes the rule as one Rule element, in the form CentralizedProductFilterRuleSet.GetSerialization gives each rule.</summary>
        public void GetSerialization(XmlWriter writer)
        {
            // Enums are written as their integer values and numbers in invariant culture, so the
            // text is the same under any thread culture.
            writer.WriteStartElement("Rule");
            writer.WriteAttributeString("RuleID", RuleID.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("RuleOrder", RuleOrder.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("TargetType", ((int)TargetType).ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("ActionType", ((int)ActionType).ToString(CultureInfo.InvariantCulture));
            // An ID part without a value writes no attribute; LoadSerialization's HasAttribute
            // test turns that back into null.
            if (ObjectIDGuid1.HasValue) writer.WriteAttributeString("ObjectIDGuid1", ObjectIDGuid1.Value.ToString());
            if (ObjectIDGuid2.HasValue) writer.WriteAttributeString("ObjectIDGuid2", ObjectIDGuid2.Value.ToString());
            if (ObjectIDInt1.HasValue) writer.WriteAttributeString("ObjectIDInt1", ObjectIDInt1.Value.ToString(CultureInfo.InvariantCulture));
            if (ObjectIDInt2.HasValue) writer.WriteAttributeString("ObjectIDInt2", ObjectIDInt2.Value.ToString(CultureInfo.InvariantCulture));
            // AllClients is written as 1 or 0, and both loaders read any text other than 1 as
            // false.
            writer.WriteAttributeString("AllClients", AllClients ? "1" : "0");
            // The round-trip 'o' format keeps the ticks and the Kind; loading with RoundtripKind
            // restores both, so a UTC date stays UTC.
            writer.WriteAttributeString("EffectiveDate", EffectiveDate.ToString("o", CultureInfo.InvariantCulture));
            writer.WriteAttributeString("EndDate", EndDate.ToString("o", CultureInfo.InvariantCulture));
            // Each ID becomes its own Client or ClientGrouping child element, in list order; a
            // null list writes none.
            if (ClientIds != null)
                foreach (Guid id in ClientIds)
                    writer.WriteElementString("Client", id.ToString());
            if (ClientGroupingIds != null)
                foreach (Guid id in ClientGroupingIds)
                    writer.WriteElementString("ClientGrouping", id.ToString());
            writer.WriteEndElement();
        }

        /// <summary>Reads a Rule element as GetSerialization writes it; other child elements are ignored.</summary>
        public void LoadSerialization(XmlNode node)
        {
            // The node must be an element, or this cast throws InvalidCastException.
            XmlElement e = (XmlElement)node;
            // RuleID, RuleOrder, TargetType, ActionType and both dates are required; if any of
            // them is missing, its parse throws FormatException.
            RuleID = int.Parse(e.GetAttribute("RuleID"), CultureInfo.InvariantCulture);
            RuleOrder = int.Parse(e.GetAttribute("RuleOrder"), CultureInfo.InvariantCulture);
            // Enum values are cast without a range check, so an integer with no named member loads
            // as an unnamed value.
            TargetType = (LinkedObjectsForProductGroups)int.Parse(e.GetAttribute("TargetType"), CultureInfo.InvariantCulture);
            ActionType = (CentralizedProductFilteringActions)int.Parse(e.GetAttribute("ActionType"), CultureInfo.InvariantCulture);
            ObjectIDGuid1 = e.HasAttribute("ObjectIDGuid1") ? new Guid(e.GetAttribute("ObjectIDGuid1")) : (Guid?)null;
            ObjectIDGuid2 = e.HasAttribute("ObjectIDGuid2") ? new Guid(e.GetAttribute("ObjectIDGuid2")) : (Guid?)null;
            ObjectIDInt1 = e.HasAttribute("ObjectIDInt1") ? int.Parse(e.GetAttribute("ObjectIDInt1"), CultureInfo.InvariantCulture) : (int?)null;
            ObjectIDInt2 = e.HasAttribute("ObjectIDInt2") ? int.Parse(e.GetAttribute("ObjectIDInt2"), CultureInfo.InvariantCulture) : (int?)null;
            AllClients = e.GetAttribute("AllClients") == "1";
            EffectiveDate = DateTime.Parse(e.GetAttribute("EffectiveDate"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            EndDate = DateTime.Parse(e.GetAttribute("EndDate"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            // Fresh lists drop whatever the rule held before. SelectNodes with a bare name matches
            // only direct children.
            ClientIds = new List<Guid>();
            ClientGroupingIds = new List<Guid>();
            foreach (XmlNode id in e.SelectNodes("Client"))
                ClientIds.Add(new Guid(id.InnerText));
            foreach (XmlNode id in e.SelectNodes("ClientGrouping"))
                ClientGroupingIds.Add(new Guid(id.InnerText));
        }

        /// <summary>The key of the object the rule targets, as the loaders build it.</summary>
        public ProductGroupKey GetKey()
        {
            // Each call builds a new key from the five parts. Building it can end in
            // InvalidDataException, which BuildFilterRulesHashTable catches and skips.
            ProductGroupKey key = new ProductGroupKey();
            key.SetData(TargetType, ObjectIDGuid1, ObjectIDGuid2, ObjectIDInt1, ObjectIDInt2);
            return key;
        }
    }

    /// <summary>
    /// The centralized product filter rules of one brand version. The rules are looked up by the
    /// product group key of the object being loaded; the hash is built once by
    /// BuildFilterRulesHashTable.
    /// </summary>
    public class CentralizedProductFilterRuleSet : List<CentralizedProductFilterRule>
    {
        /// <summary>
        /// Stays -1 until a load sets it from the BrandId attribute.
        /// </summary>
        public int BrandId { get; set; } = -1;
        public int VersionNumber { get; set; }
        /// <summary>
        /// Get-only, so the same dictionary is always kept and emptied with Clear. It is filled
        /// only by BuildFilterRulesHashTable and emptied by that method and by LoadSerialization.
        /// </summary>
        public Dictionary<ProductGroupKey, FilteringTypes> FilterRulesHash { get; } = new Dictionary<ProductGroupKey, FilteringTypes>();

        /// <summary>The target types of the rules, as flags.</summary>
        public LinkedObjectsForProductGroupsFlags UsedFilterTypes
        {
            get
            {
                // Recomputed on every read by OR-ing the flag of each rule's target type,
                // including rules whose action is none; an empty set gives None.
                LinkedObjectsForProductGroupsFlags used = LinkedObjectsForProductGroupsFlags.None;
                foreach (CentralizedProductFilterRule rule in this)
                    used |= LinkedObjectsForProductGroupStatic.ConvertToFlags(rule.TargetType);
                return used;
            }
        }

        /// <summary>Hashes the rules by key in rule order: a later rule on the same object overrides an earlier one.</summary>
        public void BuildFilterRulesHashTable()
        {
            // Clearing first drops the entries of rules removed or changed since the last build.
            FilterRulesHash.Clear();
            // A copy is sorted so that the set's own order, which GetSerialization writes, stays
            // unchanged.
            List<CentralizedProductFilterRule> ordered = new List<CentralizedProductFilterRule>(this);
            // List.Sort is not stable, so when two rules on one key have equal RuleOrder, which
            // action survives does not follow their list order.
            ordered.Sort((a, b) => a.RuleOrder.CompareTo(b.RuleOrder));
            foreach (CentralizedProductFilterRule rule in ordered)
            {
                // A rule whose action is none adds nothing, and it does not remove an entry made
                // by an earlier rule on the same key.
                if (rule.ActionType == CentralizedProductFilteringActions.none)
                    continue;
                ProductGroupKey key;
                try
                {
                    key = rule.GetKey();
                }
                catch (System.IO.InvalidDataException)
                {
                    // No lookup builds a key of this target type, so the rule can never match.
                    continue;
                }
                // Later rules overwrite earlier ones: with RuleOrder 1 hiding key K and RuleOrder
                // 2 showing it, K maps to ShowedByCentralizedProductRules. Any action other than
                // hide counts as show.
                FilterRulesHash[key] = rule.ActionType == CentralizedProductFilteringActions.hide
                    ? FilteringTypes.RemovedByCentralizedProductRules
                    : FilteringTypes.ShowedByCentralizedProductRules;
            }
        }

        /// <summary>What the rules do to the object of the key; NotFiltered when no rule targets it.</summary>
        public FilteringTypes DetermineObjectRuleFilterType(ProductGroupKey key)
        {
            FilteringTypes result;
            // The null test is needed because Dictionary.TryGetValue throws ArgumentNullException
            // on a null key. Before BuildFilterRulesHashTable runs, every key gives NotFiltered.
            return key != null && FilterRulesHash.TryGetValue(key, out result) ? result : FilteringTypes.NotFiltered;
        }

        /// <summary>
        /// Builds a new XmlDocument on each call and returns its root element, which still belongs
        /// to that document. A caller placing it in another document must import it first, as
        /// CentralizedProductFilterRuleSets.GetSerialization does. FilterRulesHash is not written.
        /// </summary>
        public XmlNode GetSerialization()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("CentralizedProductFilterRuleSet");
            root.SetAttribute("BrandId", BrandId.ToString(CultureInfo.InvariantCulture));
            root.SetAttribute("VersionNumber", VersionNumber.ToString(CultureInfo.InvariantCulture));
            doc.AppendChild(root);
            foreach (CentralizedProductFilterRule rule in this)
            {
                // Writes the same Rule form as CentralizedProductFilterRule.GetSerialization,
                // attribute for attribute, so a change to the format has to be made here, there,
                // and in both loaders.
                XmlElement e = doc.CreateElement("Rule");
                e.SetAttribute("RuleID", rule.RuleID.ToString(CultureInfo.InvariantCulture));
                e.SetAttribute("RuleOrder", rule.RuleOrder.ToString(CultureInfo.InvariantCulture));
                e.SetAttribute("TargetType", ((int)rule.TargetType).ToString(CultureInfo.InvariantCulture));
                e.SetAttribute("ActionType", ((int)rule.ActionType).ToString(CultureInfo.InvariantCulture));
                if (rule.ObjectIDGuid1.HasValue) e.SetAttribute("ObjectIDGuid1", rule.ObjectIDGuid1.Value.ToString());
                if (rule.ObjectIDGuid2.HasValue) e.SetAttribute("ObjectIDGuid2", rule.ObjectIDGuid2.Value.ToString());
                if (rule.ObjectIDInt1.HasValue) e.SetAttribute("ObjectIDInt1", rule.ObjectIDInt1.Value.ToString(CultureInfo.InvariantCulture));
                if (rule.ObjectIDInt2.HasValue) e.SetAttribute("ObjectIDInt2", rule.ObjectIDInt2.Value.ToString(CultureInfo.InvariantCulture));
                e.SetAttribute("AllClients", rule.AllClients ? "1" : "0");
                e.SetAttribute("EffectiveDate", rule.EffectiveDate.ToString("o", CultureInfo.InvariantCulture));
                e.SetAttribute("EndDate", rule.EndDate.ToString("o", CultureInfo.InvariantCulture));
                foreach (Guid id in rule.ClientIds)
                    e.AppendChild(doc.CreateElement("Client")).InnerText = id.ToString();
                foreach (Guid id in rule.ClientGroupingIds)
                    e.AppendChild(doc.CreateElement("ClientGrouping")).InnerText = id.ToString();
                root.AppendChild(e);
            }
            return root;
        }

        public void LoadSerialization(XmlNode node)
        {
            // The rules and the hash are both emptied first, and the hash stays empty until
            // BuildFilterRulesHashTable is called.
            Clear();
            FilterRulesHash.Clear();
            // The node must be an element with BrandId and VersionNumber attributes. Only its Rule
            // children are read, each in the form CentralizedProductFilterRule.LoadSerialization
            // reads.
            XmlElement root = (XmlElement)node;
            BrandId = int.Parse(root.GetAttribute("BrandId"), CultureInfo.InvariantCulture);
            VersionNumber = int.Parse(root.GetAttribute("VersionNumber"), CultureInfo.InvariantCulture);
            foreach (XmlElement e in root.SelectNodes("Rule"))
            {
                CentralizedProductFilterRule rule = new CentralizedProductFilterRule
                {
                    RuleID = int.Parse(e.GetAttribute("RuleID"), CultureInfo.InvariantCulture),
                    RuleOrder = int.Parse(e.GetAttribute("RuleOrder"), CultureInfo.InvariantCulture),
                    TargetType = (LinkedObjectsForProductGroups)int.Parse(e.GetAttribute("TargetType"), CultureInfo.InvariantCulture),
                    ActionType = (CentralizedProductFilteringActions)int.Parse(e.GetAttribute("ActionType"), CultureInfo.InvariantCulture),
                    ObjectIDGuid1 = e.HasAttribute("ObjectIDGuid1") ? new Guid(e.GetAttribute("ObjectIDGuid1")) : (Guid?)null,
                    ObjectIDGuid2 = e.HasAttribute("ObjectIDGuid2") ? new Guid(e.GetAttribute("ObjectIDGuid2")) : (Guid?)null,
                    ObjectIDInt1 = e.HasAttribute("ObjectIDInt1") ? int.Parse(e.GetAttribute("ObjectIDInt1"), CultureInfo.InvariantCulture) : (int?)null,
                    ObjectIDInt2 = e.HasAttribute("ObjectIDInt2") ? int.Parse(e.GetAttribute("ObjectIDInt2"), CultureInfo.InvariantCulture) : (int?)null,
                    AllClients = e.GetAttribute("AllClients") == "1",
                    EffectiveDate = DateTime.Parse(e.GetAttribute("EffectiveDate"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind),
                    EndDate = DateTime.Parse(e.GetAttribute("EndDate"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                };
                // The initializer leaves the rule's ID lists empty, so these loops fill them from
                // the Client and ClientGrouping children.
                foreach (XmlNode id in e.SelectNodes("Client"))
                    rule.ClientIds.Add(new Guid(id.InnerText));
                foreach (XmlNode id in e.SelectNodes("ClientGrouping"))
                    rule.ClientGroupingIds.Add(new Guid(id.InnerText));
                Add(rule);
            }
        }
    }

    /// <summary>The rule sets of several brands, by brand ID.</summary>
    public class CentralizedProductFilterRuleSets : Dictionary<int, CentralizedProductFilterRuleSet>
    {
        /// <summary>
        /// Rebuilds every brand's hash. Run it after LoadSerialization or LoadBinarySerialization,
        /// which leave the hashes empty.
        /// </summary>
        public void BuildFilterRulesHashTable()
        {
            foreach (CentralizedProductFilterRuleSet set in Values)
                set.BuildFilterRulesHashTable();
        }

        /// <summary>
        /// The sets as bytes (UTF-8 XML): one CentralizedProductFilterRuleSet element each, keyed by its BrandId.
        /// </summary>
        public string GetSerialization()
        {
            // One document holds every set. ImportNode is needed because each set's element
            // belongs to the document its own GetSerialization made, and appending a node from
            // another document throws ArgumentException.
            XmlDocument document = new XmlDocument();
            XmlElement root = document.CreateElement("CentralizedProductFilterRuleSets");
            document.AppendChild(root);
            foreach (CentralizedProductFilterRuleSet set in Values)
                root.AppendChild(document.ImportNode(set.GetSerialization(), true));
            // Returns the XML text itself, which LoadSerialization reads back.
            return document.OuterXml;
        }

        /// <summary>Reads GetSerialization's XML (the configurator's CentralizedProductFilterRules).</summary>
        public void LoadSerialization(string xml)
        {
            // Null or empty text is passed on as null rather than as encoded bytes; any other text
            // is encoded as UTF-8 for LoadBinarySerialization.
            LoadBinarySerialization(string.IsNullOrEmpty(xml) ? null : System.Text.Encoding.UTF8.GetBytes(xml));
        }

        public void LoadBinarySerialization(byte[] data)
        {
            // Clearing first means a load that yields no root leaves the collection empty rather
            // than holding older sets.
            Clear();
            XmlElement root = WeltaRia.WebCommon.XmlPropertySerialization.LoadDocument(data);
            if (root == null)
                return;
            foreach (XmlNode node in root.ChildNodes)
            {
                CentralizedProductFilterRuleSet set = new CentralizedProductFilterRuleSet();
                set.LoadSerialization(node);
                // Sets are keyed by their BrandId, so a later set with the same BrandId replaces
                // an earlier one.
                this[set.BrandId] = set;
            }
        }
    }
}
