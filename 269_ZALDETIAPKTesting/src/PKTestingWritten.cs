// Classes used within this part: ResultData (the result record of one test case run), DrawingResultsControl and
// PKConversionControl (two of ResultsControl's tabs), FormGroups (the PK test groups window 009's Form1 opens), the CSV
// report rows and list UnitTestProcess exports, and small dialogs (FormImportPKTestAlreadyExists, EditPKPriceMod,
// FormImportQuoteErrors, FormCopyTest).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PKConformanceRules;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// The results of one test case run: what was saved with the test and what PK 1 and PK 2 give (prices and price
    /// mods, BOM and drawing as zipped text, product search data), whether they match, and the messages. A worker
    /// thread hands it back as XML (GetSerialization / LoadSerialization); one CSV row block per test for the export.
    /// </summary>
    public class ResultData
    {
        public int ID { get; set; }
        public int GroupID { get; set; }
        public string GroupName { get; set; }
        public string DescriptionPKResult1 { get; set; }
        public bool EDIImported { get; set; }

        /// <summary>
        /// The saved price against what PK 1 and PK 2 give; the three Customer properties hold the
        /// same comparison for customer prices. Only the first three reach the CSV row.
        /// </summary>
        public double SavedPrice { get; set; }
        public double PK1Price { get; set; }
        public double PK2Price { get; set; }
        public double SavedPriceCustomer { get; set; }
        public double PK1PriceCustomer { get; set; }
        public double PK2PriceCustomer { get; set; }
        /// <summary>The price mods saved with the test.</summary>
        public PKTestPriceModList alMods { get; set; }
        /// <summary>
        /// Like alMods, this holds PKTestPriceMod items, which ModPairs writes as name and value.
        /// </summary>
        public PKTestPriceModList alCustomerMods { get; set; }
        /// <summary>The price mods PK 1 / PK 2 give (clsNameValueVisible, one per line item mod).</summary>
        public ArrayList alPK1Mods { get; set; }
        /// <summary>
        /// These lists hold clsNameValueVisible items. GetSerialization casts every item to that
        /// type, and after a round trip each Value is a string.
        /// </summary>
        public ArrayList alPK2Mods { get; set; }
        public ArrayList alPK1CustomerMods { get; set; }
        public ArrayList alPK2CustomerMods { get; set; }
        public PricingErrorList PricingErrors { get; set; }
        public int PK1PriceErrorsCount { get; set; }
        /// <summary>
        /// Starts empty rather than null, so HasErrors ignores it until a pricing comparison writes
        /// a message, and GetSerialization writes it as an empty element.
        /// </summary>
        public string PricingMessage { get; set; } = string.Empty;
        public string PricingMessageCustomer { get; set; }

        /// <summary>
        /// Zipped text: DrawingResultsControl unzips the drawing arrays with Zip.UnZipData, and the
        /// XML carries all of them as base64.
        /// </summary>
        public byte[] BomSavedResult { get; set; }
        public byte[] BomPKResult1 { get; set; }
        public byte[] BomPKResult2 { get; set; }
        /// <summary>
        /// The match flags default to true, so a part that was never compared counts as matching in
        /// HasErrors.
        /// </summary>
        public bool BomMatches { get; set; } = true;
        public byte[] DrawingSavedResult { get; set; }
        public byte[] DrawingPKResult1 { get; set; }
        public byte[] DrawingPKResult2 { get; set; }
        public bool DrawingMatches { get; set; } = true;
        /// <summary>A field: the drawing comparison fills it in by ref.</summary>
        public string DrawingErrorMessage = string.Empty;

        public NomenclaturePKTestResultData SavedNomenclaturePKTestData { get; set; }
        public NomenclaturePKTestResultData PK1NomenclaturePKTestData { get; set; }
        public NomenclaturePKTestResultData PK2NomenclaturePKTestData { get; set; }
        public bool NomenclatureMatches { get; set; } = true;
        public string NomenclatureErrors { get; set; }

        /// <summary>The conversion problems as the XML CompareAttributesDataHelper.GeneratePKVersionXML writes.</summary>
        public string PKConversionErrors { get; set; }
        /// <summary>
        /// This count drives three things: HasErrors, the showOnlyTestsWithPKAttributeErrors
        /// filter, and whether PKConversionErrors text is exported at all.
        /// </summary>
        public int PKConversionErrorsCount { get; set; }
        /// <summary>
        /// Initialised rather than null, so it is always written to the XML, even with no messages.
        /// </summary>
        public Dictionary<PKConversionErrorLevels, List<string>> PKConverionErrorDictionary { get; set; } = new Dictionary<PKConversionErrorLevels, List<string>>();
        public PKConformanceRuleList ConformanceRuleResultsPK1 { get; set; } = new PKConformanceRuleList();
        public PKConformanceRuleList ConformanceRuleResultsPK2 { get; set; } = new PKConformanceRuleList();
        public int ClientGroupingProcessedCount { get; set; }
        public string ErrorMessage { get; set; }

        public bool IncludeGroupInformationWithPriceModsOnExport { get; set; }
        public bool ExportErrorsAsDiscreteRows { get; set; }
        public bool IncludeErrorDetailsInExport { get; set; }

        /// <summary>
        /// True when any message is set, any conversion error is counted, or any comparison flag is
        /// false. It fills the fourth CSV column and drives the includeSuccessfulTests filter;
        /// being private, it is left out of the XML.
        /// </summary>
        private bool HasErrors
        {
            get
            {
                return !string.IsNullOrEmpty(ErrorMessage) || !string.IsNullOrEmpty(PricingMessage) || !string.IsNullOrEmpty(PricingMessageCustomer)
                    || PKConversionErrorsCount > 0 || !BomMatches || !DrawingMatches || !NomenclatureMatches;
            }
        }

        /// <summary>A value as one CSV field: quoted (inner quotes doubled) when it holds a comma, quote or line break.</summary>
        public static string CSVSafeString(string value)
        {
            // Null and empty both give an empty field.
            if (string.IsNullOrEmpty(value))
                return string.Empty;
            // For example, ab stays ab, and a,b becomes "a,b". The value say "x" becomes "say
            // ""x""" with the outer quotes added, so the field never splits the row.
            if (value.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0)
                return value;
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// The CSV rows of this test, in the columns of UnitTestProcess's header: the test's own columns, then its
        /// price mods side by side (saved, saved list, PK 1, PK 1 list, PK 2, PK 2 list), one mod per row.
        /// </summary>
        public string GetCSVString(string name, bool includeSuccessfulTests, bool showOnlyTestsWithPKAttributeErrors)
        {
            // The two filters work independently. Tests without errors are dropped unless
            // includeSuccessfulTests is set, and showOnlyTestsWithPKAttributeErrors also drops
            // tests whose only problems are pricing, BOM, drawing or nomenclature.
            if (!includeSuccessfulTests && !HasErrors)
                return string.Empty;
            if (showOnlyTestsWithPKAttributeErrors && PKConversionErrorsCount == 0)
                return string.Empty;

            // Prices use the invariant culture, so 12.5 is written as 12.5 in every locale and
            // never as 12,5, which would split the field.
            List<string> first = new List<string>
            {
                GroupID.ToString(), ID.ToString(), CSVSafeString(name), HasErrors.ToString(),
                SavedPrice.ToString(CultureInfo.InvariantCulture), PK1Price.ToString(CultureInfo.InvariantCulture), PK2Price.ToString(CultureInfo.InvariantCulture)
            };
            // Two extra columns that only appear when this switch is on; UnitTestProcess's header
            // has to match the same setting, or the mod columns shift.
            if (IncludeErrorDetailsInExport)
            {
                first.Add(CSVSafeString(PricingMessage));
                first.Add(CSVSafeString(PKConversionErrorsCount > 0 ? PKConversionErrors : string.Empty));
            }

            // Six lists in the fixed order saved, saved list, PK 1, PK 1 list, PK 2, PK 2 list;
            // each contributes two columns, name and value.
            List<string[]>[] mods = { ModPairs(alMods), ModPairs(alCustomerMods), ModPairs(alPK1Mods), ModPairs(alPK1CustomerMods), ModPairs(alPK2Mods), ModPairs(alPK2CustomerMods) };
            // Starts at 1 so a test without mods still writes its row. For example, 3 saved mods
            // and 5 PK 1 mods give 5 rows, with the saved columns blank on rows 4 and 5.
            int rows = 1;
            foreach (List<string[]> list in mods)
                rows = Math.Max(rows, list.Count);

            StringBuilder sb = new StringBuilder();
            for (int row = 0; row < rows; row++)
            {
                List<string> fields = new List<string>();
                for (int col = 0; col < first.Count; col++)
                {
                    // Later rows repeat the group and test columns only where the export asks for it.
                    bool keep = row == 0 || (IncludeGroupInformationWithPriceModsOnExport && col < 3);
                    fields.Add(keep ? first[col] : string.Empty);
                }
                foreach (List<string[]> list in mods)
                {
                    // A list shorter than the current row pads two empty fields, so every mod
                    // column stays in place.
                    fields.Add(row < list.Count ? list[row][0] : string.Empty);
                    fields.Add(row < list.Count ? list[row][1] : string.Empty);
                }
                sb.Append(string.Join(",", fields));
                sb.Append(Environment.NewLine);
            }
            return sb.ToString();
        }

        /// <summary>
        /// PKTestPriceMod items come from the saved lists and clsNameValueVisible items from the PK
        /// lists; any other item is skipped. A null list gives no pairs and so only blank columns.
        /// </summary>
        private static List<string[]> ModPairs(IEnumerable mods)
        {
            List<string[]> pairs = new List<string[]>();
            if (mods == null)
                return pairs;
            foreach (object mod in mods)
            {
                if (mod is PKTestPriceMod saved)
                    pairs.Add(new[] { CSVSafeString(saved.ModName), saved.ModValue.ToString(CultureInfo.InvariantCulture) });
                else if (mod is clsNameValueVisible pk)
                    pairs.Add(new[] { CSVSafeString(pk.Name), CSVSafeString(Convert.ToString(pk.Value, CultureInfo.InvariantCulture)) });
            }
            return pairs;
        }

        /// <summary>The whole result as XML, for the worker thread to hand back.</summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // With the declaration omitted, the string is a bare ResultData element that
            // LoadSerialization parses as the document element.
            using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                w.WriteStartElement("ResultData");
                // Walks the public properties by reflection, so a new public property with a
                // setter is written automatically, but only if its type is a scalar or has a
                // branch below.
                foreach (var p in GetType().GetProperties())
                {
                    object value = p.GetValue(this, null);
                    // A null property gets no element, so after loading, that property keeps
                    // whatever value the receiving instance had.
                    if (value == null || !p.CanWrite)
                        continue;
                    w.WriteStartElement(p.Name);
                    // Each type here has a matching branch in LoadSerialization keyed on the
                    // property type; a new list or object type needs a branch in both places.
                    if (value is byte[] bytes)
                        w.WriteBase64(bytes, 0, bytes.Length);
                    else if (value is PKTestPriceModList priceMods)
                        priceMods.WriteSerialization(w);
                    else if (value is PKConformanceRuleList rules)
                        rules.WriteSerialization(w);
                    else if (value is NomenclaturePKTestResultData nomenclature)
                        nomenclature.GetSerialization(w);
                    else if (value is ArrayList list)
                        foreach (clsNameValueVisible mod in list)
                        {
                            w.WriteStartElement("Mod");
                            w.WriteAttributeString("Name", mod.Name);
                            w.WriteAttributeString("Value", Convert.ToString(mod.Value, CultureInfo.InvariantCulture));
                            w.WriteEndElement();
                        }
                    else if (value is PricingErrorList errors)
                        new XmlSerializer(typeof(PricingErrorList)).Serialize(w, errors);
                    else if (value is Dictionary<PKConversionErrorLevels, List<string>> dictionary)
                        foreach (var kvp in dictionary)
                            foreach (string message in kvp.Value)
                            {
                                w.WriteStartElement("Message");
                                w.WriteAttributeString("Level", kvp.Key.ToString());
                                w.WriteString(message);
                                w.WriteEndElement();
                            }
                    else
                        w.WriteString(Convert.ToString(value, CultureInfo.InvariantCulture));
                    w.WriteEndElement();
                }
                // DrawingErrorMessage is a field, so the property walk misses it; it is written by
                // name after the properties and read by name first.
                w.WriteElementString("DrawingErrorMessage", DrawingErrorMessage);
                w.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Sets only the properties named by child elements, and names that match no property are
        /// skipped; load into a fresh instance to get a faithful copy.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.Name == "DrawingErrorMessage")
                {
                    DrawingErrorMessage = node.InnerText;
                    continue;
                }
                var p = GetType().GetProperty(node.Name);
                if (p == null)
                    continue;
                Type t = p.PropertyType;
                object value;
                if (t == typeof(byte[]))
                    value = Convert.FromBase64String(node.InnerText);
                else if (t == typeof(PKTestPriceModList))
                {
                    PKTestPriceModList mods = new PKTestPriceModList();
                    // An empty element yields an empty list rather than null.
                    if (node.FirstChild != null)
                        mods.LoadSerialization(node.FirstChild);
                    value = mods;
                }
                else if (t == typeof(PKConformanceRuleList))
                {
                    PKConformanceRuleList rules = new PKConformanceRuleList();
                    if (node.FirstChild != null)
                        rules.LoadSerialization(node.FirstChild);
                    value = rules;
                }
                else if (t == typeof(NomenclaturePKTestResultData))
                {
                    NomenclaturePKTestResultData nomenclature = new NomenclaturePKTestResultData();
                    if (node.FirstChild != null)
                        nomenclature.LoadSerialization(node.FirstChild);
                    value = nomenclature;
                }
                else if (t == typeof(ArrayList))
                {
                    ArrayList list = new ArrayList();
                    foreach (XmlNode mod in node.SelectNodes("Mod"))
                        list.Add(new clsNameValueVisible { Name = mod.Attributes["Name"].Value, Value = mod.Attributes["Value"].Value });
                    value = list;
                }
                else if (t == typeof(PricingErrorList))
                {
                    using (XmlNodeReader reader = new XmlNodeReader(node.FirstChild))
                        value = new XmlSerializer(typeof(PricingErrorList)).Deserialize(reader);
                }
                else if (t == typeof(Dictionary<PKConversionErrorLevels, List<string>>))
                {
                    var dictionary = new Dictionary<PKConversionErrorLevels, List<string>>();
                    foreach (XmlNode message in node.SelectNodes("Message"))
                    {
                        // Parses the level name that ToString wrote, so renaming an enum member
                        // breaks reading older XML.
                        var level = (PKConversionErrorLevels)Enum.Parse(typeof(PKConversionErrorLevels), message.Attributes["Level"].Value);
                        if (!dictionary.ContainsKey(level))
                            dictionary[level] = new List<string>();
                        dictionary[level].Add(message.InnerText);
                    }
                    value = dictionary;
                }
                else
                    value = Convert.ChangeType(node.InnerText, t, CultureInfo.InvariantCulture);
                p.SetValue(this, value, null);
            }
        }
    }

    /// <summary>Lists the conversion problems of one test case (the XML CompareAttributesDataHelper writes).</summary>
    public class PKConversionControl : UserControl
    {
        private readonly ListView lvErrors;

        public PKConversionControl()
        {
            lvErrors = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            lvErrors.Columns.Add("Level", 80);
            lvErrors.Columns.Add("Message", 400);
            lvErrors.Columns.Add("Value", 200);
            Controls.Add(lvErrors);
        }

        public int ResultCount { get { return lvErrors.Items.Count; } }

        public void Clear() { lvErrors.Items.Clear(); }

        /// <summary>
        /// Clears first, so a null or empty string leaves an empty list instead of the previous
        /// test's errors.
        /// </summary>
        public void LoadData(string pkConversionErrors)
        {
            Clear();
            if (string.IsNullOrEmpty(pkConversionErrors))
                return;
            foreach (PKConversionError error in CompareAttributesDataHelper.BuildPKConversionErrorListFromXML(pkConversionErrors))
            {
                ListViewItem item = new ListViewItem(error.Level.ToString());
                item.SubItems.Add(error.Message ?? string.Empty);
                item.SubItems.Add(error.Value ?? string.Empty);
                lvErrors.Items.Add(item);
            }
        }
    }

    /// <summary>Shows the drawing data of one test case side by side (saved, PK 1, PK 2) under the comparison's message.</summary>
    public class DrawingResultsControl : UserControl
    {
        private readonly Label lblResult;
        /// <summary>
        /// Index 0 is saved, 1 is PK 1 and 2 is PK 2, the same order LoadData uses.
        /// </summary>
        private readonly TextBox[] m_aDrawings = new TextBox[3];

        public DrawingResultsControl()
        {
            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, RowCount = 1 };
            for (int i = 0; i < 3; i++)
            {
                table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.3F));
                m_aDrawings[i] = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };
                table.Controls.Add(m_aDrawings[i], i, 0);
            }
            lblResult = new Label { Dock = DockStyle.Top, Height = 40 };
            // The Fill table is added before the Top label, so the label keeps its 40 pixels at
            // the top and the table takes the rest.
            Controls.Add(table);
            Controls.Add(lblResult);
        }

        public void Clear()
        {
            lblResult.Text = string.Empty;
            foreach (TextBox drawing in m_aDrawings)
                drawing.Text = string.Empty;
        }

        /// <summary>
        /// On a mismatch the label shows DrawingErrorMessage. A null or empty array gives a blank
        /// box without calling UnZipData.
        /// </summary>
        public void LoadData(ResultData data, PkTestingClass oTest)
        {
            Clear();
            lblResult.Text = data.DrawingMatches ? "Drawings match." : data.DrawingErrorMessage;
            byte[][] drawings = { data.DrawingSavedResult, data.DrawingPKResult1, data.DrawingPKResult2 };
            for (int i = 0; i < 3; i++)
                m_aDrawings[i].Text = drawings[i] == null || drawings[i].Length == 0 ? string.Empty : Zip.UnZipData(drawings[i]);
        }
    }

    /// <summary>
    /// The PK test groups of a business segment (the PK Testing entry of the main window's tools): pick a segment,
    /// then open a group's tests (FormPKTests) with a double-click or Open.
    /// </summary>
    public class FormGroups : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly bool m_bEnableBrandFiltering;
        private readonly AProgrammingPoints m_oProgrammingPoints;
        private readonly ComboBox cboBusinessSegment;
        private readonly ListView lvGroups;

        public FormGroups(Icon icon, clsApplicationObject appObject, bool enableBrandFiltering, AProgrammingPoints programmingPoints)
        {
            m_oAppObject = appObject;
            m_bEnableBrandFiltering = enableBrandFiltering;
            m_oProgrammingPoints = programmingPoints;

            // Each item is a BusinessSegment object; LoadGroups and OpenSelectedGroup cast the
            // selection back to it.
            cboBusinessSegment = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
            lvGroups = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false };
            lvGroups.Columns.Add("ID", 60);
            lvGroups.Columns.Add("Name", 300);
            lvGroups.Columns.Add("Type", 120);
            Button btnOpen = new Button { Text = "Open", Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 40 };
            buttons.Controls.Add(btnOpen);
            buttons.Controls.Add(btnClose);
            Controls.Add(lvGroups);
            Controls.Add(cboBusinessSegment);
            Controls.Add(buttons);
            ClientSize = new Size(520, 420);
            // Placed after ClientSize is set: Close sits 10 pixels from the right edge and Open 6
            // pixels left of it. The right anchors keep them there when the window resizes.
            btnClose.Location = new Point(ClientSize.Width - btnClose.Width - 10, 8);
            btnOpen.Location = new Point(btnClose.Left - btnOpen.Width - 6, 8);
            Text = "PK Testing";
            if (icon != null)
                Icon = icon;
            StartPosition = FormStartPosition.CenterParent;
            CancelButton = btnClose;

            // The handler is hooked before the list is filled, so setting SelectedIndex to 0 at
            // the end of the constructor already loads the first segment's groups.
            cboBusinessSegment.SelectedIndexChanged += (s, e) => LoadGroups();
            btnOpen.Click += (s, e) => OpenSelectedGroup();
            lvGroups.DoubleClick += (s, e) => OpenSelectedGroup();

            // Only the business segments returned for the current user are offered.
            foreach (BusinessSegment busSeg in m_oAppObject.DataAccess.GetBusinessSegmentsForUser(m_oAppObject.User.UserID))
                cboBusinessSegment.Items.Add(busSeg);
            if (cboBusinessSegment.Items.Count > 0)
                cboBusinessSegment.SelectedIndex = 0;
        }

        /// <summary>Lists the groups of the chosen business segment, of every client and market segment.</summary>
        private void LoadGroups()
        {
            lvGroups.Items.Clear();
            BusinessSegment busSeg = cboBusinessSegment.SelectedItem as BusinessSegment;
            if (busSeg == null)
                return;
            // Each item's Tag keeps its PKTestGroup, so OpenSelectedGroup gets the group without
            // another lookup.
            foreach (PKTestGroup group in m_oAppObject.PKTestDataAccess.GetAllPKTestGroups(Guid.Empty, busSeg.ID, string.Empty, m_oAppObject.User.UserID))
            {
                ListViewItem item = new ListViewItem(group.PKTestGroupID.ToString()) { Tag = group };
                item.SubItems.Add(group.Name);
                item.SubItems.Add(group.PKTestGroupType.ToString());
                lvGroups.Items.Add(item);
            }
        }

        private void OpenSelectedGroup()
        {
            if (lvGroups.SelectedItems.Count == 0)
                return;
            PKTestGroup group = (PKTestGroup)lvGroups.SelectedItems[0].Tag;
            // The business segment comes from the combo box and the market segment from the group.
            // The using block disposes the tests window once its modal loop ends.
            using (FormPKTests tests = new FormPKTests(Icon, m_oAppObject, group, (BusinessSegment)cboBusinessSegment.SelectedItem,
                group.MarketSegmentID, m_bEnableBrandFiltering, m_oProgrammingPoints))
            {
                tests.ShowDialog(this);
            }
        }
    }

    /// <summary>The rows of one CSV report: the header of its first row, then each row on its own line.</summary>
    public class CSVReportRowList : List<CSVReportRowBase>
    {
        /// <summary>
        /// The header comes from the first row only, so every row is expected to share its columns.
        /// An empty list gives an empty string with no header.
        /// </summary>
        public string WriteCSVString()
        {
            StringBuilder sb = new StringBuilder();
            if (Count > 0)
                sb.AppendLine(this[0].WriteHeaderCSV());
            foreach (CSVReportRowBase row in this)
                sb.AppendLine(row.WriteCSVString());
            return sb.ToString();
        }
    }

    /// <summary>A row with the four base columns followed by BOM Matches and Message.</summary>
    public class CSVReportRowBOM : CSVReportRowBase
    {
        public string BOMMatches { get; set; }
        public string ErrorMessage { get; set; }

        public CSVReportRowBOM(int groupID, string groupName, int testID, string testName) : base(groupID, groupName, testID, testName)
        {
            // Appended to the base's header columns in the same order WriteCSVString appends the
            // values, so header and data line up.
            SpecificHeaderRowColumns.Add("BOM Matches");
            SpecificHeaderRowColumns.Add("Message");
        }

        public override string WriteCSVString()
        {
            // Both values go through CSVSafeString, so a message containing a comma is quoted
            // instead of adding a column.
            return base.WriteCSVString() + "," + ResultData.CSVSafeString(BOMMatches) + "," + ResultData.CSVSafeString(ErrorMessage);
        }
    }

    /// <summary>A row with the four base columns followed by Drawing Matches and Message.</summary>
    public class CSVReportRowDrawing : CSVReportRowBase
    {
        public string DrawingMatches { get; set; }
        public string ErrorMessage { get; set; }

        public CSVReportRowDrawing(int groupID, string groupName, int testID, string testName) : base(groupID, groupName, testID, testName)
        {
            // Same pattern as the BOM row: two header columns that match the two values
            // WriteCSVString appends.
            SpecificHeaderRowColumns.Add("Drawing Matches");
            SpecificHeaderRowColumns.Add("Message");
        }

        public override string WriteCSVString()
        {
            return base.WriteCSVString() + "," + ResultData.CSVSafeString(DrawingMatches) + "," + ResultData.CSVSafeString(ErrorMessage);
        }
    }

    /// <summary>Asks what to do with an imported PK test that is already in the database, and whether to do the same for the rest.</summary>
    public class FormImportPKTestAlreadyExists : Form
    {
        private readonly RadioButton rbSkip, rbOverWrite, rbSaveAsNew;
        private readonly CheckBox chkRemember;

        public FormImportPKTestAlreadyExists(Icon icon, string message, bool rememberImportAction)
        {
            Label lblMessage = new Label { Text = message, Location = new Point(10, 10), Size = new Size(400, 60) };
            // Overwrite is preselected, so pressing OK without a change overwrites the test in the
            // database.
            rbOverWrite = new RadioButton { Text = "Overwrite the test in the database", Location = new Point(10, 75), Width = 400, Checked = true };
            rbSaveAsNew = new RadioButton { Text = "Save the imported test as a new test", Location = new Point(10, 100), Width = 400 };
            rbSkip = new RadioButton { Text = "Skip the imported test", Location = new Point(10, 125), Width = 400 };
            // Starts from the caller's current setting, so a choice made once can be shown again
            // for the next test.
            chkRemember = new CheckBox { Text = "Do this for the remaining tests", Location = new Point(10, 155), Width = 400, Checked = rememberImportAction };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(250, 190) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(335, 190) };
            Controls.AddRange(new Control[] { lblMessage, rbOverWrite, rbSaveAsNew, rbSkip, chkRemember, btnOK, btnCancel });
            ClientSize = new Size(420, 225);
            Text = "Import PK Tests";
            if (icon != null)
                Icon = icon;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// Checked in the order Skip, then SaveAsNew; anything else counts as OverWrite.
        /// </summary>
        public ImportActions ImportAction
        {
            get { return rbSkip.Checked ? ImportActions.Skip : rbSaveAsNew.Checked ? ImportActions.SaveAsNew : ImportActions.OverWrite; }
        }

        public bool RememberImportAction { get { return chkRemember.Checked; } }
    }

    /// <summary>Edits one saved price mod of a PK test (name, value, visible); OK writes them back to the mod.</summary>
    public class EditPKPriceMod : Form
    {
        /// <summary>
        /// The mod is changed only when OK is pressed with a valid number; Cancel leaves all three
        /// fields as they were.
        /// </summary>
        public EditPKPriceMod(Icon icon, PKTestPriceMod mod)
        {
            TextBox txtName = new TextBox { Text = mod.ModName ?? string.Empty, Location = new Point(80, 10), Width = 220 };
            // Shown and parsed in the current culture, so a German user sees and types 1,5.
            // NumberStyles.Any also accepts thousands separators and currency symbols.
            TextBox txtValue = new TextBox { Text = mod.ModValue.ToString(CultureInfo.CurrentCulture), Location = new Point(80, 40), Width = 100 };
            CheckBox chkVisible = new CheckBox { Text = "Visible", Checked = mod.ModVisible, Location = new Point(80, 70) };
            Button btnOK = new Button { Text = "OK", Location = new Point(140, 105) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(225, 105) };
            btnOK.Click += (s, e) =>
            {
                double value;
                // On an invalid number the dialog stays open and none of the three fields is
                // written, so the mod never ends up half edited.
                if (!double.TryParse(txtValue.Text, NumberStyles.Any, CultureInfo.CurrentCulture, out value))
                {
                    MessageBox.Show(this, "The value must be a number.", Text);
                    return;
                }
                mod.ModName = txtName.Text;
                mod.ModValue = value;
                mod.ModVisible = chkVisible.Checked;
                DialogResult = DialogResult.OK;
            };
            Controls.AddRange(new Control[] { new Label { Text = "Name", Location = new Point(10, 13), Width = 65 }, txtName,
                new Label { Text = "Value", Location = new Point(10, 43), Width = 65 }, txtValue, chkVisible, btnOK, btnCancel });
            ClientSize = new Size(310, 140);
            Text = "Price Mod";
            if (icon != null)
                Icon = icon;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }
    }

    /// <summary>Shows how many PK tests a quote import could not make, and the import's error log.</summary>
    public class FormImportQuoteErrors : Form
    {
        public FormImportQuoteErrors(string logFileName, int failedCount, string caption, Icon icon)
        {
            Label lblCount = new Label { Dock = DockStyle.Top, Height = 24, Text = failedCount + " PK test(s) could not be imported." };
            // A missing log file gives an empty box instead of an exception.
            TextBox txtLog = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill,
                Text = File.Exists(logFileName) ? File.ReadAllText(logFileName) : string.Empty };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            // The Fill text box is added before the Top label and the Bottom button, so both keep
            // their edges and the log fills the space between.
            Controls.Add(txtLog);
            Controls.Add(lblCount);
            Controls.Add(btnClose);
            ClientSize = new Size(600, 400);
            Text = caption;
            if (icon != null)
                Icon = icon;
            StartPosition = FormStartPosition.CenterParent;
            CancelButton = btnClose;
        }
    }

    /// <summary>
    /// Picks the group a PK test is copied or moved to (the groups of the same business and market segment and
    /// configurator type), and for a copy the new test's name.
    /// </summary>
    public class FormCopyTest : Form
    {
        private readonly TextBox txtName;
        private readonly Label lblName;
        private readonly ComboBox cboGroup;

        public FormCopyTest(Icon icon, string testName, int testGroupID, clsApplicationObject appObject, string action, ConfiguratorTypes type,
            int busSegID, string marketSegID, ConfiguratorClasses configuratorClass, bool enableBrandFiltering)
        {
            lblName = new Label { Text = "Name", Location = new Point(10, 13), Width = 60 };
            txtName = new TextBox { Text = testName ?? string.Empty, Location = new Point(75, 10), Width = 300 };
            cboGroup = new ComboBox { Location = new Point(75, 40), Width = 300, DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "Name" };
            // The action text names both the button and the caption; for example "Copy" gives
            // "Copy PK Test".
            Button btnOK = new Button { Text = action, Location = new Point(215, 75) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(300, 75) };
            btnOK.Click += (s, e) =>
            {
                // The group is always required, and the name only while ShowName is on; a blank or
                // spaces-only name blocks OK.
                if (cboGroup.SelectedItem == null || (ShowName && txtName.Text.Trim().Length == 0))
                    return;
                DialogResult = DialogResult.OK;
            };
            Controls.AddRange(new Control[] { lblName, txtName, new Label { Text = "Group", Location = new Point(10, 43), Width = 60 }, cboGroup, btnOK, btnCancel });
            ClientSize = new Size(385, 110);
            Text = action + " PK Test";
            if (icon != null)
                Icon = icon;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;

            // Only groups of the same configurator type are listed. The test's current group is
            // preselected; if it is not among them, nothing is selected and OK stays blocked until
            // the user picks one.
            foreach (PKTestGroup group in appObject.PKTestDataAccess.GetAllPKTestGroups(Guid.Empty, busSegID, marketSegID, appObject.User.UserID))
            {
                if (group.ConfiguratorType != type)
                    continue;
                cboGroup.Items.Add(group);
                if (group.PKTestGroupID == testGroupID)
                    cboGroup.SelectedItem = group;
            }
        }

        public bool ShowName
        {
            get { return txtName.Visible; }
            // Hides or shows the label together with the box; when it is off, OK no longer checks
            // the name.
            set { txtName.Visible = lblName.Visible = value; }
        }

        /// <summary>
        /// Trimmed, the same way the OK check trims it.
        /// </summary>
        public string TestName { get { return txtName.Text.Trim(); } }

        /// <summary>
        /// Read this only after OK: OK requires a selection, and with none the cast has no group to
        /// read.
        /// </summary>
        public int TestGroupID { get { return ((PKTestGroup)cboGroup.SelectedItem).PKTestGroupID; } }
    }
}
