/*
 * Holds one named pricing entry, such as a price mod or a discount. Its value is kept both as a
 * string and as a parsed double, and its original value is kept the same way. It also carries
 * visibility, custom and override flags, an item number and quantity, an override type, a sequence
 * id, a grouper key and a promotion id. Every constructor chains into the last one, which either
 * parses the strings or takes the given doubles as they are. The fields are written and read
 * either as XML elements with a Value attribute or in a fixed binary order with a version check;
 * both formats write numbers rounded to four decimals in the invariant culture.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Xml;
using System.Globalization;

using WeltaRia.WebCommon;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;

namespace ZALDETIA.CommonLibrary.NameValue;

public class clsNameValueVisible : WELLERIABinarySerialization, ICloneable
{
    #region Constructors

    /// <summary>
    /// An empty, invisible, non-custom item; the empty value gives a ValueD of 0.
    /// </summary>
    public clsNameValueVisible()
        : this("", "", false, false)
    {

    }

    public clsNameValueVisible(string n, string v)
        : this(n, v, false, false)
    {
    }

    public clsNameValueVisible(string n, string v, bool b)
        : this(n, v, b, false)
    {
    }

    public clsNameValueVisible(string n, string v, bool b, bool custom)
        : this(n, v, b, custom, false)
    {
    }

    /// <summary>
    /// The OverRide argument is passed on; every shorter overload builds an item with Override
    /// false.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide)
        : this(n, v, b, custom, OverRide, v)
    {
    }

    /// <summary>
    /// OverRide and the original-value argument are both passed on; shorter overloads use the
    /// value v as the original value.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on)
        : this(n, v, b, custom, OverRide, on, string.Empty, 0F)
    {
    }

    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber)
        : this(n, v, b, custom, OverRide, on, ItemNumber, 0F)
    {
    }

    /// <summary>
    /// Quantity is passed on; shorter overloads use 0 and an empty item number.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber, float modQuantity)
        : this(n, v, b, custom, OverRide, on, ItemNumber, modQuantity, PriceModOverrideType.Unknown)
    {
    }

    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber, float modQuantity, PriceModOverrideType ModOverrideType)
        : this(n, v, b, custom, OverRide, on, ItemNumber, modQuantity, ModOverrideType, -1)
    {
    }

    /// <summary>
    /// SequenceID is passed on; items built through any shorter overload get -1.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber, float modQuantity, PriceModOverrideType ModOverrideType, int SequenceID)
        : this(n, v, b, custom, OverRide, on, ItemNumber, modQuantity, ModOverrideType, SequenceID, null, double.NaN)
    {
    }

    /// <summary>
    /// SequenceID, Grouper and ValueD are passed on; a NaN ValueD means the value is parsed from v.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber, float modQuantity, PriceModOverrideType ModOverrideType, int SequenceID, string Grouper, double ValueD)
        : this(n, v, b, custom, OverRide, on, ItemNumber, modQuantity, ModOverrideType, SequenceID, Grouper, ValueD, double.NaN)
    {
    }

    /// <summary>
    /// A NaN valueD or originalValueD means the matching string is parsed through its property
    /// setter. Any other double is stored beside the string as given, with no parsing, which lets
    /// Clone copy an item exactly without culture or rounding effects. PromotionID stays 0 and no
    /// translation is cached.
    /// </summary>
    public clsNameValueVisible(string n, string v, bool b, bool custom, bool OverRide, string on, string ItemNumber, float modQuantity, PriceModOverrideType ModOverrideType, int SequenceID, string Grouper, double valueD, double originalValueD)
    {
        name = n;

        if (double.IsNaN(valueD))
        {
            Value = v;
        }
        else
        {
            val = v;
            m_dVal = valueD;
        }

        visible = b;

        m_bCustom = custom;

        m_bOverride = OverRide;

        if (double.IsNaN(originalValueD))
        {
            OriginalValue = on;
        }
        else
        {
            m_sorigval = on;
            m_dOVal = originalValueD;
        }

        m_sModItemNumber = ItemNumber;

        m_fModQuantity = modQuantity;

        m_eModOverrideType = ModOverrideType;

        m_iSequenceID = SequenceID;

        // Goes through the setter, so a null grouper is stored as empty.
        this.Grouper = Grouper;
    }

    #endregion

    #region Properties

    /// <summary>
    /// Setting a name clears the cached translation, so DisplayName looks it up again.
    /// </summary>
    public string Name
    {
        get
        {
            return name;
        }
        set
        {
            name = value;
            m_sTranslationName = null;
        }
    }

    public string Value
    {
        get
        {
            return val;
        }
        set
        {
            val = value;
            m_dVal = 0;
            if (val != null && val.Length > 0)
            {
                try
                {
                    m_dVal = Convert.ToDouble(val);
                }
                catch { }
            }
        }
    }

    /// <summary>
    /// Setting the double rewrites the string with double.ToString in the current culture, so Value
    /// and ValueD stay in step.
    /// </summary>
    public double ValueD
    {
        get
        {
            return m_dVal;
        }
        set
        {
            m_dVal = value;
            val = value.ToString();
        }
    }
    public bool Visible
    {
        get
        {
            return visible;
        }
        set
        {
            visible = value;
        }
    }

    public bool Custom
    {
        get
        {
            return m_bCustom;
        }
        set
        {
            m_bCustom = value;
        }
    }

    public bool Override
    {
        get
        {
            return m_bOverride;
        }
        set
        {
            m_bOverride = value;
        }
    }

    /// <summary>
    /// Parsed the same way as Value: null, empty or unparsable text gives 0.
    /// </summary>
    public string OriginalValue
    {
        get
        {
            return m_sorigval;
        }
        set
        {
            m_sorigval = value;
            m_dOVal = 0;
            if (m_sorigval != null && m_sorigval.Length > 0)
            {
                try
                {
                    m_dOVal = Convert.ToDouble(m_sorigval);
                }
                catch { }
            }
        }
    }

    /// <summary>
    /// Falls back to ValueD only when no original string is set, e.g. no original and a value of
    /// 250 returns 250. An original of "0" returns 0, not the current value.
    /// </summary>
    public double OriginalValueD
    {
        get
        {
            double value = 0;
            if (m_sorigval == null || m_sorigval.Length == 0)
            {
                value = ValueD;
            }
            else
            {
                value = m_dOVal;
            }
            return value;
        }
    }

    public string ModItemNumber
    {
        get
        {
            return m_sModItemNumber;
        }
        set
        {
            m_sModItemNumber = value;
        }
    }

    public float ModQuantity
    {
        get
        {
            return m_fModQuantity;
        }
        set
        {
            m_fModQuantity = value;
        }
    }

    public PriceModOverrideType ModOverrideType
    {
        get
        {
            return m_eModOverrideType;
        }
        set
        {
            m_eModOverrideType = value;
        }
    }

    public int SequenceID
    {
        get
        {
            return m_iSequenceID;
        }
        set
        {
            m_iSequenceID = value;
        }
    }

    /// <summary>
    /// Null is stored as empty, so grouping and string compares see "" rather than null.
    /// </summary>
    public string Grouper
    {
        get
        {
            return m_sGrouper;
        }
        set
        {
            if (value == null)
            {
                m_sGrouper = string.Empty;
            }
            else
            {
                m_sGrouper = value;
            }
        }
    }

    /// <summary>
    /// Gets or sets the (if applicable) promotion identifier for the pricemethod/adjust identified by this clsNameValueVisible
    /// </summary>
    public Int32 PromotionID { get; set; }

    /// <summary>
    /// The translation is looked up once with the current culture's LCID and then cached; an empty
    /// result falls back to Name. A later culture change does not refresh it until Name is set.
    /// </summary>
    public string DisplayName
    {
        get
        {
            if (m_sTranslationName == null)
            {
                m_sTranslationName = TranslationHelper.TranslateName(CultureInfo.CurrentCulture.LCID, Name);
            }
            if (m_sTranslationName == string.Empty)
            {
                return name;
            }
            else
            {
                return m_sTranslationName;
            }
        }
    }

    #endregion

    #region and Data

    /// <summary>
    /// The first field in the binary form; LoadBinarySerialization throws when the stored version
    /// differs.
    /// </summary>
    private const short m_iBinarySerializeVersion = 1;

    private string name;

    private string val;

    private bool visible;

    private bool m_bCustom;

    private bool m_bOverride;

    private string m_sorigval;

    private string m_sModItemNumber;

    private float m_fModQuantity;

    private PriceModOverrideType m_eModOverrideType;

    private int m_iSequenceID;

    private string m_sGrouper;

    /// <summary>
    /// Parsed form of val, kept in step by the Value and ValueD setters.
    /// </summary>
    private double m_dVal;

    /// <summary>
    /// Null means not looked up yet; empty means the lookup gave nothing and Name is shown.
    /// </summary>
    private string m_sTranslationName;

    /// <summary>
    /// Parsed form of m_sorigval, read by OriginalValueD only when that string is non-empty.
    /// </summary>
    private double m_dOVal;

    #endregion Instance and Data

    #region Methods

    #region ICloneable Members

    /// <summary>
    /// Uses the full constructor with both doubles, so nothing is reparsed. PromotionID and the
    /// cached translation are copied afterwards, since no constructor takes them.
    /// </summary>
    public object Clone()
    {
        return new clsNameValueVisible(name, val, visible, m_bCustom, m_bOverride, m_sorigval, m_sModItemNumber, m_fModQuantity, m_eModOverrideType, m_iSequenceID, m_sGrouper, m_dVal, m_dOVal)
        {
            PromotionID = this.PromotionID,
            m_sTranslationName = m_sTranslationName
        };
    }

    #endregion ICloneable Members

    /// <summary>
    /// Each field becomes a child element whose value sits in a Value attribute. ValueD and
    /// OriginalValueD are rounded to four decimals in the invariant culture, e.g. 12.345678 writes
    /// "12.3457". When no original is set, the current value is written as the original. Booleans
    /// come out as "True" or "False".
    /// </summary>
    public void WriteSerialization(string ElementName, XmlWriter myXmlTextWriter, bool IsPriceMod)
    {
        myXmlTextWriter.WriteStartElement(ElementName);

        myXmlTextWriter.WriteStartElement("name");
        myXmlTextWriter.WriteAttributeString("Value", Name);
        myXmlTextWriter.WriteEndElement();//Name

        myXmlTextWriter.WriteStartElement("value");
        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(Math.Round(ValueD, 4), CultureInfo.InvariantCulture));
        myXmlTextWriter.WriteEndElement();//Value

        myXmlTextWriter.WriteStartElement("visible");
        myXmlTextWriter.WriteAttributeString("Value", Visible.ToString());
        myXmlTextWriter.WriteEndElement();//Visible

        myXmlTextWriter.WriteStartElement("custom");
        myXmlTextWriter.WriteAttributeString("Value", Custom.ToString());
        myXmlTextWriter.WriteEndElement();//Custom

        myXmlTextWriter.WriteStartElement("override");
        myXmlTextWriter.WriteAttributeString("Value", Override.ToString());
        myXmlTextWriter.WriteEndElement();//Override

        myXmlTextWriter.WriteStartElement("originalvalue");
        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(Math.Round(OriginalValueD, 4), CultureInfo.InvariantCulture));
        myXmlTextWriter.WriteEndElement();//OriginalValue

        // Item number and quantity are written only for price mods; LoadSerialization skips them
        // under the same flag.
        if (IsPriceMod)
        {
            myXmlTextWriter.WriteStartElement("moditemnumber");
            myXmlTextWriter.WriteAttributeString("Value", ModItemNumber);
            myXmlTextWriter.WriteEndElement();//ModItemNumber

            myXmlTextWriter.WriteStartElement("ModQuantity");
            myXmlTextWriter.WriteAttributeString("Value", ModQuantity.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();//ModItemQuantity
        }
        myXmlTextWriter.WriteStartElement("ModOverrideType");
        // The override type is written as its integer value.
        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(ModOverrideType).ToString());
        myXmlTextWriter.WriteEndElement();//ModOverrideType

        myXmlTextWriter.WriteStartElement("SeqID");
        myXmlTextWriter.WriteAttributeString("Value", m_iSequenceID.ToString());
        myXmlTextWriter.WriteEndElement();//SeqID

        myXmlTextWriter.WriteStartElement("Grouper");
        myXmlTextWriter.WriteAttributeString("Value", m_sGrouper);
        myXmlTextWriter.WriteEndElement();//Grouper

        myXmlTextWriter.WriteStartElement("PromotionID");
        myXmlTextWriter.WriteAttributeString("Value", this.PromotionID.ToString());
        myXmlTextWriter.WriteEndElement();//PromotionID

        // Written only when a translation was cached and differs from Name, so loading restores
        // DisplayName without a lookup.
        if (m_sTranslationName != null && m_sTranslationName != Name)
        {
            myXmlTextWriter.WriteStartElement("DisplayName");
            myXmlTextWriter.WriteAttributeString("Value", m_sTranslationName);
            myXmlTextWriter.WriteEndElement();//DisplayName
        }

        myXmlTextWriter.WriteEndElement();
    }

    public void LoadSerialization(XmlNode rootNode, bool IsPriceMod)
    {
        // Numbers are read in the invariant culture unless the element carries a CultureInfo
        // attribute naming another culture.
        IFormatProvider formatInfo = CultureInfo.InvariantCulture;
        if (rootNode.Attributes != null && rootNode.Attributes.Count > 0)
        {
            var ci = rootNode.Attributes.GetNamedItem("CultureInfo");
            if (ci != null)
                formatInfo = new CultureInfo(ci.Value, true);
        }
        // ReSharper disable VariableHidesOuterVariable
        double doubleVal;
        foreach (XmlNode tmpNode in rootNode.ChildNodes)
        {
            // Only element children with at least one attribute are read, and the first attribute
            // is used whatever its name. Unknown element names are ignored, and missing ones leave
            // the current values.
            if (tmpNode.NodeType == XmlNodeType.Element && tmpNode.Attributes.Count > 0)
            {
                string val = tmpNode.Attributes[0].Value;
                switch (tmpNode.Name)
                {
                    case "name":
                        Name = val;
                        break;
                    case "value":
                        // The Value setter first parses in the current culture. If the chosen
                        // format provider also parses the text, the number is rewritten in
                        // current-culture form so the setter reads it correctly; e.g. "1.5" in
                        // invariant XML ends as 1.5 whatever the current culture is. If TryParse
                        // fails, the first result stays.
                        Value = val;
                        doubleVal = 0;
                        if (Double.TryParse(Value, NumberStyles.Float, formatInfo, out doubleVal))
                            Value = doubleVal.ToString();
                        break;
                    case "visible":
                        Visible = Convert.ToBoolean(val);
                        break;
                    case "custom":
                        Custom = Convert.ToBoolean(val);
                        break;
                    case "override":
                        Override = Convert.ToBoolean(val);
                        break;
                    case "originalvalue":
                        // Parsed the same two-step way as value.
                        OriginalValue = val;
                        doubleVal = 0;
                        if (Double.TryParse(OriginalValue, NumberStyles.Float, formatInfo, out doubleVal))
                            OriginalValue = doubleVal.ToString();
                        break;
					case "moditemnumber":
                        if (IsPriceMod)
                        {
                            ModItemNumber = val;
                        }
                        break;
                    case "ModQuantity":
                        if (IsPriceMod)
                        {
                            // Parsed with the chosen format provider; text that does not parse
                            // throws.
                            ModQuantity = float.Parse(val, formatInfo);
                        }
                        break;
                    case "ModOverrideType":
                        ModOverrideType = (PriceModOverrideType)Convert.ToInt32(val);
                        break;
                    case "SeqID":
                        SequenceID = Convert.ToInt32(val);
                        break;
                    case "Grouper":
                        // Assigned to the field directly, bypassing the setter.
                        m_sGrouper = val;
                        break;
                    case "PromotionID":
                        PromotionID = Convert.ToInt32(val);
                        break;
                    case "DisplayName":
                        m_sTranslationName = val;
                        break;
                    default:
                        break;
                }
            }
        }
        // ReSharper restore VariableHidesOuterVariable
    }

    #endregion

    #region WELLERIABinarySerialization members

    /// <summary>
    /// BitVector32.CreateMask gives consecutive bits, so Custom is 1, Override 2 and Visible 4,
    /// packed into one value. Changing this order changes the stored format.
    /// </summary>
    private static readonly int m_bitCustom = BitVector32.CreateMask();
    private static readonly int m_bitOverride = BitVector32.CreateMask(m_bitCustom);
    private static readonly int m_bitVisible = BitVector32.CreateMask(m_bitOverride);

    protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
    {
        var culture = CultureInfo.InvariantCulture;

        // The write order here defines the binary format: LoadBinarySerialization reads the same
        // fields in the same order, so both must change together.
        writer.WriteOptimized(m_iBinarySerializeVersion);
        ((BinaryWriter)writer).Write(Grouper);
        ((BinaryWriter)writer).Write(ModItemNumber);
        writer.WriteOptimized(Convert.ToInt32(ModOverrideType));
        writer.WriteObject(ModQuantity);
        ((BinaryWriter)writer).Write(Name);
        ((BinaryWriter)writer).Write(Convert.ToString(Math.Round(OriginalValueD, 4), culture));
        writer.WriteOptimized(SequenceID);
        ((BinaryWriter)writer).Write(Convert.ToString(Math.Round(ValueD, 4), culture));
        writer.WriteOptimized(PromotionID);
        writer.WriteOptimized(m_sTranslationName);
        writer.WriteOptimized(GetBinarySerializationBitFlags());
        return SerializationWriter.ReturnData(writer, CalledFromParent);
    }

    protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
    {
        var culture = CultureInfo.InvariantCulture;
        // The version is checked before any field is read.
        if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
        {
            throw new Exception(SerializationReader.GetVersionMismatchMessage());
        }
        Grouper = ((BinaryReader)reader).ReadString();
        ModItemNumber = ((BinaryReader)reader).ReadString();
        ModOverrideType = (PriceModOverrideType)reader.ReadOptimizedInt32();
        ModQuantity = (float)reader.ReadObject();
        Name = ((BinaryReader)reader).ReadString();
        OriginalValue = ((BinaryReader)reader).ReadString();
        double doubleVal = default(double);
        // Parsed back from the invariant string and rewritten in current-culture form, so the
        // OriginalValue setter gets the right number; Value below works the same way.
        if (Double.TryParse(OriginalValue, NumberStyles.Float, culture, out doubleVal))
            OriginalValue = doubleVal.ToString();
        SequenceID = reader.ReadOptimizedInt32();
        Value = ((BinaryReader)reader).ReadString();
        doubleVal = default(double);
        if (Double.TryParse(Value, NumberStyles.Float, culture, out doubleVal))
            Value = doubleVal.ToString();

        PromotionID = reader.ReadOptimizedInt32();
        this.m_sTranslationName = reader.ReadOptimizedString();
        ReadBinarySerializationBitFlags(reader.ReadOptimizedBitVector32());

        // The reader is closed only when this item was loaded on its own; when CalledFromParent is
        // true, it stays open for the caller.
        if (!CalledFromParent)
        {
            ((BinaryReader)reader).Close();
        }
    }

    /// <summary>
    /// Packs the three flags with the masks above into one value.
    /// </summary>
    private BitVector32 GetBinarySerializationBitFlags()
    {
        var serializationFlags = new BitVector32();
        serializationFlags[m_bitCustom] = Custom;
        serializationFlags[m_bitOverride] = Override;
        serializationFlags[m_bitVisible] = Visible;

        return serializationFlags;
    }

    /// <summary>
    /// Unpacks the flags with the same masks used for writing.
    /// </summary>
    private void ReadBinarySerializationBitFlags(BitVector32 flags)
    {
        Custom = flags[m_bitCustom];
        Override = flags[m_bitOverride];
        Visible = flags[m_bitVisible];
    }

    #endregion
}
