/*
 * Holds one part record in memory and moves it between an import XML row, validation rules and the
 * Parts table, together with the Brands, Catalogs, Products and StylesShapes tables that a part
 * hangs under. LoadFromImportXML fills the public fields through the private Parse helpers,
 * gathering every problem into one error string, and then runs Validate. SaveToDatabase writes
 * only the hierarchy IDs and not their names, so names read from an import reach the database only
 * if CreateOrLoadBrand has first resolved them into IDs. Unset values are carried as sentinels: -1
 * for IDs and measurements, DateTime.MinValue for dates, and null or empty strings. SaveToDatabase
 * turns these sentinels into NULL, and LoadFromDatabase leaves a field at its current value when
 * the column is NULL. Every database method uses the caller's connection and transaction except
 * DiscountCodeIsValidForBrand, which opens its own connection from a connection string.
 */
namespace WeltaRiaEditor.Parts
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.Globalization;
    using System.Xml;

    /// <summary>
    /// A way to represnt a Paragdim Plus part in memory.  Combines data from the Parts
    /// and XCG Query tables.
    /// </summary>
	public class Part
	{
		// Parts Table

		public int ID = -1;
		/// <summary>
		/// The defaults below act as "not set" markers. An ID below 1 makes SaveToDatabase write
		/// NULL, and a negative measurement does the same. DateTime.MinValue on a date is skipped
		/// by the Validate date checks and is also written as NULL.
		/// </summary>
		public bool PartStatus;
		/// <summary>
		/// New parts default to being available to parts-only dealers. An import row without the
		/// AVAILABLEFORPARTSONLYDEALER element keeps this true.
		/// </summary>
		public bool AvailableForPartsOnlyDealer = true;
		public string PartNumber;
		public string PartExtendedDescription = String.Empty;
		public int BrandID = -1;
        /// <summary>
        /// Brand and the other name fields next to each ID are read from an import only while the
        /// matching ID is below 1. CreateOrLoadBrand then uses the name to find or create a record
        /// and fill in the ID.
        /// </summary>
        public string Brand;
		public int CatalogID = -1;
        public string Catalog;
		public int ProductID = -1;
        public string Product;
		public int StyleShapeID = -1;
        public string StyleShape;
		/// <summary>
		/// DateTime.MinValue means no date. Validate skips comparisons against it, and
		/// SaveToDatabase writes NULL for it. SaveToDatabase also writes NULL for DateTime.MaxValue
		/// on the two end dates.
		/// </summary>
		public DateTime AvailableDate = DateTime.MinValue;
		public DateTime EndMfgDate = DateTime.MinValue;
		public DateTime ObsoleteDate = DateTime.MinValue;
		public bool Configurable;
		public bool CutLengthAvailable;
		public bool FractionalQuantityAvailable;
		/// <summary>
		/// A list price of zero is saved as NULL, so zero and "no price" cannot be told apart once
		/// the part is stored.
		/// </summary>
		public float PartListPrice;
		public float PartListPriceAdder;
		public string UnitOfMeasure;
		public string DrawingImageSVG;
		public string DrawingImagePNG;
        public string DXFFileName;
        public string PPXFileName;
        public string Company;
        public string NodeString;
        public string PartDescription;
        public string ReplacementItemMasterCode;
        public string ReplacementPartNote;
        public string ShippingClass;
        /// <summary>
        /// The -1 defaults on these measurements mean "not given". SaveToDatabase writes any
        /// negative value as NULL. The import parser accepts only values of zero or more, so any
        /// value read from an import is stored as given.
        /// </summary>
        public float ShippingQuantity = -1;
        public float PartWidth = -1;
        public float PartHeight = -1;
        public float PartDepth = -1;
        public float PartWeight = -1;
        public float LeadTime = -1;
        public string ExplodedViewDrawingName;
        public string ExplodedViewDrawingDescription;
        public string DrawingViewGrouping;
        public string Bubble;
        public string BubbleItems;
        public string DiscountName;
        /// <summary>
        /// SaveToDatabase stores this enum as a byte, and LoadFromDatabase reads it back through
        /// Convert.ToByte. When it equals CutLength, Validate requires CutLengthUnitOfMeasure to be
        /// filled.
        /// </summary>
        public ZALDETIA.CommonLibrary.PartUnitOfMeasureSource PricingUnitOfMeasureSource = ZALDETIA.CommonLibrary.PartUnitOfMeasureSource.None;
        public string CutLengthUnitOfMeasure;
        /// <summary>
        /// Null means no stock length. SaveToDatabase writes NULL both for null and for a negative
        /// value.
        /// </summary>
        public Nullable<Single> StockLength;

        // XCG Query Table
        public string DiscountCodeName { get; set; }


        /// <summary>
        /// DiscountCodeName starts empty rather than null. An import that lacks the element
        /// therefore leaves it empty, and SaveToDatabase writes NULL for it.
        /// </summary>
        public Part()
        {
            this.DiscountCodeName = string.Empty;
        }

        /// <summary>
        /// Verifies the correctness of an element.
        /// </summary>
        public bool Validate(out string ErrorMessage)
        {
            // Each check appends a message that begins with a space and never returns early, so
            // the caller receives every problem at once. Example: a part with no PartNumber and a
            // Bubble of "ABCD" yields " PartNumber is required and does not have a value. Bubble
            // must be 3 characters or less."
            ErrorMessage = string.Empty;

            // PartNumber and PartExtendedDescription are the only two fields that must be
            // non-empty. Every other string check below applies only when the value is non-null,
            // so a missing optional field passes.
            if (PartNumber == null || PartNumber.Length == 0) 
                ErrorMessage = ErrorMessage + (" PartNumber is required and does not have a value.");

            if (PartExtendedDescription == null || PartExtendedDescription.Length == 0)
                ErrorMessage = ErrorMessage + (" PartExtendedDescription is required and does not have a value.");

            // The date order is checked only when the later date is set. Example: with
            // AvailableDate = 2 March and EndMfgDate left at DateTime.MinValue, there is no error.
            // With EndMfgDate = 1 March, the "after the end manufacture date" message is added.
            if (AvailableDate > EndMfgDate && EndMfgDate != DateTime.MinValue) 
                ErrorMessage = ErrorMessage + (" Available date is after the end manufacture date.");

            // ObsoleteDate is compared only with AvailableDate. The order between EndMfgDate and
            // ObsoleteDate is not checked.
            if (AvailableDate > ObsoleteDate && ObsoleteDate != DateTime.MinValue) 
                ErrorMessage = ErrorMessage + (" Available date is after the obsolete date.");

            // These length limits are checked on the untrimmed value as it is held in memory.
            // Import values have already been trimmed by ParseString, so for imported data the
            // limits apply to the trimmed text.
            if (PartNumber != null && PartNumber.Length > 100)
                ErrorMessage = ErrorMessage + (" Part number must be 100 characters or less.");

            if (PartExtendedDescription != null && PartExtendedDescription.Length > 200)
                ErrorMessage = ErrorMessage + (" Part extended description must be 200 characters or less.");

            if (Brand != null && Brand.Length > 50)
                ErrorMessage = ErrorMessage + (" Brand must be 50 characters or less.");

            if (Catalog != null && Catalog.Length > 50)
                ErrorMessage = ErrorMessage + (" Catalog must be 50 characters or less.");

            if (Product != null && Product.Length > 50)
                ErrorMessage = ErrorMessage + (" Product must be 50 characters or less.");

            if (StyleShape != null && StyleShape.Length > 50)
                ErrorMessage = ErrorMessage + (" Style/Shape must be 50 characters or less.");

            if (UnitOfMeasure != null && UnitOfMeasure.Length > 20)
                ErrorMessage = ErrorMessage + (" Unit of measure must be 20 characters or less.");

            if (DrawingImageSVG != null && DrawingImageSVG.Length > 50)
                ErrorMessage = ErrorMessage + (" SVG image must be 50 characters or less.");

            if (DrawingImagePNG != null && DrawingImagePNG.Length > 50)
                ErrorMessage = ErrorMessage + (" PNG image must be 50 characters or less.");

            if (DXFFileName != null && DXFFileName.Length > 50)
                ErrorMessage = ErrorMessage + (" DXF file name must be 50 characters or less.");

            if (PPXFileName != null && PPXFileName.Length > 50)
                ErrorMessage = ErrorMessage + (" PPX file name must be 50 characters or less.");

            if (Company != null && Company.Length > 30)
                ErrorMessage = ErrorMessage + (" Company must be 30 characters or less.");

            if (PartDescription != null && PartDescription.Length > 60)
                ErrorMessage = ErrorMessage + (" Part description must be 60 characters or less.");

            if (ReplacementItemMasterCode != null && ReplacementItemMasterCode.Length > 100)
                ErrorMessage = ErrorMessage + (" Replacement part must be 100 characters or less.");

            if (ReplacementPartNote != null && ReplacementPartNote.Length > 50)
                ErrorMessage = ErrorMessage + (" Replacement part note must be 50 characters or less.");

            if (ShippingClass != null && ShippingClass.Length > 2)
                ErrorMessage = ErrorMessage + (" Shipping class must be 2 characters or less.");

            if (ExplodedViewDrawingName != null && ExplodedViewDrawingName.Length > 50)
                ErrorMessage = ErrorMessage + (" Exploded view drawing name must be 50 characters or less.");

            if (ExplodedViewDrawingDescription != null && ExplodedViewDrawingDescription.Length > 60)
                ErrorMessage = ErrorMessage + (" Exploded view drawing description must be 60 characters or less.");

            if (DrawingViewGrouping != null && DrawingViewGrouping.Length > 50)
                ErrorMessage = ErrorMessage + (" Drawing view grouping must be 50 characters or less.");

            if (Bubble != null && Bubble.Length > 3)
                ErrorMessage = ErrorMessage + (" Bubble must be 3 characters or less.");

            if (BubbleItems != null && BubbleItems.Length > 50)
                ErrorMessage = ErrorMessage + (" Bubble items must be 50 characters or less.");

            if (DiscountName != null && DiscountName.Length > 50)
                ErrorMessage = ErrorMessage + (" Discount name must be 50 characters or less.");

            // This is the only rule that links two fields. A pricing source of CutLength needs a
            // non-empty cut length unit, while every other source leaves that unit optional.
            if (PricingUnitOfMeasureSource == ZALDETIA.CommonLibrary.PartUnitOfMeasureSource.CutLength && String.IsNullOrEmpty(CutLengthUnitOfMeasure))
                ErrorMessage = ErrorMessage + (" Cut length unit of measure must be specified.");

            // An empty or null NodeString is allowed and skips all node checks. A non-empty one is
            // checked both as a whole and node by node.
            if (NodeString != null && NodeString.Length != 0)
            {
                if (NodeString.Length > 255)
                    ErrorMessage = ErrorMessage + (" Node string must be 255 characters or less.");

                // The string is split on each '|' without dropping empty entries, so doubled,
                // leading or trailing separators produce empty nodes. Example: "Doors||Hinges"
                // yields three nodes, and node 2 is reported as having no name. "Doors|" reports
                // node 2 the same way.
                string[] nodes = NodeString.Split("|".ToCharArray());
                for (int i = 0; i < nodes.Length; i++)
                {
                    // Node lengths are measured after trimming, so a node made only of spaces
                    // counts as empty. Node numbers in the messages start at 1, not 0.
                    int NodeLength = nodes[i].Trim().Length;
                    if (NodeLength == 0)
                        ErrorMessage = ErrorMessage + (" Node " + (i + 1).ToString() + " in the node string has no name.");
                    if (NodeLength > 50)
                        ErrorMessage = ErrorMessage + (" Node " + (i + 1).ToString() + " in the node string must have 50 characters or less.");
                }
            }

            // The part is valid exactly when no message was added.
            return (ErrorMessage.Length == 0);
        }

        /// <summary>
        /// Loads the part from an import XML row and verifies its correctness.
        /// </summary>
        public bool LoadFromImportXML(XmlNode row, out string ErrorMessage)
        {
            // The discount code is parsed into a local first, so that a missing or empty element
            // cannot replace the constructor's empty-string default.
            string discountCodeName = string.Empty;

            ErrorMessage = string.Empty;
            // ID is the only column marked required, so a row without an ID element always
            // produces an error. The Positive flag passed to ParseInt rejects negative numbers but
            // accepts zero.
            ParseInt(ref ID, row.SelectSingleNode("ID"), "ID", ref ErrorMessage, true, true);
            // Each Parse helper writes into its field only when the element is present and parses.
            // A missing element leaves the field at its declared default, for example
            // AvailableForPartsOnlyDealer stays true.
            ParseBit(ref PartStatus, row.SelectSingleNode("PARTSTATUS"), "PartStatus", ref ErrorMessage, false);
            ParseBit(ref AvailableForPartsOnlyDealer, row.SelectSingleNode("AVAILABLEFORPARTSONLYDEALER"), "AvailableForPartsOnlyDealer", ref ErrorMessage, false);
            ParseString(ref PartNumber, row.SelectSingleNode("PARTNUMBER"), "PartNumber", ref ErrorMessage, false);
            ParseString(ref PartExtendedDescription, row.SelectSingleNode("PARTEXTENDEDDESCRIPTION"), "PartExtendedDescription", ref ErrorMessage, false);
            ParseInt(ref BrandID, row.SelectSingleNode("BRANDID"), "BrandID", ref ErrorMessage, false, true);
            // The brand name is read only when no usable BrandID (1 or more) was given. With
            // BRANDID = 5 the BRAND element is ignored and Brand stays null. With BRANDID absent
            // or 0, the name is kept for CreateOrLoadBrand to resolve. The same pattern repeats
            // for catalog, product and style/shape.
            if (BrandID < 1) ParseString(ref Brand, row.SelectSingleNode("BRAND"), "Brand", ref ErrorMessage, false);
            ParseInt(ref CatalogID, row.SelectSingleNode("CATALOGID"), "CatalogID", ref ErrorMessage, false, true);
            if (CatalogID < 1) ParseString(ref Catalog, row.SelectSingleNode("CATALOG"), "Catalog", ref ErrorMessage, false);
            ParseInt(ref ProductID, row.SelectSingleNode("PRODUCTID"), "ProductID", ref ErrorMessage, false, true);
            if (ProductID < 1) ParseString(ref Product, row.SelectSingleNode("PRODUCT"), "Product", ref ErrorMessage, false);
            ParseInt(ref StyleShapeID, row.SelectSingleNode("STYLESHAPEID"), "StyleShapeID", ref ErrorMessage, false, true);
            if (StyleShapeID < 1) ParseString(ref StyleShape, row.SelectSingleNode("STYLESHAPE"), "StyleShape", ref ErrorMessage, false);
            ParseDate(ref AvailableDate, row.SelectSingleNode("AVAILABLEDATE"), "AvailableDate", ref ErrorMessage, false);
            ParseDate(ref EndMfgDate, row.SelectSingleNode("ENDMFGDATE"), "EndMfgDate", ref ErrorMessage, false);
            ParseDate(ref ObsoleteDate, row.SelectSingleNode("OBSOLETEDATE"), "ObsoleteDate", ref ErrorMessage, false);
            ParseBit(ref Configurable, row.SelectSingleNode("CONFIGURABLE"), "Configurable", ref ErrorMessage, false);
            ParseBit(ref CutLengthAvailable, row.SelectSingleNode("CUTLENGTHAVAILABLE"), "CutLengthAvailable", ref ErrorMessage, false);
            ParseBit(ref FractionalQuantityAvailable, row.SelectSingleNode("FRACTIONALQUANTITYAVAILABLE"), "FractionalQuantityAvailable", ref ErrorMessage, false);
            ParseFloat(ref PartListPrice, row.SelectSingleNode("PARTLISTPRICE"), "PartListPrice", ref ErrorMessage, false, true);
            // PartListPriceAdder is the only number here parsed with Positive set to false, so a
            // negative adder is accepted. List price, shipping quantity, dimensions, weight, lead
            // time and stock length must be zero or more.
            ParseFloat(ref PartListPriceAdder, row.SelectSingleNode("PARTLISTPRICEADDER"), "PartListPriceAdder", ref ErrorMessage, false, false);
            ParseString(ref UnitOfMeasure, row.SelectSingleNode("UNITOFMEASURE"), "UnitOfMeasure", ref ErrorMessage, false);
            ParseString(ref DrawingImageSVG, row.SelectSingleNode("DRAWINGIMAGESVG"), "DrawingImageSVG", ref ErrorMessage, false);
            ParseString(ref DrawingImagePNG, row.SelectSingleNode("DRAWINGIMAGEPNG"), "DrawingImagePNG", ref ErrorMessage, false);
            ParseString(ref Company, row.SelectSingleNode("COMPANY"), "Company", ref ErrorMessage, false);
            ParseString(ref NodeString, row.SelectSingleNode("NODESTRING"), "NodeString", ref ErrorMessage, false);
            ParseString(ref PartDescription, row.SelectSingleNode("PARTDESCRIPTION"), "PartDescription", ref ErrorMessage, false);
            ParseString(ref ReplacementItemMasterCode, row.SelectSingleNode("REPLACEMENTITEMMASTERCODE"), "ReplacementItemMasterCode", ref ErrorMessage, false);
            ParseString(ref ReplacementPartNote, row.SelectSingleNode("REPLACEMENTPARTNOTE"), "ReplacementPartNote", ref ErrorMessage, false);
            ParseString(ref ShippingClass, row.SelectSingleNode("SHIPPINGCLASS"), "ShippingClass", ref ErrorMessage, false);
            ParseFloat(ref ShippingQuantity, row.SelectSingleNode("SHIPPINGQUANTITY"), "ShippingQuantity", ref ErrorMessage, false, true);
            ParseFloat(ref PartWidth, row.SelectSingleNode("PARTWIDTH"), "PartWidth", ref ErrorMessage, false, true);
            ParseFloat(ref PartHeight, row.SelectSingleNode("PARTHEIGHT"), "PartHeight", ref ErrorMessage, false, true);
            ParseFloat(ref PartDepth, row.SelectSingleNode("PARTDEPTH"), "PartDepth", ref ErrorMessage, false, true);
            ParseFloat(ref PartWeight, row.SelectSingleNode("PARTWEIGHT"), "PartWeight", ref ErrorMessage, false, true);
            ParseFloat(ref LeadTime, row.SelectSingleNode("LEADTIME"), "LeadTime", ref ErrorMessage, false, true);
            ParseString(ref ExplodedViewDrawingName, row.SelectSingleNode("EXPLODEDVIEWDRAWINGNAME"), "ExplodedViewDrawingName", ref ErrorMessage, false);
            ParseString(ref ExplodedViewDrawingDescription, row.SelectSingleNode("EXPLODEDVIEWDRAWINGDESCRIPTION"), "ExplodedViewDrawingDescription", ref ErrorMessage, false);
            ParseString(ref DrawingViewGrouping, row.SelectSingleNode("DRAWINGVIEWGROUPING"), "DrawingViewGrouping", ref ErrorMessage, false);
            ParseString(ref Bubble, row.SelectSingleNode("BUBBLE"), "Bubble", ref ErrorMessage, false);
            ParseString(ref BubbleItems, row.SelectSingleNode("BUBBLEITEMS"), "BubbleItems", ref ErrorMessage, false);
            ParseString(ref DiscountName, row.SelectSingleNode("DISCOUNTNAME"), "DiscountName", ref ErrorMessage, false);
            ParseString(ref DXFFileName, row.SelectSingleNode("DXFFILENAME"), "DXFFileName", ref ErrorMessage, false);
            ParseString(ref PPXFileName, row.SelectSingleNode("PPXFILENAME"), "PPXFileName", ref ErrorMessage, false);
            float f = -1;
            // StockLength is nullable, so it is parsed through the temporary f. It becomes f only
            // when ParseFloat reports success. A missing, unparsable or negative value gives null,
            // which SaveToDatabase stores as NULL.
            this.StockLength = ParseFloat(ref f, row.SelectSingleNode("STOCKLENGTH"), "StockLength", ref ErrorMessage, false, true) ? f : (Nullable<Single>)null;
            ParseString(ref CutLengthUnitOfMeasure, row.SelectSingleNode("CUTLENGTHUNITOFMEASURE"), "CutLengthUnitOfMeasure", ref ErrorMessage, false);

            // The enum is parsed into an int and converted to the enum only on success, so a bad
            // value leaves the None default in place. The conversion goes through byte, which
            // matches the byte that SaveToDatabase writes for this field.
            int _temp = 0;
            if (ParseEnum(ref _temp, this.PricingUnitOfMeasureSource.GetType(), row.SelectSingleNode("PRICINGUNITOFMEASURESOURCE"), "PricingUnitOfMeasureSource", ref ErrorMessage, false))
                this.PricingUnitOfMeasureSource = (ZALDETIA.CommonLibrary.PartUnitOfMeasureSource)(byte)_temp;

            ParseString(ref discountCodeName, row.SelectSingleNode("DISCOUNTCODENAME"), "DiscountCodeName", ref ErrorMessage, false);
            if (!String.IsNullOrEmpty(discountCodeName))
                DiscountCodeName = discountCodeName;

            // Validate runs on the parsed values, and its messages are appended after the parse
            // messages. A failed parse leaves the field at its default, so the same column can be
            // reported twice: once as unparsable and once as missing by Validate.
            string _validErrMsg;
            if (!Validate(out _validErrMsg))
                ErrorMessage += _validErrMsg;

            // A true result means the row both parsed and validated. The fields are filled in
            // either case, so callers must look at this result and not at the field values.
            return (ErrorMessage.Length == 0);
        }

        /// <summary>
        /// DateTime.Parse uses the current culture, so an ambiguous date such as "03/04/2020" is
        /// read differently on different machines. If the text cannot be parsed, Val keeps its
        /// earlier value and only a message is added.
        /// </summary>
        private bool ParseDate(ref DateTime Val, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required)
        {
            bool Result = false;
            bool DataPresent = false;
            if (node != null && node.InnerText.Length != 0)
            {
                DataPresent = true;
                try
                {
                    Val = DateTime.Parse(node.InnerText);
                }
                catch
                {
                    ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is not a valid date.");
                    Result = false;
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Empty or missing elements leave Val untouched. When the element has any text, Val
        /// receives the trimmed text. Because the presence test at the next step checks the
        /// untrimmed text, an element holding only spaces sets Val to an empty string.
        /// </summary>
        private bool ParseString(ref string Val, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required)
        {
            bool Result = false;
            bool DataPresent = false;
            if (node != null)
            {
                string _t = node.InnerText.Trim();
                if (node.InnerText.Length != 0)
                {
                    DataPresent = true;
                    Val = _t;
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Zero passes the Positive check because the test is temp &gt;= 0. Text such as "1.5",
        /// "abc" or a number outside the int range makes int.Parse throw, and the catch reports
        /// "not an integer". In every failing case Val keeps its previous value.
        /// </summary>
        private bool ParseInt(ref int Val, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required, bool Positive)
        {
            bool Result = false;
            bool DataPresent = false;
            if (node != null && node.InnerText.Length != 0)
            {
                DataPresent = true;
                try
                {
                    int temp = int.Parse(node.InnerText);
                    if (!Positive || temp >= 0)
                        Val = temp;
                    else
                    {
                        ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is not a positive integer.");
                        Result = false;
                    }
                }
                catch
                {
                    ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is not an integer.");
                    Result = false;
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Parsing uses the current culture, so the decimal separator depends on the machine's
        /// settings. For example, "1,5" is 1.5 under a culture that uses a comma and a different
        /// value or an error under one that uses a point. This helper reports true only when a
        /// value was stored, and the StockLength import relies on that result.
        /// </summary>
        private bool ParseFloat(ref float Val, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required, bool Positive)
        {
            IFormatProvider culture = CultureInfo.CurrentCulture;
            bool Result = false;
            bool DataPresent = false;
            if (node != null && node.InnerText.Length != 0)
            {
                DataPresent = true;
                try
                {
                    float temp = float.Parse(node.InnerText, culture);
                    // Negative values are rejected only when Positive is set. On rejection Val is
                    // left unchanged, so the field keeps its -1 "not set" default.
                    if (!Positive || temp >= 0)
                    {
                        Val = temp;
                        Result = true;
                    }
                    else
                    {
                        ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is not a positive number.");
                        Result = false;
                    }
                }
                catch
                {
                    ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is not a valid number.");
                    Result = false;
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Accepts "0" and "1" as numbers, and also "true" or "false". Boolean.TryParse ignores
        /// letter case and surrounding whitespace.
        /// </summary>
        private bool ParseBit(ref bool Val, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required)
        {
            bool Result = false;
            bool DataPresent = false;
            if (node != null && node.InnerText.Length != 0)
            {
                DataPresent = true;
                // The -1 start value means that text which is not an integer falls through to the
                // Boolean.TryParse branch. Other integers such as "2" do the same and then fail
                // there.
                int number = -1;
                try
                {
                    number = int.Parse(node.InnerText);
                }
                catch { }
                if (number == 0)
                    Val = false;
                else if (number == 1)
                    Val = true;
                else if (!Boolean.TryParse(node.InnerText, out Val))
                {
                    ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is is not 0, 1, true or false.");
                    Result = false;
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage = ErrorMessage + (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Accepts either the numeric value or the member name of the enumeration given in
        /// EnumType, and returns the value as an int. Only enums whose underlying type is int, byte
        /// or long can match by number. For any other underlying type, numeric text always takes
        /// the "not defined" branch.
        /// </summary>
        private bool ParseEnum(ref int Val, Type EnumType, XmlNode node, string ColumnName, ref string ErrorMessage, bool Required)
        {
            bool Result = false;
            bool DataPresent = false;
            if (node != null && !string.IsNullOrEmpty(node.InnerText))
            {
                string innerText = node.InnerText.Trim();
                int temp;
                // The number is checked by casting it to the enum's own underlying type, because
                // Enum.IsDefined requires a value of exactly that type. Example: for a byte-based
                // enum, "2" is tested as (byte)2.
                if (int.TryParse(innerText, out temp))
                {
                    DataPresent = true;
                    string _underlyingType = Enum.GetUnderlyingType(EnumType).FullName;
                    if ((_underlyingType == typeof(int).FullName && Enum.IsDefined(EnumType, temp)) ||
                        (_underlyingType == typeof(byte).FullName && Enum.IsDefined(EnumType, (byte)temp)) ||
                        (_underlyingType == typeof(long).FullName && Enum.IsDefined(EnumType, (long)temp)))
                    {
                        Val = temp;
                        Result = true;
                    }
                    else
                    {
                        ErrorMessage += (" Column " + ColumnName + " contains an integer (" + temp.ToString() + ") that is not defined by the '" + EnumType.Name + "' enumeration.");
                        Result = false;
                    }
                }
                else if (innerText != String.Empty)
                {
                    DataPresent = true;
                    if (Enum.IsDefined(EnumType, innerText))
                    {
                        Val = Convert.ToInt32(Enum.Parse(EnumType, innerText));
                        Result = true;
                    }
                    else
                    {
                        ErrorMessage += (" Column " + ColumnName + " contains a name (" + innerText + ") that is not defined by the '" + EnumType.Name + "' enumeration.");
                        Result = false;
                    }
                }
            }
            if (Required && !DataPresent)
            {
                ErrorMessage += (" Column " + ColumnName + " is required and has no value.");
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Gets the maximum ID used in a table.
        /// </summary>
        public static int GetMaxID(SqlConnection Conn, SqlTransaction Trans, string TableName)
        {
            // Returns 0 when the table is empty or MAX gives NULL, so callers that add 1 start new
            // tables at ID 1. The cast to int requires the ID column to be an int.
            int Result = 0;
            // TableName is placed directly into the SQL text. The methods in this file pass only
            // fixed table names here.
            using (SqlCommand Command = new SqlCommand("SELECT max(ID) as MaxID FROM " + TableName, Conn, Trans))
            {
                object objResult = Command.ExecuteScalar();
                if (objResult != null && objResult != DBNull.Value)
                    Result = (int)objResult;
            }
            return Result;
        }

        /// <summary>
        /// Creates any necessary brand-catalog-product-style/shape records.
        /// </summary>
        internal void CreateOrLoadBrand(SqlConnection Conn, SqlTransaction Trans)
        {
            // One command object is reused for all four levels, so each level sets its own text
            // and parameters. Later levels clear the parameters before adding their own.
            using (SqlCommand Command = new SqlCommand())
            {
                Command.Connection = Conn;
                Command.Transaction = Trans;

                // The levels run in order: brand, then catalog, then product, then style/shape.
                // Each level needs the ID that the level before it produced. A level is skipped
                // when its own ID is already 1 or more, or when its name is empty. The brand level
                // differs: it always runs when BrandID is below 1 and falls back to a default
                // name.
                bool _recordFound = false, _nameChanged = false;

                // Create the brand

                if (BrandID < 1)
                {
                    // A part without a brand ID or name is filed under a placeholder brand, so the
                    // levels below still have a BrandID to attach to.
                    if (Brand == null || Brand.Length == 0)
                        Brand = "Unknown Brand";

                    Command.CommandText = "SELECT ID, BrandName FROM Brands WHERE BrandName = @BrandName";
                    Command.Parameters.AddWithValue("@BrandName", Brand);
                    _recordFound = false; _nameChanged = false;
                    using (SqlDataReader Reader = Command.ExecuteReader())
                    {
                        if (Reader.Read())
                        {
                            BrandID = Reader.GetInt32(0);
                            _recordFound = true;
                            // The lookup uses SQL equality, while this test uses exact C# string
                            // equality. When the database matches a name that differs only in a
                            // way its collation ignores, such as letter case under a
                            // case-insensitive collation, the UPDATE below rewrites the stored
                            // name to the imported spelling.
                            _nameChanged = (Brand != Reader.GetString(1));
                        }
                    }
                    if (!_recordFound) // Create new
                    {
                        // The new ID is MAX(ID)+1 read within the caller's transaction, so two
                        // inserts that run at the same time can compute the same ID. Example: with
                        // Brands holding IDs 1 to 8, the new brand becomes 9. New records are
                        // inserted with Status 0 and AvailableForPartsOnlyDealer 1.
                        BrandID = Part.GetMaxID(Conn, Trans, "Brands") + 1;
                        Command.CommandText = "INSERT INTO Brands (ID,BrandName,Status,AvailableForPartsOnlyDealer) VALUES (@BrandID,@BrandName,0,1)";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@BrandID", BrandID);
                        Command.Parameters.AddWithValue("@BrandName", Brand);
                        Command.ExecuteNonQuery();
                    }
                    else if (_nameChanged)
                    {
                        Command.CommandText = "UPDATE Brands SET BrandName = @BrandName WHERE ID = @BrandID";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@BrandID", BrandID);
                        Command.Parameters.AddWithValue("@BrandName", Brand);
                        Command.ExecuteNonQuery();
                    }
                }

                // Create the catalog

                if (CatalogID < 1 && Catalog != null && Catalog.Length > 0 && BrandID > 0)
                {
                    Command.CommandText = "SELECT ID, CatalogName FROM Catalogs WHERE CatalogName = @CatalogName AND BrandID = @BrandID";
                    Command.Parameters.Clear();
                    Command.Parameters.AddWithValue("@CatalogName", Catalog);
                    Command.Parameters.AddWithValue("@BrandID", BrandID);
                    _recordFound = false; _nameChanged = false;
                    using (SqlDataReader Reader = Command.ExecuteReader())
                    {
                        if (Reader.Read())
                        {
                            CatalogID = Reader.GetInt32(0);
                            _recordFound = true;
                            _nameChanged = (Catalog != Reader.GetString(1));
                        }
                    }
                    if (!_recordFound) // Create new
                    {
                        CatalogID = Part.GetMaxID(Conn, Trans, "Catalogs") + 1;
                        Command.CommandText = "INSERT INTO Catalogs (ID,CatalogName,BrandID,Status,AvailableForPartsOnlyDealer) VALUES (@CatalogID,@CatalogName,@BrandID,0,1)";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@CatalogName", Catalog);
                        Command.Parameters.AddWithValue("@CatalogID", CatalogID);
                        Command.Parameters.AddWithValue("@BrandID", BrandID);
                        Command.ExecuteNonQuery();
                    }
                    else if (_nameChanged)
                    {
                        Command.CommandText = "UPDATE Catalogs SET CatalogName = @CatalogName WHERE ID = @CatalogID";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@CatalogID", CatalogID);
                        Command.Parameters.AddWithValue("@CatalogName", Catalog);
                        Command.ExecuteNonQuery();
                    }
                }

                // Create the product

                if (ProductID < 1 && Product != null && Product.Length > 0 && CatalogID > 0)
                {
                    Command.CommandText = "SELECT ID, ProductName FROM Products WHERE ProductName = @ProductName AND CatalogID = @CatalogID";
                    Command.Parameters.Clear();
                    Command.Parameters.AddWithValue("@ProductName", Product);
                    Command.Parameters.AddWithValue("@CatalogID", CatalogID);
                    _recordFound = false; _nameChanged = false;
                    using (SqlDataReader Reader = Command.ExecuteReader())
                    {
                        if (Reader.Read())
                        {
                            ProductID = Reader.GetInt32(0);
                            _recordFound = true;
                            _nameChanged = (Product != Reader.GetString(1));
                        }
                    }
                    if (!_recordFound) // Create new
                    {
                        ProductID = Part.GetMaxID(Conn, Trans, "Products") + 1;
                        Command.CommandText = "INSERT INTO Products (ID,ProductName,CatalogID,Status,AvailableForPartsOnlyDealer) VALUES (@ProductID,@ProductName,@CatalogID,0,1)";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@ProductName", Product);
                        Command.Parameters.AddWithValue("@CatalogID", CatalogID);
                        Command.Parameters.AddWithValue("@ProductID", ProductID);
                        Command.ExecuteNonQuery();
                    }
                    else if (_nameChanged)
                    {
                        Command.CommandText = "UPDATE Products SET ProductName = @ProductName WHERE ID = @ProductID";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@ProductName", Product);
                        Command.Parameters.AddWithValue("@ProductID", ProductID);
                        Command.ExecuteNonQuery();
                    }
                }

                // Create the style/shape

                if (StyleShapeID < 1 && StyleShape != null && StyleShape.Length > 0 && ProductID > 0)
                {
                    Command.CommandText = "SELECT ID, StyleShapeName FROM StylesShapes WHERE StyleShapeName = @StyleShapeName AND ProductID = @ProductID";
                    Command.Parameters.Clear();
                    Command.Parameters.AddWithValue("@StyleShapeName", StyleShape);
                    Command.Parameters.AddWithValue("@ProductID", ProductID);
                    _recordFound = false; _nameChanged = false;
                    using (SqlDataReader Reader = Command.ExecuteReader())
                    {
                        if (Reader.Read())
                        {
                            StyleShapeID = Reader.GetInt32(0);
                            _recordFound = true;
                            _nameChanged = (StyleShape != Reader.GetString(1));
                        }
                    }
                    if (!_recordFound) // Create new
                    {
                        StyleShapeID = Part.GetMaxID(Conn, Trans, "StylesShapes") + 1;
                        Command.CommandText = "INSERT INTO StylesShapes (ID,StyleShapeName,ProductID,Status,AvailableForPartsOnlyDealer) VALUES (@StyleShapeID,@StyleShapeName,@ProductID,0,1)";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@StyleShapeID", StyleShapeID);
                        Command.Parameters.AddWithValue("@StyleShapeName", StyleShape);
                        Command.Parameters.AddWithValue("@ProductID", ProductID);
                        Command.ExecuteNonQuery();
                    }
                    else if (_nameChanged)
                    {
                        Command.CommandText = "UPDATE StylesShapes SET StyleShapeName = @StyleShapeName WHERE ID = @StyleShapeID";
                        Command.Parameters.Clear();
                        Command.Parameters.AddWithValue("@StyleShapeName", StyleShape);
                        Command.Parameters.AddWithValue("@StyleShapeID", StyleShapeID);
                        Command.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Writes the part to a database.  Will create a new record if one deosn't already exist.
        /// </summary>
        public void SaveToDatabase(SqlConnection Conn, SqlTransaction Trans)
        {
            // A part without an ID takes MAX(ID)+1 from Parts. The ID is written back to the
            // field, so the caller can read the assigned key after saving.
            if (ID < 1)
                ID = Part.GetMaxID(Conn, Trans, "Parts") + 1;

            // Loads at most the one row with this ID into a DataSet. The SqlCommandBuilder later
            // builds the INSERT or UPDATE statement from this SELECT, which is why all columns are
            // selected.
            using (SqlCommand Command = new SqlCommand("SELECT * FROM Parts WHERE ID = " + ID.ToString(), Conn, Trans))
            {
                using (SqlDataAdapter Adpt = new SqlDataAdapter(Command))
                {
                    using (DataSet Data = new DataSet())
                    {
                        Adpt.Fill(Data, "Parts");
                        DataTable Tbl = Data.Tables[0];
                        DataRow R;
                        bool NewRow = false;
                        // No existing row means this save becomes an insert. The new row is added
                        // to the table only after all columns are set.
                        if (Tbl.Rows.Count == 0)
                        {
                            R = Tbl.NewRow();
                            NewRow = true;
                        }
                        else R = Tbl.Rows[0];

                        R["ID"] = ID;
                        R["PartNumber"] = PartNumber;
                        R["PartStatus"] = PartStatus;
                        R["AvailableForPartsOnlyDealer"] = AvailableForPartsOnlyDealer;
                        // From here each sentinel or empty value becomes DBNull: empty strings,
                        // IDs below 1, and MinValue dates. MaxValue end dates, zero prices and
                        // negative measurements also become NULL. This mapping keeps a save
                        // followed by LoadFromDatabase returning a freshly constructed Part to the
                        // same field values.
                        if (PartExtendedDescription == null || PartExtendedDescription.Length == 0)
                            R["PartExtendedDescription"] = DBNull.Value;
                        else
                            R["PartExtendedDescription"] = PartExtendedDescription;
                        if (BrandID < 1)
                            R["BrandID"] = DBNull.Value;
                        else
                            R["BrandID"] = BrandID;
                        if (CatalogID < 1)
                            R["CatalogID"] = DBNull.Value;
                        else
                            R["CatalogID"] = CatalogID;
                        if (ProductID < 1)
                            R["ProductID"] = DBNull.Value;
                        else
                            R["ProductID"] = ProductID;
                        if (StyleShapeID < 1)
                            R["StyleShapeID"] = DBNull.Value;
                        else
                            R["StyleShapeID"] = StyleShapeID;
                        if (AvailableDate == DateTime.MinValue)
                            R["AvailableDate"] = DBNull.Value;
                        else
                            R["AvailableDate"] = AvailableDate;
                        if (EndMfgDate == DateTime.MaxValue || EndMfgDate == DateTime.MinValue)
                            R["EndMfgDate"] = DBNull.Value;
                        else
                            R["EndMfgDate"] = EndMfgDate;
                        if (ObsoleteDate == DateTime.MaxValue || ObsoleteDate == DateTime.MinValue)
                            R["ObsoleteDate"] = DBNull.Value;
                        else
                            R["ObsoleteDate"] = ObsoleteDate;
                        R["Configurable"] = Configurable;
                        R["CutLengthAvailable"] = CutLengthAvailable;
                        R["FractionalQuantityAvailable"] = FractionalQuantityAvailable;
                        // Zero is treated as "no price" and stored as NULL. A real price of 0
                        // cannot be saved as a number.
                        if (PartListPrice == 0)
                            R["PartListPrice"] = DBNull.Value;
                        else
                            R["PartListPrice"] = PartListPrice;
                        if (PartListPriceAdder == 0)
                            R["PartListPriceAdder"] = DBNull.Value;
                        else
                            R["PartListPriceAdder"] = PartListPriceAdder;
                        if (UnitOfMeasure == null || UnitOfMeasure.Length == 0)
                            R["UnitOfMeasure"] = DBNull.Value;
                        else
                            R["UnitOfMeasure"] = UnitOfMeasure;
                        if (DrawingImageSVG == null || DrawingImageSVG.Length == 0)
                            R["DrawingImageSVG"] = DBNull.Value;
                        else
                            R["DrawingImageSVG"] = DrawingImageSVG;
                        if (DrawingImagePNG == null || DrawingImagePNG.Length == 0)
                            R["DrawingImagePNG"] = DBNull.Value;
                        else
                            R["DrawingImagePNG"] = DrawingImagePNG;
                        if (DXFFileName == null || DXFFileName.Length == 0)
                            R["DXFFileName"] = DBNull.Value;
                        else
                            R["DXFFileName"] = DXFFileName;
                        if (PPXFileName == null || PPXFileName.Length == 0)
                            R["PPXFileName"] = DBNull.Value;
                        else
                            R["PPXFileName"] = PPXFileName;
                        if (Company == null || Company.Length == 0)
                            R["Company"] = DBNull.Value;
                        else
                            R["Company"] = Company;
                        if (NodeString == null || NodeString.Length == 0)
                            R["NodeString"] = DBNull.Value;
                        else
                            R["NodeString"] = NodeString;
                        if (PartDescription == null || PartDescription.Length == 0)
                            R["PartDescription"] = DBNull.Value;
                        else
                            R["PartDescription"] = PartDescription;
                        if (ReplacementPartNote == null || ReplacementPartNote.Length == 0)
                            R["ReplacementPartNote"] = DBNull.Value;
                        else
                            R["ReplacementPartNote"] = ReplacementPartNote;
                        if (!string.IsNullOrEmpty(ReplacementItemMasterCode))
                            R["ReplacementItemMasterCode"] = ReplacementItemMasterCode;
                        else
                            R["ReplacementItemMasterCode"] = DBNull.Value;
                        if (ShippingClass == null || ShippingClass.Length == 0)
                            R["ShippingClass"] = DBNull.Value;
                        else
                            R["ShippingClass"] = ShippingClass;
                        if (ShippingQuantity < 0)
                            R["ShippingQuantity"] = DBNull.Value;
                        else
                            R["ShippingQuantity"] = ShippingQuantity;
                        if (PartWidth < 0)
                            R["PartWidth"] = DBNull.Value;
                        else
                            R["PartWidth"] = PartWidth;
                        if (PartHeight < 0)
                            R["PartHeight"] = DBNull.Value;
                        else
                            R["PartHeight"] = PartHeight;
                        if (PartDepth < 0)
                            R["PartDepth"] = DBNull.Value;
                        else
                            R["PartDepth"] = PartDepth;
                        if (PartWeight < 0)
                            R["PartWeight"] = DBNull.Value;
                        else
                            R["PartWeight"] = PartWeight;
                        if (LeadTime < 0)
                            R["LeadTime"] = DBNull.Value;
                        else
                            R["LeadTime"] = LeadTime;
                        if (ExplodedViewDrawingName == null || ExplodedViewDrawingName.Length == 0)
                            R["ExplodedViewDrawingName"] = DBNull.Value;
                        else
                            R["ExplodedViewDrawingName"] = ExplodedViewDrawingName;
                        if (ExplodedViewDrawingDescription == null || ExplodedViewDrawingDescription.Length == 0)
                            R["ExplodedViewDrawingDescription"] = DBNull.Value;
                        else
                            R["ExplodedViewDrawingDescription"] = ExplodedViewDrawingDescription;
                        if (DrawingViewGrouping == null || DrawingViewGrouping.Length == 0)
                            R["DrawingViewGrouping"] = DBNull.Value;
                        else
                            R["DrawingViewGrouping"] = DrawingViewGrouping;
                        if (Bubble == null || Bubble.Length == 0)
                            R["Bubble"] = DBNull.Value;
                        else
                            R["Bubble"] = Bubble;
                        if (BubbleItems == null || BubbleItems.Length == 0)
                            R["BubbleItems"] = DBNull.Value;
                        else
                            R["BubbleItems"] = BubbleItems;
                        if (string.IsNullOrEmpty(DiscountName))
                            R["DiscountName"] = DBNull.Value;
                        else
                            R["DiscountName"] = DiscountName;

                        if (string.IsNullOrEmpty(CutLengthUnitOfMeasure))
                            R["CutLengthUnitOfMeasure"] = DBNull.Value;
                        else
                            R["CutLengthUnitOfMeasure"] = CutLengthUnitOfMeasure;

                        // The enum is stored as its byte value. LoadFromDatabase reverses this
                        // with Convert.ToByte, and the import path also converts through byte.
                        R["PricingUnitOfMeasureSource"] = Convert.ToByte(PricingUnitOfMeasureSource);
                        R["StockLength"] = (StockLength == null || StockLength < 0) ? (Object)DBNull.Value : StockLength;

                        if (string.IsNullOrEmpty(this.DiscountCodeName))
                            R["DiscountCodeName"] = DBNull.Value;
                        else
                            R["DiscountCodeName"] = this.DiscountCodeName;

                        // An existing row was changed in place and is already part of the table.
                        // Only a newly created row has to be added before the update.
                        if (NewRow)
                            Tbl.Rows.Add(R);

                        using (SqlCommandBuilder CmdBld = new SqlCommandBuilder(Adpt))
                        {
                            // The update runs INSERT or UPDATE depending on the row state: Added
                            // for a new row, Modified for an existing one. It uses the adapter's
                            // connection and transaction from the select command.
                            CmdBld.DataAdapter.Update(Data, "Parts");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Loads the part with the given ID from the database, if it exists.
        /// </summary>
        public void LoadFromDatabase(int PartID, SqlConnection Conn, SqlTransaction Trans)
        {
            // The ID is set even when no row exists, and in that case every other field keeps its
            // current value. A later SaveToDatabase would then insert a new row with this ID.
            ID = PartID;
            using (SqlCommand Command = new SqlCommand("SELECT * From Parts WHERE ID = " + PartID, Conn, Trans))
            {
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    if (Reader.Read())
                    {
                        // These three columns are cast without a DBNull check, so the row is
                        // expected to hold values in them. Every later column is copied only when
                        // it is non-NULL, otherwise the field keeps its current value.
                        PartStatus = (bool)Reader["PartStatus"];
                        AvailableForPartsOnlyDealer = (bool)Reader["AvailableForPartsOnlyDealer"];
                        PartNumber = (string)Reader["PartNumber"];
                        object Val = Reader["PartExtendedDescription"];
                        if (Val != DBNull.Value)
                            PartExtendedDescription = (string)Val;
                        Val = Reader["BrandID"];
                        if (Val != DBNull.Value)
                            BrandID = (int)Val;
                        Val = Reader["CatalogID"];
                        if (Val != DBNull.Value)
                            CatalogID = (int)Val;
                        Val = Reader["ProductID"];
                        if (Val != DBNull.Value)
                            ProductID = (int)Val;
                        Val = Reader["StyleShapeID"];
                        if (Val != DBNull.Value)
                            StyleShapeID = (int)Val;
                        Val = Reader["AvailableDate"];
                        if (Val != DBNull.Value)
                            AvailableDate = (DateTime)Val;
                        Val = Reader["EndMfgDate"];
                        if (Val != DBNull.Value)
                            EndMfgDate = (DateTime)Val;
                        Val = Reader["ObsoleteDate"];
                        if (Val != DBNull.Value)
                            ObsoleteDate = (DateTime)Val;
                        Val = Reader["Configurable"];
                        if (Val != DBNull.Value)
                            Configurable = (bool)Val;
                        Val = Reader["CutLengthAvailable"];
                        if (Val != DBNull.Value)
                            CutLengthAvailable = (bool)Val;
                        Val = Reader["FractionalQuantityAvailable"];
                        if (Val != DBNull.Value)
                            FractionalQuantityAvailable = (bool)Val;
                        Val = Reader["PartListPrice"];
                        // Float columns arrive as double and are narrowed to float, so a value
                        // with more precision than float can hold loses digits on the round trip.
                        if (Val != DBNull.Value)
                            PartListPrice = (float)(double)Val;
                        Val = Reader["PartListPriceAdder"];
                        if (Val != DBNull.Value)
                            PartListPriceAdder = (float)(double)Val;
                        Val = Reader["UnitOfMeasure"];
                        if (Val != DBNull.Value)
                            UnitOfMeasure = (string)Val;
                        Val = Reader["DrawingImageSVG"];
                        if (Val != DBNull.Value)
                            DrawingImageSVG = (string)Val;
                        Val = Reader["DrawingImagePNG"];
                        if (Val != DBNull.Value)
                            DrawingImagePNG = (string)Val;
                        Val = Reader["Company"];
                        if (Val != DBNull.Value)
                            Company = (string)Val;
                        Val = Reader["NodeString"];
                        if (Val != DBNull.Value)
                            NodeString = (string)Val;
                        Val = Reader["PartDescription"];
                        if (Val != DBNull.Value)
                            PartDescription = (string)Val;
                        Val = Reader["ReplacementItemMasterCode"];
                        if (Val != DBNull.Value)
                            ReplacementItemMasterCode = (string)Val;
                        Val = Reader["ReplacementPartNote"];
                        if (Val != DBNull.Value)
                            ReplacementPartNote = (string)Val;
                        Val = Reader["ShippingClass"];
                        if (Val != DBNull.Value)
                            ShippingClass = (string)Val;
                        Val = Reader["ShippingQuantity"];
                        if (Val != DBNull.Value)
                            ShippingQuantity = (float)(double)Val;
                        Val = Reader["PartWidth"];
                        if (Val != DBNull.Value)
                            PartWidth = (float)(double)Val;
                        Val = Reader["PartHeight"];
                        if (Val != DBNull.Value)
                            PartHeight = (float)(double)Val;
                        Val = Reader["PartDepth"];
                        if (Val != DBNull.Value)
                            PartDepth = (float)(double)Val;
                        Val = Reader["PartWeight"];
                        if (Val != DBNull.Value)
                            PartWeight = (float)(double)Val;
                        Val = Reader["LeadTime"];
                        // LeadTime is read as an int and widened into the float field, so the
                        // LeadTime column is expected to be an integer type. The other
                        // measurements are read as doubles.
                        if (Val != DBNull.Value)
                            LeadTime = (int)Val;
                        Val = Reader["ExplodedViewDrawingName"];
                        if (Val != DBNull.Value)
                            ExplodedViewDrawingName = (string)Val;
                        Val = Reader["ExplodedViewDrawingDescription"];
                        if (Val != DBNull.Value)
                            ExplodedViewDrawingDescription = (string)Val;
                        Val = Reader["DrawingViewGrouping"];
                        if (Val != DBNull.Value)
                            DrawingViewGrouping = (string)Val;
                        Val = Reader["Bubble"];
                        if (Val != DBNull.Value)
                            Bubble = (string)Val;
                        Val = Reader["BubbleItems"];
                        if (Val != DBNull.Value)
                            BubbleItems = (string)Val;
                        Val = Reader["DiscountName"];
                        if (Val != DBNull.Value)
                            DiscountName = (string)Val;
                        Val = Reader["PPXFileName"];
                        if (Val != DBNull.Value)
                            PPXFileName = (string)Val;
                        Val = Reader["DXFFileName"];
                        if (Val != DBNull.Value)
                            DXFFileName = (string)Val;

                        // The last few columns use Convert or ToString instead of direct casts, so
                        // they accept any compatible column type rather than requiring one exact
                        // type.
                        Val = Reader["CutLengthUnitOfMeasure"];
                        if (Val != DBNull.Value)
                            CutLengthUnitOfMeasure = Val.ToString();

                        Val = Reader["PricingUnitOfMeasureSource"];
                        if (Val != DBNull.Value)
                            PricingUnitOfMeasureSource = (ZALDETIA.CommonLibrary.PartUnitOfMeasureSource)Convert.ToByte(Val);

                        Val = Reader["StockLength"];
                        if (Val != DBNull.Value)
                            StockLength = Convert.ToSingle(Val);

                        Val = Reader["DiscountCodeName"];
                        if (Val != DBNull.Value)
                            this.DiscountCodeName = Convert.ToString(Val);
                    }
                }
            }
        }

        /// <summary>
        /// Determines if the discount code for this object is valid for its brand.
        /// </summary>
        internal bool DiscountCodeIsValidForBrand(string centerPointConnectionString, Dictionary<int, int> pkBrandIDsToBrands, out string errorMsg)
        {
            // The method starts out valid, so a part with no discount code, or a call without a
            // connection string, returns true with an empty message.
            bool isValid = true;
            bool discountCodeFound = false;
            // -1 means the discount code's brand is not known. The brand comparison below runs
            // only after a lookup has replaced it.
            int partDiscountCodeForeignBrandID = -1;
            int partDistributorBrandPK = -1;
            int partDistributorBrandID;
            errorMsg = String.Empty;

            if (!String.IsNullOrEmpty(this.DiscountCodeName))
            {
                // Get the brand id of the discount code

                if (!String.IsNullOrEmpty(centerPointConnectionString) && centerPointConnectionString.Length > 0)
                {
                    using (SqlConnection _centerPointConn = new SqlConnection(centerPointConnectionString))
                    {
                        _centerPointConn.Open();
                        using (SqlCommand _centerPointCmd = new SqlCommand("[dbo].[GetDiscountCodeBrandID]", _centerPointConn))
                        {
                            _centerPointCmd.CommandType = CommandType.StoredProcedure;
                            _centerPointCmd.Parameters.AddWithValue("@DiscountCodeName", this.DiscountCodeName);

                            using (SqlDataReader _reader = _centerPointCmd.ExecuteReader())
                            {
                                // Only the first row returned by the stored procedure is used. A
                                // row whose BrandID is NULL counts as "not found", the same as no
                                // row at all.
                                if (_reader.Read() && _reader["BrandID"] != DBNull.Value)
                                {
                                    partDiscountCodeForeignBrandID = Convert.ToInt32(_reader["BrandID"]);
                                    discountCodeFound = true;
                                }
                            }

                            isValid = discountCodeFound;

                            if (!discountCodeFound)
                            {
                                errorMsg = "The following discount code could not be found:" + Environment.NewLine;
                                errorMsg += "\t" + this.DiscountCodeName;
                            }
                        }
                    }
                }

                // Check that the brand of the discount code matches the distributor brand of the part.

                if (partDiscountCodeForeignBrandID != -1)
                {
                    // pkBrandIDsToBrands maps this part's BrandID to the brand key that the
                    // discount-code database uses. If the part's brand has no entry, the key stays
                    // -1 and the code cannot match. Example: BrandID 7 maps to 42, so a code whose
                    // brand is 42 is valid and one whose brand is 43 is not.
                    if (pkBrandIDsToBrands.TryGetValue(this.BrandID, out partDistributorBrandID))
                        partDistributorBrandPK = partDistributorBrandID;

                    // A code that was not found never reaches this point, because its brand ID
                    // stayed -1. The "could not be found" message set earlier is therefore never
                    // replaced by the mismatch message.
                    isValid = partDiscountCodeForeignBrandID == partDistributorBrandPK;

                    if (!isValid)
                    {
                        errorMsg = "The following discount code is not valid for the brand:" + Environment.NewLine;
                        errorMsg += "\t" + this.DiscountCodeName;
                    }
                }
            }

            return isValid;
        }
    }
}
