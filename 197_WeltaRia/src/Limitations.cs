/*
 * Holds item master extract records that can be deep-copied, a remotable limitation record, and
 * lists of limitation values keyed by product combination. A limitation carries a level, type and
 * source, and setting its source reference re-derives the source category from the reference's
 * runtime type. A list of limitations round-trips through an XML string, but only message, level,
 * source, type and source object ID are written and read back. LimitationValueList filters values
 * into new lists that share the same item references, or returns the first value that matches
 * exactly.
 */
namespace WeltaRia
{
    using ZALDETIA.CommonLibrary;
    using WeltaRia;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using System.Xml;

    /// <summary>
    /// Flat record of one item's code, cost parts, volume, weight, waste factor, special-order flag
    /// and group, plus two free text fields.
    /// </summary>
    public class ItemMasterExtract
    {
        public int ID { get; set; }

        public string Code { get; set; }

        public float Cost { get; set; }

        public float LaborCost { get; set; }

        public float OverheadCost { get; set; }

        public float Volume { get; set; }

        public float Weight { get; set; }

        public float WasteFactor { get; set; }

        public bool SpecialOrder { get; set; }

        public int GroupID { get; set; }

        public string GroupName { get; set; }

        public string ExtraField1 { get; set; }

        public string ExtraField2 { get; set; }

        /// <summary>
        /// Chains to the full constructor so a blank extract has ID and GroupID of -1, empty
        /// strings, zero numbers and SpecialOrder false.
        /// </summary>
        public ItemMasterExtract() : this(-1, string.Empty, 0.0f, 0.0f, 0.0f, 0.0f, 0.0f, 0.0f, false, -1, string.Empty, string.Empty, string.Empty) { }

        public ItemMasterExtract(int iID, string sCode, float fCost, float fLaborCost, float fOverheadCost, float fVolume, float fWeight, float fWasteFactor, bool bSpecialOrder, int iGroupID, string sGroupName, string sExtraField1, string sExtraField2)
        {
            this.Code = sCode;
            this.Cost = fCost;
            this.GroupID = iGroupID;
            this.GroupName = sGroupName;
            this.ID = iID;
            this.LaborCost = fLaborCost;
            this.OverheadCost = fOverheadCost;
            this.SpecialOrder = bSpecialOrder;
            this.Volume = fVolume;
            this.WasteFactor = fWasteFactor;
            this.Weight = fWeight;
            this.ExtraField1 = sExtraField1;
            this.ExtraField2 = sExtraField2;
        }

        /// <summary>
        /// Copies every property into a new instance; the parameterless constructor's defaults run
        /// first and are then overwritten by the initializer.
        /// </summary>
        public ItemMasterExtract Clone()
        {
            return new ItemMasterExtract
            {
                Code = this.Code,
                Cost = this.Cost,
                GroupID = this.GroupID,
                GroupName = this.GroupName,
                ID = this.ID,
                LaborCost = this.LaborCost,
                OverheadCost = this.OverheadCost,
                SpecialOrder = this.SpecialOrder,
                Volume = this.Volume,
                WasteFactor = this.WasteFactor,
                Weight = this.Weight,
                ExtraField1 = this.ExtraField1,
                ExtraField2 = this.ExtraField2
            };
        }
    }

    /// <summary>
    /// Clone builds a new list and clones each entry in order, so editing an entry in the copy
    /// leaves the original entry unchanged; every entry must be non-null.
    /// </summary>
    public class ItemMasterExtractList : System.Collections.Generic.List<WeltaRia.ItemMasterExtract>
    {
        public ItemMasterExtractList Clone()
        {
            ItemMasterExtractList newList = new ItemMasterExtractList();

            foreach (ItemMasterExtract entry in this)
            {
                newList.Add(entry.Clone());
            }

            return newList;
        }
    }

    /// <summary>
    /// One reported limitation with its message, severity and what raised it; it derives from
    /// MarshalByRefObject so remote callers work through a proxy.
    /// </summary>
    public class Limitations : System.MarshalByRefObject
    {
        /// <summary>
        /// Message, Location, ReferenceToSource and SourceInfo stay null and the enum fields take
        /// their zero values; the question lists start empty rather than null.
        /// </summary>
        public Limitations()
        {
            this.sourceObjectID = System.Guid.Empty;
            this.SourceWindowQuestions = new QuestionList(0);
            this.SourceWrappingQuestions = new QuestionList(0);
            this.DisplayInLimitationPreview = true;
        }

        /// <summary>
        /// A null lease under .NET remoting never expires, so the object is not collected while a
        /// remote client still holds a proxy to it.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }


        /// <summary>
        /// Written as the Version attribute of the root element by GetSerialization;
        /// LoadSerialization does not read it.
        /// </summary>
        private const int SerializationVersion = 1;


        private string message;
        public string Message
        {
            get { return this.message; }
            set { this.message = value; }
        }


        public string Location { get; set; }


        private LimitationTypes limitationtype;
        public LimitationTypes LimitationType
        {
            get { return this.limitationtype; }
            set { this.limitationtype = value; }
        }


        private LimitationLevels limitationlevel;
        public LimitationLevels LimitationLevel
        {
            get { return this.limitationlevel; }
            set { this.limitationlevel = value; }
        }


        private LimitationSources limitationsource;
        public LimitationSources LimitationSource
        {
            get { return this.limitationsource; }
            set { this.limitationsource = value; }
        }


        private object referencetosource;
        public object ReferenceToSource
        {
            get { return this.referencetosource; }
            // Setting the reference overwrites LimitationSource: a Dimension gives Dimensions, a
            // Question gives Question, and anything else, null included, gives Other. Set
            // LimitationSource after this property if a different value must stick.
            set
            {
                this.referencetosource = value;

                if (this.referencetosource is Dimension)
                {
                    this.limitationsource = LimitationSources.Dimensions;
                }
                else if (this.referencetosource is Question)
                {
                    this.limitationsource = LimitationSources.Question;
                }
                else
                {
                    this.limitationsource = LimitationSources.Other;
                }
            }
        }


        public QuestionList SourceWindowQuestions { get; private set; }
        /// <summary>
        /// A null array keeps the current list; otherwise the list is replaced and null entries are
        /// skipped. With three questions of which one is null, the list holds two. Because of
        /// params, calling with no arguments yields an empty list.
        /// </summary>
        public void SetSourceWindowQuestions(params Question[] sources)
        {
            if (sources != null)
            {
                this.SourceWindowQuestions = new QuestionList(sources.Length);
                foreach (Question question in sources)
                {
                    if (question != null)
                    {
                        this.SourceWindowQuestions.Add(question);
                    }
                }
            }
        }

        public QuestionList SourceWrappingQuestions { get; private set; }
        /// <summary>
        /// Same replace-and-skip-nulls rule as SetSourceWindowQuestions, but the caller must pass
        /// an array.
        /// </summary>
        public void SetSourceWrappingQuestions(Question[] sources)
        {
            if (sources != null)
            {
                this.SourceWrappingQuestions = new QuestionList(sources.Length);
                foreach (Question question in sources)
                {
                    if (question != null)
                    {
                        this.SourceWrappingQuestions.Add(question);
                    }
                }
            }
        }

        private object sourceInfo;
        public object SourceInfo
        {
            get { return this.sourceInfo; }
            set { this.sourceInfo = value; }
        }

        private System.Guid sourceObjectID;
        public System.Guid SourceObjectID
        {
            get { return this.sourceObjectID; }
            set { this.sourceObjectID = value; }
        }

        public bool DisplayInLimitationPreview { get; set; }

        /// <summary>
        /// True only for CannotBuild, Error, Fatal and MustCreateBackOrder; every other level is
        /// not a hard stop.
        /// </summary>
        public bool IsHardStop
        {
            get
            {
                switch (this.limitationlevel)
                {
                    case WeltaRia.LimitationLevels.CannotBuild:
                    case WeltaRia.LimitationLevels.Error:
                    case WeltaRia.LimitationLevels.Fatal:
                    case WeltaRia.LimitationLevels.MustCreateBackOrder:
                        return true;

                    default:
                        return false;
                }
            }
        }

        /// <summary>
        /// Anything that is not a Limitations, null included, is unequal. Strings compare by value,
        /// ReferenceToSource by reference, and the question lists and SourceInfo are not compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            bool retVal = true;

            if (obj is Limitations)
            {
                Limitations other = obj as Limitations;
                retVal &= this.LimitationLevel == other.LimitationLevel;
                retVal &= this.LimitationSource == other.LimitationSource;
                retVal &= this.LimitationType == other.LimitationType;
                retVal &= this.Location == other.Location;
                retVal &= this.Message == other.Message;
                retVal &= this.ReferenceToSource == other.ReferenceToSource;
                retVal &= this.SourceObjectID == other.SourceObjectID;
                retVal &= this.DisplayInLimitationPreview == other.DisplayInLimitationPreview;
            }
            else
            {
                return false;
            }

            return retVal;
        }

        /// <summary>
        /// Returns null rather than an empty document when the list has no entries. Each element is
        /// cast to Limitations, and the enums are written as their integer values. Location,
        /// ReferenceToSource, SourceInfo, the question lists and DisplayInLimitationPreview are not
        /// stored.
        /// </summary>
        public static string GetSerialization(ArrayList alLimitations)
        {
            if (alLimitations.Count > 0)
            {
                var sb = new StringBuilder();
                // Writer settings come from the shared helper, so encoding and formatting are
                // decided there.
                XmlWriter wr = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                wr.WriteStartElement("Limitations");
                wr.WriteAttributeString("Version", SerializationVersion.ToString());

                foreach (Limitations limit in alLimitations)
                {
                    wr.WriteStartElement("limitation");

                    wr.WriteStartElement("message");
                    wr.WriteString(limit.Message);
                    wr.WriteEndElement();

                    wr.WriteStartElement("limitationlevel");
                    wr.WriteString(Convert.ToInt32(limit.LimitationLevel).ToString());
                    wr.WriteEndElement();

                    wr.WriteStartElement("limitationsource");
                    wr.WriteString(Convert.ToInt32(limit.LimitationSource).ToString());
                    wr.WriteEndElement();

                    wr.WriteStartElement("limitationtype");
                    wr.WriteString(Convert.ToInt32(limit.LimitationType).ToString());
                    wr.WriteEndElement();

                    wr.WriteStartElement("SourceObjectID");
                    // Guid.ToString gives the hyphenated form, which the Guid constructor in
                    // LoadSerialization parses back.
                    wr.WriteString(limit.SourceObjectID.ToString());
                    wr.WriteEndElement();

                    wr.WriteEndElement();
                }

                wr.WriteEndElement();
                // Flushing and closing before reading the builder makes sure the buffered end tags
                // are in the returned string.
                wr.Flush();
                wr.Close();

                return sb.ToString();
            }
            return null;
        }

        /// <summary>
        /// Each child of the root element becomes one Limitations in document order; a root with no
        /// children returns an empty list. Every child must contain all five elements, or
        /// SelectSingleNode returns null and reading InnerText throws. Fields that are not stored
        /// keep their constructor defaults, so DisplayInLimitationPreview comes back true.
        /// </summary>
        public static ArrayList LoadSerialization(string sXML)
        {
            ArrayList alOut = new ArrayList();

            XmlDocument xdoc = new XmlDocument();
            xdoc.LoadXml(sXML);

            foreach (XmlNode limitationnode in xdoc.DocumentElement.ChildNodes)
            {
                Limitations limit = new Limitations();
                XmlNode node;

                node = limitationnode.SelectSingleNode("message");
                limit.Message = node.InnerText;

                node = limitationnode.SelectSingleNode("limitationlevel");
                limit.LimitationLevel = (LimitationLevels)int.Parse(node.InnerText);

                node = limitationnode.SelectSingleNode("limitationsource");
                // The stored source number is restored directly, while ReferenceToSource stays
                // null and does not re-derive the source.
                limit.limitationsource = (LimitationSources)int.Parse(node.InnerText);

                node = limitationnode.SelectSingleNode("limitationtype");
                limit.LimitationType = (LimitationTypes)int.Parse(node.InnerText);

                node = limitationnode.SelectSingleNode("SourceObjectID");
                limit.SourceObjectID = new Guid(node.InnerText);

                alOut.Add(limit);
            }

            return alOut;
        }
    }

    /// <summary>
    /// One value of a limitation for a specific series, product type, shape, base product type and
    /// configuration. ID, LimitationID and BackendName are fixed at construction; the constructor
    /// defaults are series 0, NotSpecified product types, Standard configuration, NotSet shape, a
    /// null Value and SingleValue type.
    /// </summary>
    public class LimitationValue
    {
        private int                 m_iID;
        private int                 m_iSeriesID;
        private WindowTypes         m_iShape;
        private ProductTypes        m_iPType;
        private ProductTypes        m_iBasePType;
        private ProductConfigurations   m_iPConf;
        private string              m_sValue;
        private int                 m_iLimitID;
        private string              m_sLimitName;
        private LimitationTypes     m_iLimType;
        /// <summary>
        /// Starts false and is only changed through NeedsUpdating; nothing in this class sets it.
        /// </summary>
        private bool                m_bNeedUpdating;

        public LimitationValue(int LimitationValueID, int LimitationID, string LimitationName)
        {
            m_iID = LimitationValueID;
            m_iLimitID = LimitationID;
            m_sLimitName = LimitationName;

            m_iPType = ProductTypes.NotSpecified;
            m_iSeriesID = 0;
            m_iBasePType = ProductTypes.NotSpecified;
            m_iPConf = ProductConfigurations.Standard;
            m_iShape = WindowTypes.NotSet;
            m_sValue = null;

            m_iLimType = LimitationTypes.SingleValue;
        }

        public LimitationTypes LimitationType
        {
            get { return m_iLimType; }
            set { m_iLimType = value; }
        }

        public int ID
        {
            get { return m_iID; }
        }

        public int SeriesID
        {
            get { return m_iSeriesID; }
            set { m_iSeriesID = value; }
        }

        public WindowTypes Shape
        {
            get { return m_iShape; }
            set { m_iShape = value; }
        }

        public ProductTypes ProductType
        {
            get { return m_iPType; }
            set { m_iPType = value; }
        }

        public ProductTypes BaseProductType
        {
            get { return m_iBasePType; }
            set { m_iBasePType = value; }
        }

        public ProductConfigurations ProductConfiguration
        {
            get { return m_iPConf; }
            set { m_iPConf = value; }
        }

        public int LimitationID
        {
            get { return m_iLimitID; }
        }

        public string BackendName
        {
            get { return m_sLimitName; }
        }

        /// <summary>
        /// Gets and sets the 'Value' of this LimitationValue object.
        /// </summary>
        public string Value
        {
            get { return m_sValue; }
            set { m_sValue = value; }
        }

        public bool NeedsUpdating
        {
            get { return this.m_bNeedUpdating; }
            set { this.m_bNeedUpdating = value; }
        }
    }

    /// <summary>
    /// The SubSet overloads return new lists that hold the same LimitationValue references, so
    /// editing an item through a subset also changes it in the source list.
    /// </summary>
    public class LimitationValueList : System.Collections.Generic.List<WeltaRia.LimitationValue>
    {
        public LimitationValueList()
            : base() { }

        public LimitationValueList(int Capacity)
            : base(Capacity) { }

        /// <summary>
        /// Keeps every value whose LimitationID matches, in source order; the new list reserves the
        /// source list's capacity.
        /// </summary>
        public LimitationValueList SubSet(int LimitationID)
        {
            LimitationValueList retVal = new LimitationValueList(this.Capacity);

            foreach (LimitationValue lvitem in this)
            {
                if (lvitem.LimitationID == LimitationID)
                {
                    retVal.Add(lvitem);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Matches BackendName with a case-insensitive ordinal compare, so "MaxWidth" matches
        /// "maxwidth"; every item needs a non-null BackendName, or the Equals call throws.
        /// </summary>
        public LimitationValueList SubSet(string LimitationName)
        {
            LimitationValueList retVal = new LimitationValueList(this.Capacity);

            foreach (LimitationValue lvitem in this)
            {
                if (lvitem.BackendName.Equals(LimitationName, StringComparison.OrdinalIgnoreCase))
                {
                    retVal.Add(lvitem);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Keeps every value with the given LimitationType, in source order.
        /// </summary>
        public LimitationValueList SubSet(LimitationTypes Type)
        {
            LimitationValueList retVal = new LimitationValueList(this.Capacity);

            foreach (LimitationValue lvitem in this)
            {
                if (lvitem.LimitationType == Type)
                {
                    retVal.Add(lvitem);
                }
            }

            return retVal;
        }

        /// <summary>
        /// All five criteria must be equal. NotSpecified or series 0 are compared like any other
        /// value, not treated as wildcards. The first match in list order is returned, or null if
        /// none matches.
        /// </summary>
        public LimitationValue FirstMatchExact(int SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf)
        {
            foreach (LimitationValue lvitem in this)
            {
                if (lvitem.SeriesID == SeriesID &&
                    lvitem.ProductType == PType &&
                    lvitem.Shape == Shape &&
                    lvitem.ProductConfiguration == PConf &&
                    lvitem.BaseProductType == BasePType)
                {
                    return lvitem;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns only the first value with this LimitationID, or null if there is none;
        /// SubSet(int) returns all of them.
        /// </summary>
        public LimitationValue FirstMatchLimitationID(int ID)
        {
            foreach (LimitationValue lvitem in this)
            {
                if (lvitem.LimitationID == ID)
                {
                    return lvitem;
                }
            }
            return null;
        }
    }
}
