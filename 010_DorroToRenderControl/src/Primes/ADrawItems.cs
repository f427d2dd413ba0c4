/*
 * Base class for drawable items that carries a draw order, a GUID identity, a bill-of-materials
 * list and a small tag/value dictionary of custom drawing information. It also writes and reads
 * that shared state as XML and binary, and picks colours and brushes from a selection state and
 * render parameters. The custom-information dictionary is created on first add and reset to null
 * once it is emptied, so a null dictionary means "no entries"; serialization, cloning and lookups
 * all test for that null. Hashing runs over the binary serialization while GeneratingHashCode is
 * set, which makes GetBaseSerialization leave the ID out.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;


namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// Subclasses supply geometry (bounds, X1..Y2), GDI+ and DXF drawing, the prime type and Clone;
    /// this class holds and serializes the common state they share.
    /// </summary>
    public abstract class ADrawItems : WELLERIARenderControlBinarySerialization, IDrawItems, ICloneable
    {
        /// <summary>
        /// Sentinel meaning no draw order was assigned; GetSerialization writes no DrawOrder
        /// element while the field holds it.
        /// </summary>
        private const int DRAWORDER_NOTSET = int.MaxValue;
        private ArrayList m_alMultiLevelBOM;
        private int m_iDrawOrder;
        private Guid m_gID;
        /// <summary>
        /// Maximum number of custom-information entries; PerformAddCustomDrawingInformation refuses
        /// the 11th distinct tag.
        /// </summary>
        private const int CUSTOMDRAWINGINFORMATION_COLLECTIONLIMIT = 10;
        /// <summary>
        /// Maximum length, in characters, of both a tag and a value, enforced by
        /// ValidateCustomDrawingInformation.
        /// </summary>
        private const int CUSTOMDRAWINGINFORMATION_LENGTHLIMIT = 500;
        /// <summary>
        /// Null until the first successful add, and set back to null when the last entry is removed
        /// or the collection is cleared.
        /// </summary>
        private Dictionary<string, string> m_dctCustomDrawingInformation;

        /// <summary>
        /// Every new instance gets a fresh GUID and an empty BOM list; deserialization and
        /// FillClone may later overwrite the ID.
        /// </summary>
        public ADrawItems()
        {
            m_alMultiLevelBOM = new ArrayList();
            m_iDrawOrder = DRAWORDER_NOTSET;
            m_gID = Guid.NewGuid();
        }

        /// <summary>
        /// Chains to the default constructor first so the ID and BOM list exist, then tries to read
        /// DrawOrder. A missing entry or failed cast is swallowed and leaves the draw order at the
        /// not-set sentinel.
        /// </summary>
        protected ADrawItems(SerializationInfo info, StreamingContext c)
            :this()
        {
            try
            {
                Object obj = info.GetValue("DrawOrder", typeof(int));
                DrawOrder = (int) obj;
            }
            catch
            {
                // do nothing
            }
        }

        /// <summary>
        /// Returns false when no entries exist; a null tag with a non-null dictionary makes
        /// ContainsKey throw ArgumentNullException.
        /// </summary>
        public bool CustomDrawingInformationContainsTag(string CustomInformationTag)
        {
            bool ret = false;
            if ((m_dctCustomDrawingInformation != null) && (m_dctCustomDrawingInformation.ContainsKey(CustomInformationTag)))
            {
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// Returns string.Empty both when the dictionary is null and when the tag is absent. Values
        /// stored through the validating methods are never empty, so for those an empty result
        /// means the tag is missing.
        /// </summary>
        public string GetCustomDrawingInformationValue(string CustomInformationTag)
        {
            string ret = string.Empty;

            if (m_dctCustomDrawingInformation != null)
            {
                if (m_dctCustomDrawingInformation.ContainsKey(CustomInformationTag))
                {
                    ret = m_dctCustomDrawingInformation[CustomInformationTag];
                }
            }
            return ret;
        }


        /// <summary>
        /// A string passes if it is non-null, non-empty, at most 500 characters and not only
        /// whitespace; for example "   " fails, and so does a 501-character string.
        /// </summary>
        internal static bool ValidateCustomDrawingInformation(string CustomDrawingInformation)
        {
            return !(string.IsNullOrEmpty(CustomDrawingInformation)) && (CustomDrawingInformation.Length <= CUSTOMDRAWINGINFORMATION_LENGTHLIMIT)
                && (CustomDrawingInformation.Trim().Length > 0);
        }

        /// <summary>
        /// Succeeds only for a new tag while fewer than 10 entries exist; an existing tag keeps its
        /// old value and the call returns false.
        /// </summary>
        public bool AddCustomDrawingInformation(string CustomInformationTag, string CustomInformationValue)
        {
            return ValidateCustomDrawingInformation(CustomInformationTag) && ValidateCustomDrawingInformation(CustomInformationValue)
                && PerformAddCustomDrawingInformation(CustomInformationTag, CustomInformationValue, ref m_dctCustomDrawingInformation);
        }

        /// <summary>
        /// Reads children shaped as CustomInfo elements holding name and value elements, the layout
        /// GetSerialization writes. A null node, non-element children and elements with other names
        /// are skipped. A later CustomInfo with the same name overwrites an earlier one through
        /// AddOrUpdateCustomDrawingInformation.
        /// </summary>
        internal static void AddCustomDrawingInformationFromXml(XmlNode workNode, ref Dictionary<string, string> customDrawingInfoCollection)
        {
            if (workNode != null)
            {
                if (workNode.HasChildNodes)
                {
                    string customInformationTag = null;
                    string customInformationValue = null;

                    foreach (XmlNode nd in workNode.ChildNodes)
                    {
                        if (nd.NodeType == XmlNodeType.Element)
                        {
                            if (nd.Name == "CustomInfo")
                            {
                                // Reset for each CustomInfo so an entry missing its name or value
                                // cannot reuse the previous entry's text.
                                customInformationTag = null;
                                customInformationValue = null;
                                foreach (XmlNode custInfo in nd.ChildNodes)
                                {
                                    if (custInfo.NodeType == XmlNodeType.Element)
                                    {
                                        switch (custInfo.Name)
                                        {
                                            case "name":
                                                customInformationTag = custInfo.InnerText;
                                                break;
                                            case "value":
                                                customInformationValue = custInfo.InnerText;
                                                break;
                                        }
                                    }
                                }
                                // Entries missing either part are dropped here; length and
                                // whitespace checks happen inside
                                // AddOrUpdateCustomDrawingInformation.
                                if (!(string.IsNullOrEmpty(customInformationTag)) && (!string.IsNullOrEmpty(customInformationValue)))
                                {
                                    AddOrUpdateCustomDrawingInformation(customInformationTag, customInformationValue, ref customDrawingInfoCollection);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Static form of the add-or-update that works on a caller-supplied dictionary. It tries
        /// update first, so an existing tag is replaced even when 10 entries are already held; a
        /// new tag at 10 entries returns false.
        /// </summary>
        internal static bool AddOrUpdateCustomDrawingInformation(string customInformationTag, string customInformationValue, ref Dictionary<string, string> customDrawingInfoCollection)
        {
            return ValidateCustomDrawingInformation(customInformationTag) && ValidateCustomDrawingInformation(customInformationValue)
                        && (PerformUpdateCustomDrawingInformation(customInformationTag, customInformationValue, ref customDrawingInfoCollection)
                            || PerformAddCustomDrawingInformation(customInformationTag, customInformationValue, ref customDrawingInfoCollection));
        }

        /// <summary>
        /// Does no validation of its own; callers check tag and value first. The ref lets it create
        /// the dictionary in the caller's field, with initial capacity 10.
        /// </summary>
        internal static bool PerformAddCustomDrawingInformation(string CustomInformationTag, string CustomInformationValue, ref Dictionary<string, string> CustomDrawingInfoCollection)
        {
            if (CustomDrawingInfoCollection == null)
            {
                CustomDrawingInfoCollection = new Dictionary<string, string>(CUSTOMDRAWINGINFORMATION_COLLECTIONLIMIT);
            }

            // Duplicate tags and a full collection both return false without changing anything.
            if (!CustomDrawingInfoCollection.ContainsKey(CustomInformationTag) && (CustomDrawingInfoCollection.Keys.Count < CUSTOMDRAWINGINFORMATION_COLLECTIONLIMIT))
            {
                CustomDrawingInfoCollection.Add(CustomInformationTag, CustomInformationValue);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Only replaces an existing value; it never creates the dictionary or adds a tag.
        /// </summary>
        public bool UpdateCustomDrawingInformation(string CustomInformationTag, string CustomInformationValue)
        {
            return ValidateCustomDrawingInformation(CustomInformationTag) && ValidateCustomDrawingInformation(CustomInformationValue)
                        && PerformUpdateCustomDrawingInformation(CustomInformationTag, CustomInformationValue, ref m_dctCustomDrawingInformation);
        }

        /// <summary>
        /// Instance form of the update-then-add sequence on this item's own dictionary; returns
        /// false if either string fails validation or a new tag would exceed the 10-entry limit.
        /// </summary>
        public bool AddOrUpdateCustomDrawingInformation(string CustomInformationTag, string CustomInformationValue)
        {
            return ValidateCustomDrawingInformation(CustomInformationTag) && ValidateCustomDrawingInformation(CustomInformationValue)
                        && (PerformUpdateCustomDrawingInformation(CustomInformationTag, CustomInformationValue, ref m_dctCustomDrawingInformation) 
                            || PerformAddCustomDrawingInformation(CustomInformationTag, CustomInformationValue, ref m_dctCustomDrawingInformation));
        }

        /// <summary>
        /// Returns false when the dictionary is null or the tag is absent, leaving the reference
        /// null rather than creating a collection.
        /// </summary>
        internal static bool PerformUpdateCustomDrawingInformation(string CustomInformationTag, string CustomInformationValue, ref Dictionary<string, string> CustomDrawingInfoCollection)
        {
            if (CustomDrawingInfoCollection == null)
            {
                return false;
            }
            if (CustomDrawingInfoCollection.ContainsKey(CustomInformationTag))
            {
                CustomDrawingInfoCollection[CustomInformationTag] = CustomInformationValue;
                return true;
            }
            return false;
        }

        /// <summary>
        /// An invalid tag (empty, whitespace or over 500 characters) returns false before any
        /// lookup.
        /// </summary>
        public bool RemoveCustomDrawingInformation(string CustomInformationTag)
        {
            return ValidateCustomDrawingInformation(CustomInformationTag) && PerformRemoveCustomDrawingInformation(CustomInformationTag, ref m_dctCustomDrawingInformation);
        }

        /// <summary>
        /// Taken by ref so that removing the last entry can null the caller's field and keep the
        /// "null means none" rule.
        /// </summary>
        internal static bool PerformRemoveCustomDrawingInformation(string CustomInformationTag, ref Dictionary<string, string> CustomDrawingInfoCollection)
        {
            if ((CustomDrawingInfoCollection != null) && CustomDrawingInfoCollection.ContainsKey(CustomInformationTag))
            {
                CustomDrawingInfoCollection.Remove(CustomInformationTag);
                if (CustomDrawingInfoCollection.Keys.Count == 0)
                {
                    CustomDrawingInfoCollection = null;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns true only when a dictionary existed; afterwards the field is null, matching the
        /// state after the last removal.
        /// </summary>
        public bool ClearCustomDrawingInformation()
        {
            if (m_dctCustomDrawingInformation != null)
            {
                m_dctCustomDrawingInformation.Clear();
                m_dctCustomDrawingInformation = null;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Selection state used by the colour helpers: IsSelected may use the hot colour,
        /// IsNotSelected gets NotHotOpacity applied, and SelectedButDisplaysAsUnselected gets
        /// neither.
        /// </summary>
        internal enum HotOption
        {
            IsSelected,
            SelectedButDisplaysAsUnselected,
            IsNotSelected
        }

        public abstract RectangleF GetThisPrimeRect();

        public abstract bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot);

        public abstract void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName);

        /// <summary>
        /// Uses the layer name "Default".
        /// </summary>
        public void DrawThisPrimeDXF(ref StringBuilder sb)
        {
            DrawThisPrimeDXF(ref sb, "Default");
        }

        /// <summary>
        /// Hashes whatever GetBinarySerialization produces for this item.
        /// </summary>
        protected uint GenerateHashCodePrivate()
        {
            return HashCalculation.Hash(GetBinarySerialization());
        }

        /// <summary>
        /// Sets the flag around hashing so that GetBaseSerialization skips the ID, and the ID does
        /// not feed the base part of the hash. The finally block clears the flag even if
        /// serialization throws.
        /// </summary>
        public uint GenerateHashCode()
        {
            try
            {
                GeneratingHashCode = true;
                return GenerateHashCodePrivate();
            }
            finally
            {
                GeneratingHashCode = false;
            }
        }

        public bool GeneratingHashCode { get; set; }

        /// <summary>
        /// Builds the XML in a StringBuilder using XmlSettingHelper's writer settings. The writer
        /// is flushed and closed before the builder is read, so no buffered output is lost.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter wr = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(wr);
            wr.Flush();
            wr.Close();
            return sb.ToString();
        }


        /// <summary>
        /// Writes DrawOrder as a value attribute only when it was set, then one CustomInfoList
        /// holding a CustomInfo with name and value per entry. No list is written when the
        /// dictionary is null.
        /// </summary>
        public virtual void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // DrawOrder
            if (m_iDrawOrder != DRAWORDER_NOTSET)
            {
                myXmlTextWriter.WriteStartElement("DrawOrder");
                myXmlTextWriter.WriteAttributeString("value", m_iDrawOrder.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Custom Drawing Information
            if (m_dctCustomDrawingInformation != null)
            {
                myXmlTextWriter.WriteStartElement("CustomInfoList");
                foreach (KeyValuePair<string, string> pair in m_dctCustomDrawingInformation)
                {
                    myXmlTextWriter.WriteStartElement("CustomInfo");
                    myXmlTextWriter.WriteElementString("name", pair.Key);
                    myXmlTextWriter.WriteElementString("value", pair.Value);
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
        }

        /// <summary>
        /// Binary layout is draw order, ID (omitted while GeneratingHashCode is set), a bool for
        /// whether custom information follows, then the dictionary. ReadBaseSerialization reads the
        /// same fields in the same order and always expects the ID, so output written during
        /// hashing does not match that layout. The casts select BinaryWriter's Write overloads for
        /// the int and bool.
        /// </summary>
        protected void GetBaseSerialization(SerializationWriter writer)
        {
            ((BinaryWriter)writer).Write(m_iDrawOrder);
            if (!GeneratingHashCode)
            {
                writer.Write(ID);
            }
            bool hasCustomDrawingInformation = (m_dctCustomDrawingInformation != null);
            ((BinaryWriter)writer).Write(hasCustomDrawingInformation);
            if (hasCustomDrawingInformation)
            {
                writer.Write(m_dctCustomDrawingInformation);
            }
        }

        /// <summary>
        /// Mirrors GetBaseSerialization's order. Entries go through AddCustomDrawingInformation, so
        /// they are validated again, capped at 10 and added beside any entries already present;
        /// tags already present keep their current values.
        /// </summary>
        protected void ReadBaseSerialization(SerializationReader reader)
        {
            m_iDrawOrder = reader.ReadInt32();
            ID = reader.ReadGuid();
            if (reader.ReadBoolean())
            {
                foreach (KeyValuePair<string, string> pair in reader.ReadDictionary<string, string>())
                {
                    AddCustomDrawingInformation(pair.Key, pair.Value);
                }
            }
        }

        /// <summary>
        /// Parses the whole string and hands its root element to the node overload; malformed XML
        /// throws from LoadXml.
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode node = doc.DocumentElement;
            LoadSerialization(node);
        }

        /// <summary>
        /// Uses the attribute MyUtility.GetAttrValue returns at index 0 of DrawOrder and parses it
        /// with int.Parse, so non-numeric text throws FormatException. An absent DrawOrder element
        /// leaves the current value. Custom information is merged into existing entries with
        /// update-then-add rather than replacing them.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            XmlNode tmpNode = node.SelectSingleNode("DrawOrder");
            if (tmpNode != null)
            {
                m_iDrawOrder = int.Parse(MyUtility.GetAttrValue(tmpNode, 0));
            }
            tmpNode = node.SelectSingleNode("CustomInfoList");
            AddCustomDrawingInformationFromXml(tmpNode, ref m_dctCustomDrawingInformation);
        }

        public abstract PrimeTypes PrimeType { get; }

        /// <summary>
        /// The setter accepts any list, including null; FillClone checks for null before copying
        /// from it.
        /// </summary>
        public ArrayList MultiLevelBOM
        {
            get
            {
                return m_alMultiLevelBOM;
            }
            set
            {
                m_alMultiLevelBOM = value;
            }
        }

        public int DrawOrder
        {
            get
            {
                return m_iDrawOrder;
            }
            set
            {
                m_iDrawOrder = value;
            }

        }

        /// <summary>
        /// Settable so that binary deserialization and FillClone can give an item an existing
        /// identity.
        /// </summary>
        public Guid ID
        {
            get
            {
                return m_gID;
            }
            set
            {
                m_gID = value;
            }
        }

        public abstract float X1 { get; set; }
        public abstract float Y1 { get; set; }
        public abstract float X2 { get; set; }
        public abstract float Y2 { get; set; }

        /// <summary>
        /// The clone gets the same ID and draw order. BOM elements are appended to the clone's own
        /// list, which the constructor created, so both lists reference the same elements. Custom
        /// information is copied into a new dictionary, so later edits on one item do not reach the
        /// other. The clone's dictionary is left as it is when the source has none.
        /// </summary>
        protected void FillClone(ADrawItems clone)
        {
            // Don't call base Clone(), as that would create a new object to be populated
            clone.DrawOrder = m_iDrawOrder;
            clone.ID = m_gID;
            if (m_alMultiLevelBOM != null)
            {
                clone.MultiLevelBOM.AddRange(m_alMultiLevelBOM);
            }
            if (m_dctCustomDrawingInformation != null)
            {
                clone.m_dctCustomDrawingInformation = new Dictionary<string, string>(m_dctCustomDrawingInformation);
            }
        }

        public abstract object Clone();

        /// <summary>
        /// A hot item gets a new SolidBrush in the hot colour. Otherwise the brush is black under
        /// BlackOnWhite or BaseBrush itself; if that is a SolidBrush and NotHotOpacity is below
        /// 255, a new brush with that alpha is made, e.g. opacity 128 on red gives ARGB(128, 255,
        /// 0, 0). Hatch and gradient brushes are returned unchanged. The result may be BaseBrush,
        /// the stock Brushes.Black or a newly created brush.
        /// </summary>
        protected Brush GetDrawingBrush(bool IsHot, Brush BaseBrush, RenderParams RenderParams)
        {
            Brush returnBrush;
            if (IsHot)
            {
                returnBrush = new SolidBrush(RenderParams.HotColor);
            }
            else
            {
                returnBrush = RenderParams.BlackOnWhite ? Brushes.Black : BaseBrush;
                if ((!IsHot) && (returnBrush is SolidBrush))
                {
                    byte opacity = RenderParams.NotHotOpacity;
                    if (opacity < 255)
                    {
                        returnBrush = new SolidBrush(Color.FromArgb(opacity, ((SolidBrush)returnBrush).Color));
                    }
                }
            }
            return returnBrush;

        }

        /// <summary>
        /// Transparent is returned as is whatever the selection. White is compared by ARGB value,
        /// so any opaque white is swapped for LineColorInsteadOfWhite. Precedence is: selected
        /// gives HotColor, then BlackOnWhite gives black, then the base or swapped colour; only
        /// IsNotSelected then takes NotHotOpacity as its alpha.
        /// </summary>
        internal static Color GetDrawingColor(HotOption HotOption, System.Drawing.Color BaseColor, RenderParams RenderParams)
        {
            if (BaseColor == Color.Transparent)
            {
                return BaseColor;
            }
            Color useRenderParamsWithWhite = !BaseColor.ToArgb().Equals(Color.White.ToArgb()) ? BaseColor : RenderParams.LineColorInsteadOfWhite;
            Color returnColor = (HotOption == HotOption.IsSelected) ? RenderParams.HotColor : (RenderParams.BlackOnWhite ? Color.Black : useRenderParamsWithWhite);
            if (HotOption == HotOption.IsNotSelected)
            {
                byte opacity = RenderParams.NotHotOpacity;
                if (opacity < 255)
                {
                    returnColor = Color.FromArgb(opacity, returnColor);
                }
            }
            return returnColor;
        }

        /// <summary>
        /// Selected items with WindowFillWithHotColor use the hot colour. Otherwise the base is
        /// WindowFillInnerColor for window fills or plain white for others. The alpha is
        /// NotHotOpacity only for unselected items and fully opaque otherwise.
        /// </summary>
        private static Color GetDrawingFillColorStatic(HotOption HotOption, RenderParams RenderParams, bool ForWindowFill)
        {
            Color returnColor;
            if ((HotOption == HotOption.IsSelected) && (RenderParams.WindowFillWithHotColor))
            {
                returnColor = RenderParams.HotColor;
            }
            else
            {
                byte opacity = (HotOption == HotOption.IsNotSelected) ? RenderParams.NotHotOpacity : (byte)255; // Opacity is only for unselected now.
                Color baseColor = (ForWindowFill) ? RenderParams.WindowFillInnerColor : Color.White;
                returnColor = (opacity == 255) ? baseColor : Color.FromArgb(opacity, baseColor);
            }
            return returnColor;
        }

        /// <summary>
        /// Returns null for a None fill without a colour, for fill values not listed, and for a
        /// window path with zero width or height, so callers must handle a null brush.
        /// </summary>
        internal static Brush GetFillBrush(PrimeFill PrimeFill, Rectangle? Rectangle, GraphicsPath GraphicsPath, HotOption HotOption, RenderParams RenderParams, Color NoneFill)
        {
            Brush fillBrush = null;
            switch (PrimeFill)
            {
                // A 225-degree linear gradient from the inner fill colour to WindowFillOuterColor,
                // spanning the path bounds or, when no path is given, the rectangle. Unselected
                // items also get the outer colour made translucent.
                case PrimeFill.Window:
                    LinearGradientBrush gradientBrush = null;
                    Color hotColor = RenderParams.WindowFillOuterColor;
                    if (GraphicsPath != null)
                    {
                        RectangleF brush = GraphicsPath.GetBounds();
                        if ((brush.Width != 0) && (brush.Height != 0))
                        {
                            if ((HotOption == HotOption.IsNotSelected) && (RenderParams.NotHotOpacity != 255))
                            {
                                hotColor = Color.FromArgb(RenderParams.NotHotOpacity, hotColor);
                            }
                            gradientBrush = new LinearGradientBrush(brush, GetDrawingFillColorStatic(HotOption, RenderParams, true), hotColor, 225);
                        }
                    }
                    else
                    {
                        if ((HotOption == HotOption.IsNotSelected) && (RenderParams.NotHotOpacity != 255))
                        {
                            hotColor = Color.FromArgb(RenderParams.NotHotOpacity, hotColor);
                        }
                        // Requires Rectangle to have a value when GraphicsPath is null; reading
                        // Value on an empty Nullable throws InvalidOperationException.
                        gradientBrush = new LinearGradientBrush(Rectangle.Value, GetDrawingFillColorStatic(HotOption, RenderParams, true), hotColor, 225);
                    }
                    fillBrush = gradientBrush;
                    // LinearColors[0] is the start (inner) colour and [1] the end (outer), so this
                    // blend runs outer, inner, outer at positions 0, 0.5 and 1, with the inner
                    // colour peaking in the middle.
                    if ((gradientBrush != null) && (RenderParams.WindowFillOption == WindowFillOptions.DoubleLinearGradient))
                    {
                        ColorBlend blend = new ColorBlend();
                        blend.Positions = new float[] { 0.0F, 0.5F, 1.0F };
                        blend.Colors = new Color[] { gradientBrush.LinearColors[1], gradientBrush.LinearColors[0], gradientBrush.LinearColors[1] };
                        gradientBrush.InterpolationColors = blend;
                        fillBrush = gradientBrush;
                    }
                    break;
                // Diagonal hatch whose lines come from GetDrawingColor with a white base, so they
                // become LineColorInsteadOfWhite unless selected or BlackOnWhite, drawn over
                // BackgroundColor.
                case PrimeFill.Mull:
                    fillBrush = new HatchBrush(HatchStyle.LightDownwardDiagonal, GetDrawingColor(HotOption, Color.White, RenderParams), RenderParams.BackgroundColor);
                    break;
                case PrimeFill.Grille:
                case PrimeFill.SolidGrille:
                    // Grilles use plain White rather than the line colour used instead of white
                    fillBrush = new SolidBrush(GetDrawingFillColorStatic(HotOption, RenderParams, false));
                    break;
                // Same colour rules as the mull hatch but with the sparse Percent05 dot pattern.
                case PrimeFill.Dotted:
                    fillBrush = new HatchBrush(HatchStyle.Percent05, GetDrawingColor(HotOption, Color.White, RenderParams), RenderParams.BackgroundColor);
                    break;
                // NoneFill equal to Color.Empty means no brush at all; any other colour is used as
                // given, with no selection or opacity handling.
                case PrimeFill.None:
                    if (NoneFill != Color.Empty)
                    {
                        fillBrush = new SolidBrush(NoneFill);
                    }
                    break;
            }
            return fillBrush;
        }
    }
}
