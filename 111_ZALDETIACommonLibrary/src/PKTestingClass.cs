/*
 * Holds the settings of a PK test run, such as which tests to run, two versions, four dates and
 * the price tolerances, and converts them to XML and back. GetSerialization writes a
 * PKTestingClass element with one child per setting. LoadSerialization walks the child elements
 * and fills the matching property by element name, so the order of elements does not matter.
 * Client grouping, the quotation and the conformance rule list serialize through their own
 * classes' methods, and numbers and dates are read with the invariant culture so the text parses
 * the same on any machine.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using System.IO;


namespace ZALDETIA.CommonLibrary
{
	/// <summary>
    /// Contains all the info related to the actual tests
	/// </summary>
    public class PkTestingClass
    {

        /// <summary>
        /// ConformanceRules is created here because GetSerialization calls WriteSerialization on it
        /// without a null check; Group and Quote start as null and are left out of the XML while
        /// they stay null.
        /// </summary>
        public PkTestingClass()
            : base()

        {
            this.ConformanceRules = new PKConformanceRuleList();
        }

        public int PKVersion1 { get; set; }
        public int PKVersion2 { get; set; }
        public bool CompareSavedData { get; set; }
        public bool ComparePKVersions { get; set; }
        public bool RunPricingTest { get; set; }
        public bool PricingTestTotalsOnly { get; set; }
        public bool RunBOMTest { get; set; }
        public bool RunDrawingTest { get; set; }
        public double PricingToleranceTotalPrice { get; set; }
        public double PricingTolerancePriceMod { get; set; }
        public bool UsePercentages { get; set; }
        public double PricingTolTgtModHi { get; set; }
        public double PricingTolTgtModLo { get; set; }
        public double PricingTolTgtPriceHi { get; set; }
        public double PricingTolTgtPriceLo { get; set; }
        public bool UsePercentagesRange { get; set; }
        public PKConformanceRuleList ConformanceRules { get; set; }
        public bool RunNomenclatureTest { get; set; }
        public bool RunTotalOptionsNomenclatureCompare { get; set; }
        public ConfiguratorTypes ConfiguratorType { get; set; }
        public ConfiguratorClasses ConfiguratorClass { get; set; }
        public ClientGroupingForAdmin Group { get; set; }
        public bool RunClientGroupTests { get; set; }
        public clsQuotation Quote {get;set;}
        /// <summary>
        /// The four dates are written only when set. DateTime.MinValue, the default, marks a date
        /// as unset and produces no element, so the property stays MinValue after a reload.
        /// </summary>
        public DateTime MarkupDate { get; set; }
        public DateTime MarkupDate2 { get; set; }
        public DateTime PriceDate { get; set; }
        public DateTime PriceDate2 { get; set; }

        /// <summary>
        /// Load the serialization
        /// Note - any new data members need to be added!!!
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization(string xml)
        {
            // A null or empty string leaves every property as it is instead of throwing from
            // LoadXml.
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }
            XmlDocument parent = new XmlDocument();
            parent.LoadXml(xml);
            // Hands the root element to the node overload; the root's own name is not checked.
            LoadSerialization(parent.DocumentElement);
        }
        /// <summary>
        /// Only element children are read. Unknown names are ignored and missing ones leave the
        /// property untouched, so loading onto a used instance mixes old and new values; if a name
        /// repeats, the last one wins.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }
            // The invariant culture matches the writer, so a tolerance written as 2.5 is read as
            // 2.5 even where the local decimal separator is a comma.
            var ci = System.Globalization.CultureInfo.InvariantCulture;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                // Text, whitespace and comment children are skipped by this check.
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case ("ConfiguratorType"):
                            // Enum.Parse accepts the integer text that GetSerialization writes as
                            // well as a member name; text that is neither throws.
                            this.ConfiguratorType = (ConfiguratorTypes)Enum.Parse(typeof(ConfiguratorTypes), node.InnerText);
                            break;
                        case ("ConfiguratorClass"):
                            this.ConfiguratorClass = (ConfiguratorClasses)Enum.Parse(typeof(ConfiguratorClasses), node.InnerText);
                            break;
                        case ("ClientGrouping"):
                            // A fresh grouping is built for each ClientGrouping element, and it
                            // then reads itself from the node.
                            this.Group = new ClientGroupingForAdmin();
                            this.Group.LoadSerialization(node);
                            break;
                        case ("RunClientGroupTests"):
                            // Boolean text is parsed case-insensitively, so the True and False
                            // written by bool.ToString both read back; any other text throws.
                            this.RunClientGroupTests = Convert.ToBoolean(node.InnerText);
                            break;
                        case ("quote"):
                            // The quote reads from the element's outer markup, so it sees its own
                            // quote element as the root.
                            this.Quote = new clsQuotation();
                            this.Quote.LoadSerialization(node.OuterXml);
                            break;
                        case ("MarkupDate"):
                            // Dates are parsed with the same invariant culture the writer formats
                            // them with.
                            this.MarkupDate = Convert.ToDateTime(node.InnerText, ci);
                            break;
                        case ("MarkupDate2"):
                            this.MarkupDate2 = Convert.ToDateTime(node.InnerText, ci);
                            break;
                        case ("PriceDate"):
                            this.PriceDate = Convert.ToDateTime(node.InnerText, ci);
                            break;
                        case ("PriceDate2"):
                            this.PriceDate2 = Convert.ToDateTime(node.InnerText, ci);
                            break;
                        case ("PKVersion1"):
                            // Convert.ToInt32 throws on non-numeric or out-of-range text. That
                            // aborts the whole load, and properties read before the bad element
                            // keep their new values.
                            this.PKVersion1 = Convert.ToInt32(node.InnerText, ci);
                            break;
                        case ("PKVersion2"):
                            this.PKVersion2 = Convert.ToInt32(node.InnerText, ci);
                            break;
                        case ("UsePercentagesRange"):
                            this.UsePercentagesRange = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("CompareSavedData"):
                            this.CompareSavedData = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("ComparePKVersions"):
                            this.ComparePKVersions = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("RunPricingTest"):
                            this.RunPricingTest = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("PricingTestTotalsOnly"):
                            this.PricingTestTotalsOnly = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("RunBOMTest"):
                            this.RunBOMTest = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("RunDrawingTest"):
                            this.RunDrawingTest = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("UsePercentages"):
                            this.UsePercentages = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("RunNomenclatureTest"):
                            this.RunNomenclatureTest = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("RunTotalOptionsNomenclatureCompare"):
                            this.RunTotalOptionsNomenclatureCompare = Convert.ToBoolean(node.InnerText, ci);
                            break;
                        case ("PricingToleranceTotalPrice"):
                            this.PricingToleranceTotalPrice = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PricingTolerancePriceMod"):
                            this.PricingTolerancePriceMod = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PricingTolTgtModHi"):
                            this.PricingTolTgtModHi = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PricingTolTgtModLo"):
                            this.PricingTolTgtModLo = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PricingTolTgtPriceHi"):
                            this.PricingTolTgtPriceHi = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PricingTolTgtPriceLo"):
                            this.PricingTolTgtPriceLo = Convert.ToDouble(node.InnerText, ci);
                            break;
                        case ("PKConformanceRuleList"):
                            // The rule list is replaced, not merged, so rules from an earlier load
                            // are dropped.
                            this.ConformanceRules = new PKConformanceRuleList();
                            this.ConformanceRules.LoadSerialization(node);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Element names here must match the case labels in LoadSerialization; a property added to
        /// one and not the other is lost on a round trip.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The using block disposes the writer, which flushes it, before sb is read; reading
            // the builder inside the block could miss buffered output.
            using (XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                var ci = System.Globalization.CultureInfo.InvariantCulture;

                w.WriteStartElement("PKTestingClass");

                w.WriteStartElement("ConfiguratorType");
                // Enums are written as integers, so a ConfiguratorType whose value is 2 is written
                // as 2, which Enum.Parse reads back.
                w.WriteString(((int)this.ConfiguratorType).ToString());
                w.WriteEndElement();

                w.WriteStartElement("ConfiguratorClass");
                w.WriteString(((int)this.ConfiguratorClass).ToString());
                w.WriteEndElement();

                // Group writes itself into this writer; when Group is null nothing is written, and
                // a reload leaves Group null.
                if (this.Group != null)
                {
                    this.Group.GetSerialization(w);
                }

                w.WriteStartElement("RunClientGroupTests");
                w.WriteString(this.RunClientGroupTests.ToString());
                w.WriteEndElement();

                if (this.Quote != null)
                {
                    // The quote's serialization is copied in unescaped, and LoadSerialization
                    // expects it under an element named quote.
                    w.WriteRaw(this.Quote.GetSerialization(true));
                }

                if (MarkupDate != DateTime.MinValue)
                {
                    w.WriteStartElement("MarkupDate");
                    w.WriteString(this.MarkupDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }

                if (MarkupDate2 != DateTime.MinValue)
                {
                    w.WriteStartElement("MarkupDate2");
                    w.WriteString(this.MarkupDate2.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }

                if (PriceDate != DateTime.MinValue)
                {
                    w.WriteStartElement("PriceDate");
                    w.WriteString(this.PriceDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }

                if (PriceDate2 != DateTime.MinValue)
                {
                    w.WriteStartElement("PriceDate2");
                    w.WriteString(this.PriceDate2.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }

                w.WriteStartElement("PKVersion1");
                w.WriteString(PKVersion1.ToString());
                w.WriteEndElement();

                w.WriteStartElement("PKVersion2");
                // The versions are always written, even at zero, so a reload sets them explicitly.
                w.WriteString(PKVersion2.ToString());
                w.WriteEndElement();

                w.WriteStartElement("UsePercentagesRange");
                w.WriteString(this.UsePercentagesRange.ToString());
                w.WriteEndElement();

                w.WriteStartElement("CompareSavedData");
                w.WriteString(this.CompareSavedData.ToString());
                w.WriteEndElement();

                w.WriteStartElement("ComparePKVersions");
                w.WriteString(this.ComparePKVersions.ToString());
                w.WriteEndElement();

                w.WriteStartElement("RunPricingTest");
                w.WriteString(this.RunPricingTest.ToString());
                w.WriteEndElement();

                w.WriteStartElement("PricingTestTotalsOnly");
                w.WriteString(this.PricingTestTotalsOnly.ToString());
                w.WriteEndElement();

                w.WriteStartElement("RunBOMTest");
                w.WriteString(this.RunBOMTest.ToString());
                w.WriteEndElement();

                w.WriteStartElement("RunDrawingTest");
                w.WriteString(this.RunDrawingTest.ToString());
                w.WriteEndElement();

                w.WriteStartElement("UsePercentages");
                w.WriteString(this.UsePercentages.ToString());
                w.WriteEndElement();

                w.WriteStartElement("RunNomenclatureTest");
                w.WriteString(this.RunNomenclatureTest.ToString());
                w.WriteEndElement();

                w.WriteStartElement("RunTotalOptionsNomenclatureCompare");
                w.WriteString(this.RunTotalOptionsNomenclatureCompare.ToString());
                w.WriteEndElement();

                w.WriteStartElement("PricingToleranceTotalPrice");
                // Doubles are written with the invariant culture, so the decimal separator is
                // always a dot (0.05, never 0,05), matching the invariant parse on load.
                w.WriteString(this.PricingToleranceTotalPrice.ToString(System.Globalization.CultureInfo.InvariantCulture));
                w.WriteEndElement();

                w.WriteStartElement("PricingTolerancePriceMod");
                w.WriteString(this.PricingTolerancePriceMod.ToString(System.Globalization.CultureInfo.InvariantCulture));
                w.WriteEndElement();

                w.WriteStartElement("PricingTolTgtModHi");
                w.WriteString(this.PricingTolTgtModHi.ToString(ci));
                w.WriteEndElement();

                w.WriteStartElement("PricingTolTgtModLo");
                w.WriteString(this.PricingTolTgtModLo.ToString(ci));
                w.WriteEndElement();

                w.WriteStartElement("PricingTolTgtPriceHi");
                w.WriteString(this.PricingTolTgtPriceHi.ToString(ci));
                w.WriteEndElement();

                w.WriteStartElement("PricingTolTgtPriceLo");
                w.WriteString(this.PricingTolTgtPriceLo.ToString(ci));
                w.WriteEndElement();

                // Written last and unconditionally; the rule list writes its own element, which
                // the reader expects to be named PKConformanceRuleList.
                this.ConformanceRules.WriteSerialization(w);

                w.WriteEndElement();
            }
            return sb.ToString();
        }
    }
}
