/*
 * Defines small value types for name and value pairs, name, Guid and value triples and discount
 * codes, plus typed list classes that hold them, and converts each to and from XML text. Every
 * string GetSerialization overload writes through the XmlWriter overload into a StringBuilder.
 * List serializers open one root element and let each item write its own element inside it. Every
 * loader parses text with XmlDocument, and list loaders hand each child node of the root to a new
 * item. The loaders add to whatever the list already holds. clsNameValue and DiscountCode also
 * have a binary form that starts with a version number and must be read back in the same field
 * order.
 */
using System;
using WeltaRia.WebCommon;
using System.Xml;
using System.Collections;
using System.Linq;
using System.Text;
namespace ZALDETIA.CommonLibrary.NameValue
{
    public class clsNameValue : WELLERIABinarySerialization
    {
        #region Constructors
        private const int SerializationVersion = 1;

        public clsNameValue() { }
        /// <summary>
        /// Stores both strings exactly as given, null included; the parameterless constructor
        /// leaves both null.
        /// </summary>
        public clsNameValue(string n, string v)
        {
            this.name = n;
            this.val = v;
        }
        #endregion
        #region Properties
        private string name;
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        private string val;
        public string Value
        {
            get { return val; }
            set { val = value; }
        }

        #endregion
        #region Methods
        /// <summary>
        /// Returns a new instance holding the same two strings; strings are immutable, so changing
        /// one copy's fields later never affects the other.
        /// </summary>
        public clsNameValue Clone()
        {
            return new clsNameValue(name, val);
        }
        /// <summary>
        /// String conversion shows only the name, so two pairs with equal names but different
        /// values print the same.
        /// </summary>
        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        /// Flush and Close run before the StringBuilder is read, so any output still buffered in
        /// the writer reaches the returned text.
        /// </summary>
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }

        /// <summary>
        /// Writes one clsnamevalue element with a name child and a value child, each carrying its
        /// string in an attribute called Value. It never starts or ends a document, so list
        /// serializers can call it repeatedly inside their own root element.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("clsnamevalue");

            myXmlTextWriter.WriteStartElement("name");
            myXmlTextWriter.WriteAttributeString("Value", this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("value");
            myXmlTextWriter.WriteAttributeString("Value", this.Value);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// LoadXml throws on malformed text; otherwise the document's root element is treated as
        /// the clsnamevalue element itself.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            this.LoadSerialization(xDoc.DocumentElement);
        }

        /// <summary>
        /// A relative name passed to SelectSingleNode matches only direct children of node, so the
        /// name and value elements must sit right under it. The lowercase spelling that
        /// GetSerialization writes is tried first, then the capitalised one. A field whose element
        /// is absent keeps its current value rather than being cleared.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            var elementNode = node.SelectSingleNode("name");
            if (elementNode == null) {
                elementNode = node.SelectSingleNode("Name");
            }
            if (elementNode != null) {
                this.name = GetAttrValue(elementNode, 0);
            }

            elementNode = node.SelectSingleNode("value");
            if (elementNode == null) {
                elementNode = node.SelectSingleNode("Value");
            }
            if (elementNode != null) {
                this.val = GetAttrValue(elementNode, 0);
            }
        }

        /// <summary>
        /// Reads the attribute by position, not by the name Value, so whatever attribute comes
        /// first on the element supplies the string.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            var atts = node.Attributes;
            // Item returns null when the index is past the last attribute, so an element with no
            // attributes yields an empty string instead of throwing.
            if (atts.Item(Count) != null) {
                return atts.Item(Count).Value;
            } else {
                return string.Empty;
            }
        }
        #endregion
        #region Binary Serialization
        private const short m_iBinarySerializeVersion = 1;
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version goes first so the loader can reject a stream written in another layout
            // before it reads any field.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Name);
            writer.Write(Value);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Fields must be read in exactly the order GetBinarySerialization wrote them: version,
            // Name, Value.
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
            {
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));
            }
            {
                Name = reader.ReadString();
                Value = reader.ReadString();
            }
            // The reader is closed here only for a top-level load; when CalledFromParent is true
            // the enclosing object keeps using the same reader.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
    public class SqlSearchList : ZALDETIAArrayList
    {
        private const short m_iBinarySerializeVersion = 1;
        private const int SerializationVersion = 1;

        #region Constructors
        public SqlSearchList() : base() { }
        public SqlSearchList(Int32 capacity) : base(capacity) { }
        public SqlSearchList(System.Collections.ICollection collection) : base(collection) { }
        #endregion
        #region Properties
        /// <summary>
        /// Hides the base indexer so callers get SqlSearch directly; reading an index that holds
        /// some other type throws InvalidCastException from the cast.
        /// </summary>
        public new SqlSearch this[int indexin]
        {
            get { return (SqlSearch)base[indexin]; }
            set { base[indexin] = value; }
        }
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            // Returns the same type that the indexer casts to.
            get { return typeof(SqlSearch); }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Wraps every item's own XML in one SqlSearchList root element, then flushes and closes
        /// before reading the builder so the closing tag is included.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            myXmlTextWriter.WriteStartElement("SqlSearchList");
            foreach (SqlSearch item in this)
            {
                item.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return (sb.ToString());
        }

        /// <summary>
        /// Each child node of the root becomes a new SqlSearch appended after any items already in
        /// the list. Call Clear first to replace the contents instead.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            var myNode = xDoc.DocumentElement;
            foreach (XmlNode node in myNode.ChildNodes)
            {
                var value = new SqlSearch();
                value.LoadSerialization(node);
                this.Add(value);
            }
        }
        #endregion
    }
    public class clsNameValueList : ZALDETIAArrayList
    {
        private const int m_iBinarySerializeVersion = 1;
        private const int SerializationVersion = 1;

        #region Constructors
        public clsNameValueList() : base() { }
        public clsNameValueList(Int32 capacity) : base(capacity) { }
        public clsNameValueList(System.Collections.ICollection collection) : base(collection) { }
        #endregion
        #region Properties
        /// <summary>
        /// Typed index access; it throws InvalidCastException if the slot holds something other
        /// than clsNameValue.
        /// </summary>
        public new clsNameValue this[int indexin]
        {
            get { return (clsNameValue)base[indexin]; }
            set { base[indexin] = value; }
        }
        #region Searching
        /// <summary>
        /// Clones each clsNameValue instead of copying references, so editing a pair in the copy
        /// leaves the original list's pair untouched.
        /// </summary>
        public override object Clone()
        {
            clsNameValueList o_theseValues = new clsNameValueList();
            foreach (clsNameValue nameValue in this)
            {
                o_theseValues.Add(nameValue.Clone());
            }
            return (object)o_theseValues;
        }
        /// <summary>
        /// Looks an item up by Name with a linear scan and returns the first match, or null when
        /// nothing matches. With duplicate names, only the earliest one can be read this way.
        /// </summary>
        public clsNameValue this[string name]
        {
            get
            {
                foreach (clsNameValue item in this)
                {
                    // String == is an ordinal, case-sensitive comparison, so "Size" does not find
                    // "size".
                    if (item.Name == name)
                        return item;
                }
                return null;
            }
            // Every item whose Name matches is replaced, not just the first; when nothing matches,
            // the list is left unchanged and nothing is added.
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name == name)
                        this[i] = value;
                }
            }
        }
        #endregion
        #endregion
        #region Methods
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }

        /// <summary>
        /// Writes a clsNameValues element holding one clsnamevalue element per item, in list order.
        /// It writes no document wrapper, so it can be nested inside other output.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("clsNameValues");
            foreach (clsNameValue nameVal in this)
            {
                nameVal.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Each child node of the root is loaded into a new clsNameValue and appended; existing
        /// items stay in place.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            var myNode = xDoc.DocumentElement;
            foreach (XmlNode node in myNode.ChildNodes)
            {
                var value = new clsNameValue();
                value.LoadSerialization(node);
                this.Add(value);
            }
        }
        #endregion
        #region Overrides
        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(clsNameValue); } }
        #endregion
    }
    public class clsNameValueLists : ZALDETIAArrayList
    {
        private const int SerializationVersion = 1;

        #region Constructors
        public clsNameValueLists() : base() { }
        public clsNameValueLists(Int32 capacity) : base(capacity) { }
        public clsNameValueLists(System.Collections.ICollection collection) : base(collection) { }
        #endregion
        #region Properties
        /// <summary>
        /// Typed index access over nested clsNameValueList objects.
        /// </summary>
        public new clsNameValueList this[int indexin]
        {
            get { return (clsNameValueList)base[indexin]; }
            set { base[indexin] = value; }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Produces a clsNameValueLists root element containing one clsNameValues element per inner
        /// list.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            myXmlTextWriter.WriteStartElement("clsNameValueLists");
            foreach (clsNameValueList list in this)
            {
                list.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return (sb.ToString());
        }

        /// <summary>
        /// Appends one new clsNameValueList per child node of the root; existing lists are kept.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            var myNode = xDoc.DocumentElement;
            foreach (XmlNode node in myNode.ChildNodes)
            {
                var value = new clsNameValueList();
                // The child is passed as OuterXml text and parsed again, so the clsNameValues
                // element becomes the new document's root and its children become the pairs.
                value.LoadSerialization(node.OuterXml);
                this.Add(value);
            }
        }
        #endregion
    }
    public class NameGuidValueList : ZALDETIAArrayList
    {
        private const int SerializationVersion = 1;

        #region Constructors
        public NameGuidValueList() : base() { }
        public NameGuidValueList(Int32 capacity) : base(capacity) { }
        public NameGuidValueList(System.Collections.ICollection collection) : base(collection) { }
        #endregion
        #region Properties
        public new NameGuidValue this[int indexin]
        {
            get { return (NameGuidValue)base[indexin]; }
            set { base[indexin] = value; }
        }
        #region Searching
        /// <summary>
        /// Returns the first item with an equal, case-sensitive Name, or null. The setter replaces
        /// every item with that Name and adds nothing when none matches.
        /// </summary>
        public NameGuidValue this[string name]
        {
            get { 
                foreach (NameGuidValue item in this)
                {
                    if (item.Name == name)
                        return item;
                }
                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name == name)
                        this[i] = value;
                }
            }
        }
        /// <summary>
        /// Same lookup by ID. Every item built with the parameterless NameGuidValue constructor has
        /// Guid.Empty, so such items all match Guid.Empty and the getter returns the first of them.
        /// </summary>
        public NameGuidValue this[Guid id]
        {
            get
            {
                foreach (NameGuidValue item in this)
                {
                    if (item.ID == id)
                        return item;
                }
                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].ID == id)
                        this[i] = value;
                }
            }
        }
        /// <summary>
        /// Both ID and Value must match. For example, two items sharing one ID but with values "A"
        /// and "B" are told apart here, while the Guid-only indexer would return whichever comes
        /// first.
        /// </summary>
        public NameGuidValue this[Guid id, string val]
        {
            get
            {
                foreach (NameGuidValue item in this)
                {
                    if (item.ID == id && item.Value == val)
                        return item;
                }
                return null;
            }
            set
            {
                NameGuidValue item;
                for (int i = 0; i < this.Count; i++)
                {
                    item = this[i];
                    if (item.ID == id && item.Value == val)
                        this[i] = value;
                }
            }
        }
        #endregion
        #endregion
        #region Methods
        /// <summary>
        /// Wraps the items in a clsNameValueGuids root element; each item writes its own
        /// clsnameguidvalue element inside it.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            myXmlTextWriter.WriteStartElement("clsNameValueGuids");
            foreach (NameGuidValue item in this)
            {
                item.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return (sb.ToString());
        }

        /// <summary>
        /// Each child of the root becomes a new NameGuidValue appended to the list; every child
        /// must have name, value and id elements, or that item's load throws.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            var myNode = xDoc.DocumentElement;
            foreach (XmlNode node in myNode.ChildNodes)
            {
                var value = new NameGuidValue();
                value.LoadSerialization(node);
                this.Add(value);
            }
        }
        #endregion
    }
    public class NameGuidValue : MarshalByRefObject
    {
        private const int SerializationVersion = 1;

        private Guid gID;
        private string sName;
        private string sVal;

        #region Constructors
        /// <summary>
        /// Defaults to Guid.Empty and empty strings rather than nulls, so Name and Value can be
        /// compared without null checks.
        /// </summary>
        public NameGuidValue() : this(Guid.Empty, "", "") { }
        public NameGuidValue(Guid g, string n, string v)
        {
            this.gID = g;
            this.sName = n;
            this.sVal = v;
        }

        /// <summary>
        /// Returning null from InitializeLifetimeService gives a remoted instance an infinite
        /// lease, so it is not collected while remote clients still hold a proxy.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        #endregion
        #region Properties
        public Guid ID
        {
            get { return gID; }
            set { gID = value; }
        }
        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }
        public string Value
        {
            get { return sVal; }
            set { sVal = value; }
        }
        #endregion
        #region Methods
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }
        /// <summary>
        /// Writes name, value and id children, each with its text in a Value attribute; the Guid
        /// uses its default format, for example 32 hex digits in hyphenated groups, which the Guid
        /// constructor in the loader accepts back.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("clsnameguidvalue");

            myXmlTextWriter.WriteStartElement("name");
            myXmlTextWriter.WriteAttributeString("Value", this.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("value");
            myXmlTextWriter.WriteAttributeString("Value", this.Value);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("id");
            myXmlTextWriter.WriteAttributeString("Value", this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            this.LoadSerialization(xDoc.DocumentElement);
        }
        /// <summary>
        /// Unlike clsNameValue, all three elements are required and spelled in lowercase; a missing
        /// element or one without attributes throws NullReferenceException instead of keeping the
        /// old value.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            var elementNode = node.SelectSingleNode("name");
            this.sName = GetAttrValue(elementNode, 0);

            elementNode = node.SelectSingleNode("value");
            this.sVal = GetAttrValue(elementNode, 0);

            elementNode = node.SelectSingleNode("id");
            // The Guid constructor throws FormatException for text that is not a Guid, including
            // an empty Value attribute.
            this.gID = new Guid(GetAttrValue(elementNode, 0));
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            var atts = node.Attributes;
            // The first attribute is read by position, whatever its name.
            return atts.Item(Count).Value;
        }
        #endregion
        public override string ToString()
        {
            return Name;
        }
    }
    /// <summary>
    /// Holds one discount code's identity, percentage, brand and list of pricing modifier names. It
    /// serializes to XML that leaves out fields still at their defaults, and to a versioned binary
    /// layout.
    /// </summary>
    public class DiscountCode : WELLERIABinarySerialization, System.ICloneable
    {
        #region Constructors
        /// <summary>
        /// Each new instance gets a fresh random ID. BrandID starts at -1, the value of
        /// NonBrandSpecificBrandID, and the modifier list starts empty, so the methods that use it
        /// never see null.
        /// </summary>
        public DiscountCode()
        {
            ID = Guid.NewGuid();
            Name = string.Empty;
            Description = string.Empty;
            Percent = 0.0;
            PricingModifiers = new System.Collections.Generic.List<string>();
            BrandID = -1;
            AutoGenerated = AutoGeneratedTypes.NotAutoGenerated;
        }
        #endregion
        #region Properties
        public System.Guid ID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public double Percent { get; set; }
        public AutoGeneratedTypes AutoGenerated { get; set; }
        public int BrandID { get; set; }

        /// <summary>
        /// Private, so outside code reaches the list only through the methods below. Only
        /// AddPricingModifier checks length; the XML and binary loaders fill the list directly.
        /// </summary>
        private System.Collections.Generic.List<string> PricingModifiers { get; set; }
        #endregion
        #region Enums
        public enum AutoGeneratedTypes
        {
            NotAutoGenerated = 1,
            AutoGeneratedForSeries,
            AutoGeneratedForPriceMod,
            ProfileSeries,
            ProfileCategory,
            // Named by 233's pricing profile groups (a brand's custom change codes and its custom list price codes).
            BrandCustomChanges,
            CustomListPrice,
            // Members the PK libraries name (appended).
            Series = 8, PricingModifier
        }
        #endregion
        #region Methods
        /// <summary>
        /// Copies ID as well, so the clone has the same identity as the source. The modifier list
        /// is copied into a new List, so adding to or removing from one object's modifiers leaves
        /// the other unchanged.
        /// </summary>
        public object Clone()
        {
            var o_DiscountCode = new DiscountCode
            {
                ID = this.ID,
                Name = this.Name,
                Description = this.Description,
                Percent = this.Percent,
                PricingModifiers = new System.Collections.Generic.List<string>(PricingModifiers),
                BrandID = this.BrandID,
                AutoGenerated = this.AutoGenerated

            };
            return o_DiscountCode;
        }
        public override string ToString()
        {
            return Name;
        }

        public int GetPricingModifiersCount()
        {
            return PricingModifiers.Count;
        }

        /// <summary>
        /// Yields lazily from the live list; adding or removing a modifier while a caller is still
        /// enumerating makes the next step throw InvalidOperationException.
        /// </summary>
        public System.Collections.Generic.IEnumerable<string> GetPricingModifiers()
        {
            foreach (var item in this.PricingModifiers)
            {
                yield return item;
            }
        }

        /// <summary>
        /// Up to 100 characters are accepted; 101 throws. Duplicates are not checked, so the same
        /// name can be added twice.
        /// </summary>
        public void AddPricingModifier(string PricingModifier)
        {
            if (PricingModifier.Length > 100)
            {
                throw (new Exception("PricingModifier name (" + PricingModifier + ") cannot be longer than 100 characters"));
            }
            this.PricingModifiers.Add(PricingModifier);
        }

        /// <summary>
        /// Removes only the first equal entry. The immediate return matters: removing from a List
        /// during foreach would make the next iteration step throw.
        /// </summary>
        public void RemovePricingModifier(string PricingModifier)
        {
            foreach (string strPricingModifier in this.PricingModifiers)
            {
                if (strPricingModifier.Equals(PricingModifier))
                {
                    this.PricingModifiers.Remove(strPricingModifier);
                    return;
                }
            }
        }

        public void ClearPricingModifiers()
        {
            this.PricingModifiers.Clear();
        }

        /// <summary>
        /// IDs are included by default; pass false to GetSerialization(bool) for output without the
        /// id element.
        /// </summary>
        public string GetSerialization()
        {
            return this.GetSerialization(true);
        }

        public string GetSerialization(bool IncludeID)
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter, IncludeID);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }

        /// <summary>
        /// Writes a discountcode element. Name and description are omitted when null or empty,
        /// percent when zero, and brandid when -1. Because DiscountCode.LoadSerialization keeps a
        /// field's current value when its element is missing, these omissions come back as
        /// constructor defaults only when loading into a new instance.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool IncludeID)
        {
            myXmlTextWriter.WriteStartElement("discountcode");
            if (IncludeID == true)
            {
                myXmlTextWriter.WriteStartElement("id");
                myXmlTextWriter.WriteString(this.ID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Name))
            {
                myXmlTextWriter.WriteStartElement("name");
                myXmlTextWriter.WriteString(this.Name.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Description))
            {
                myXmlTextWriter.WriteStartElement("description");
                myXmlTextWriter.WriteString(this.Description.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (Percent != 0)
            {
                myXmlTextWriter.WriteStartElement("percent");
                // Invariant culture always writes a dot as the decimal separator, for example 12.5
                // as "12.5", whatever the machine's culture.
                myXmlTextWriter.WriteString(this.Percent.ToString(System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!BrandID.Equals(-1))
            {
                myXmlTextWriter.WriteStartElement("brandid");
                myXmlTextWriter.WriteString(this.BrandID.ToString(System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("autogenerated");
            myXmlTextWriter.WriteString(System.Convert.ToInt32(this.AutoGenerated).ToString());
            myXmlTextWriter.WriteEndElement();

            if (PricingModifiers.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("pricingmodifiers");
                // Modifiers are written in sorted order, so {"b","a"} and {"a","b"} produce
                // identical XML. The in-memory list itself keeps its insertion order.
                foreach (var PricingModifier in
                    from sMod in PricingModifiers
                    orderby sMod
                    select sMod)
                {
                    myXmlTextWriter.WriteStartElement("name");
                    myXmlTextWriter.WriteString(PricingModifier);
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Null or empty text is a no-op and leaves every property as it was.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            if (string.IsNullOrEmpty(serialization)) { return; }
            var xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            this.LoadSerialization(xDoc.DocumentElement);
        }

        /// <summary>
        /// Percent is parsed with the invariant culture unless the element carries a CultureInfo
        /// attribute, which then names the culture to use. A name that CultureInfo does not
        /// recognise throws.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            var Culture = System.Globalization.CultureInfo.InvariantCulture;
            if (node.Attributes != null)
            {
                var cultureAttribute = node.Attributes.GetNamedItem("CultureInfo");
                if (cultureAttribute != null)
                {
                    Culture = new System.Globalization.CultureInfo(cultureAttribute.Value, true);
                }
            }
            // Only element children are considered, and unknown element names are ignored.
            // Properties whose element is absent keep their current values, so loading into a used
            // instance can mix old and new data.
            foreach (XmlNode xnodeChildNode in node.ChildNodes)
            {
                if (xnodeChildNode.NodeType == XmlNodeType.Element)
                {
                    switch (xnodeChildNode.Name)
                    {
                        case "id":
                            this.ID = new Guid(xnodeChildNode.InnerText);
                            break;
                        case "name":
                            this.Name = xnodeChildNode.InnerText;
                            break;
                        case "description":
                            Description = xnodeChildNode.InnerText;
                            break;
                        case "percent":
                            Percent = double.Parse(xnodeChildNode.InnerText, Culture);
                            break;
                        case "brandid":
                            // int.Parse here uses the current culture, not the Culture chosen
                            // above.
                            BrandID = int.Parse(xnodeChildNode.InnerText);
                            break;
                        case "autogenerated":
                            // The cast does not check the number, so a value such as 42 is stored
                            // even though no member has that number.
                            AutoGenerated = (AutoGeneratedTypes)int.Parse(xnodeChildNode.InnerText);
                            break;
                        case "pricingmodifiers":
                            // Names are appended to the existing list, so loading twice into one
                            // instance doubles the modifiers; the binary loader replaces the list
                            // instead.
                            foreach (XmlNode x in xnodeChildNode.SelectNodes("name"))
                            {
                                this.PricingModifiers.Add(x.InnerText);
                            }
                            break;
                    }
                }
            }
        }


        /// <summary>
        /// NonBrandSpecificBrandID matches the constructor's BrandID default and is what
        /// GetDiscountsByBrandID treats as applying to every brand.
        /// </summary>
        public const int NonBrandSpecificBrandID = -1;
        public const int DefaultBrandID = 0;
        public const string DEFAULT_PROFILE_CODE_NAME = "DEFAULT_PROFILE_CODE";
        #endregion
        private const short m_iBinarySerializeVersion = 1;
        private const int SerializationVersion = 1;

        #region Binary Serialization

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Description);
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(Percent);
            writer.Write(BrandID);
            writer.WriteOptimized((int)(AutoGenerated));
            BaseSerializationHelper.GetBinarySerialization(writer, PricingModifiers);
            return SerializationWriter.ReturnData(writer, CalledFromParent);

        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A stream whose leading version differs from 1 is rejected before any field is read.
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
            {
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));
            }
            {
                Description = reader.ReadString();
                ID = reader.ReadGuid();
                Name = reader.ReadString();
                Percent = reader.ReadDouble();
                BrandID = reader.ReadInt32();
                AutoGenerated = (AutoGeneratedTypes)(reader.ReadOptimizedInt32());
                // Replaces the whole modifier list with the one read from the stream.
                PricingModifiers = BaseSerializationHelper.LoadBinarySerialization(reader);
            }
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    public class DiscountCodeList : ZALDETIAArrayList
    {
        private const int SerializationVersion = 1;
        private const short m_iBinarySerializeVersion = 1;
        #region Constructors
        public DiscountCodeList() : base() { }
        public DiscountCodeList(Int32 capacity) : base(capacity) { }
        public DiscountCodeList(System.Collections.ICollection collection) : base(collection) { }
        /// <summary>
        /// Overload to provide back a duplicate list.
        /// </summary>
        public DiscountCodeList(DiscountCodeList ListToClone): base(ListToClone.Count)
        {
            // Each code is cloned, so the new list shares no DiscountCode objects with
            // ListToClone; the base constructor's argument only presizes capacity.
            foreach (DiscountCode discount in ListToClone)
            {
                this.Add((DiscountCode)discount.Clone());
            }
        }
        #endregion
        #region Properties
        /// <summary>
        /// Typed index access; it throws InvalidCastException if the slot holds another type.
        /// </summary>
        public new DiscountCode this[int indexin]
        {
            get { return (DiscountCode)base[indexin]; }
            set { base[indexin] = value; }
        }
        #endregion

        #region Methods
        public string GetSerialization()
        {
            return GetSerialization(true);
        }

        public string GetSerialization(bool IncludeIDs)
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter, IncludeIDs);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }

        /// <summary>
        /// Writes a DiscountCodeList element with one discountcode element per item; IncludeIDs is
        /// passed to every item, so IDs are written for all items or for none.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool IncludeIDs)
        {
            myXmlTextWriter.WriteStartElement("DiscountCodeList");
            foreach (DiscountCode obj in this)
            {
                obj.GetSerialization(myXmlTextWriter, IncludeIDs);
            }
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string sXML)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            var myNode = xDoc.DocumentElement;
            this.LoadSerialization(myNode);
        }

        /// <summary>
        /// Every child node becomes a new DiscountCode appended to the list.
        /// DiscountCode.LoadSerialization skips non-element grandchildren, but a non-element child
        /// here still produces a default code.
        /// </summary>
        public void LoadSerialization(XmlNode listNode)
        {
            foreach (XmlNode node in listNode.ChildNodes)
            {
                var dc = new DiscountCode();
                dc.LoadSerialization(node);
                this.Add(dc);
            }
        }

        /// <summary>
        /// Stops at the first code with that BrandID; an empty list returns false.
        /// </summary>
        public bool ContainsBrand(int BrandID)
        {
            foreach (DiscountCode dc in this)
            {
                if (dc.BrandID.Equals(BrandID))
                {
                    return true;
                }
            }

            return false;
        }

        public DiscountCodeList GetDiscountsByBrandID(int BrandID)
        {
            return GetDiscountsByBrandID(BrandID, false);
        }

        /// <summary>
        /// Returns a new list holding the same DiscountCode objects, not copies. For example, with
        /// BrandID 5 and IncludeNonBrandSpecific true, codes with BrandID 5 or -1 are returned in
        /// their original order.
        /// </summary>
        public DiscountCodeList GetDiscountsByBrandID(int BrandID, bool IncludeNonBrandSpecific)
        {
            var Items = new DiscountCodeList();

            foreach (DiscountCode dc in this)
            {
                if (dc.BrandID.Equals(BrandID) ||
                    (IncludeNonBrandSpecific && dc.BrandID.Equals(DiscountCode.NonBrandSpecificBrandID)))
                {
                    Items.Add(dc);
                }
            }
            return Items;
        }

        /// <summary>
        /// Returns a new list and leaves this one unchanged. LINQ orderby is a stable sort, so
        /// codes with equal BrandID keep their relative order; for example, brands 3, -1, 3 come
        /// back as -1, 3, 3.
        /// </summary>
        public DiscountCodeList SortByBrandID()
        {
            var items = new System.Collections.Generic.List<DiscountCode>();
            foreach (DiscountCode dc in this)
            {
                items.Add(dc);
            }
            var sortedItems = from i in items
                              orderby i.BrandID
                              select i;
            var thisSorted = new DiscountCodeList();
            foreach (DiscountCode dc in sortedItems)
            {
                thisSorted.Add(dc);
            }
            return thisSorted;
        }

        /// <summary>
        /// Sorts this list in place by Name, with a stable sort that keeps the order of equal
        /// names.
        /// </summary>
        public void SortByName()
        {

            // Copying into a separate List first is what allows Clear below. The query is deferred
            // and reads from items, so emptying this list does not empty the source being sorted.
            var items = new System.Collections.Generic.List<DiscountCode>();
            foreach (DiscountCode dc in this)
            {
                items.Add(dc);
            }
            var sortedItems =
                from i in items
                orderby i.Name
                select i;
            this.Clear();
            foreach (DiscountCode dc in sortedItems)
            {
                this.Add(dc);
            }
        }
        #endregion
        #region Overrides
        protected override Int16 BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(DiscountCode); } }
        #endregion
    }

    /// <summary>
    /// List of NameID items with the same XML pattern as the other lists, using the generic base
    /// class for typed storage.
    /// </summary>
    public class NameIDList : WELLERIABinarySerializationList<NameID>
    {
        #region Methods
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }
        /// <summary>
        /// Writes a NameIDList element with each item's own element inside it, in list order.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("NameIDList");
            foreach (NameID item in this)
            {
                item.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            this.LoadSerialization(xDoc.DocumentElement);
        }
        /// <summary>
        /// Each child of node becomes a new NameID appended to the list; existing items are kept.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode listNode in node.ChildNodes)
            {
                var item = new NameID();
                item.LoadSerialization(listNode);
                this.Add(item);
            }
        }
        #endregion Methods

        #region Overrides
        private const short m_iBinarySerializeVersion = 1;
        protected override Int16 BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(NameID); } }
        #endregion
    }
}
