using System;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
    /// <summary>
    /// A user's application preferences, kept inside the user's own serialization (clsUser writes and reads
    /// the "applicationpreferences" element through this class).
    /// </summary>
    public class ApplicationPrefs
    {
        public ApplicationPrefs(QuoteTabs defaultStartTab, bool alwaysUseConfigDefaultTab, LineItemControlViews defaultLineView, bool showChildLines, int lineItemControlToolTipSize)
        {
            DefaultStartTab = defaultStartTab;
            AlwaysUseConfigDefaultTab = alwaysUseConfigDefaultTab;
            LineItemControlView = defaultLineView;
            ShowChildLineItems = showChildLines;
            ImageToolTipSize = lineItemControlToolTipSize;
            ProjectsXML = string.Empty;
        }

        public QuoteTabs DefaultStartTab { get; set; }
        public bool AlwaysUseConfigDefaultTab { get; set; }
        public LineItemControlViews LineItemControlView { get; set; }
        public bool ShowChildLineItems { get; set; }
        public int ImageToolTipSize { get; set; }
        public string ProjectsXML { get; set; }
        public bool AutomatedPKManagementEnabled { get; set; }
        public int DaysToKeepPK { get; set; }
        public bool HideCustomerPricing { get; set; }
        public bool HideDealerPricing { get; set; }
        public bool HideManufacturerPricing { get; set; }
        public bool HideListPrice { get; set; }
        /// <summary>The resolution (pixels per inch) of the drawings made for the user; 72 as the drawing control's own default.</summary>
        public int ImagePPI { get; set; } = 72;
        /// <summary>Whether the configurator calculates design pressure ratings for the user (who also needs the right to).</summary>
        public bool CalculateDPRatings { get; set; }
        /// <summary>The fraction the user's inch measurements are rounded to; the configurator call's own default, 64ths.</summary>
        public MeasurementTypesFractionTolerance FractionTolerancePref { get; set; } = MeasurementTypesFractionTolerance.SixtyFour;
        /// <summary>The units the user works in (the main program forces it from the configuration).</summary>
        public ManufacturerMeasurementTypes UserType { get; set; }
        /// <summary>The language of the user's screens; the invariant culture falls back on the system's.</summary>
        public System.Globalization.CultureInfo InterfaceCulture { get; set; } = System.Globalization.CultureInfo.InvariantCulture;
        /// <summary>Keep the current (overridden) dealer price when a line is repriced.</summary>
        public bool KeepCurrentPrice { get; set; }
        /// <summary>The client shipping address the user picks as the default for new quotes (empty: none).</summary>
        public Guid DefaultShippingAddress { get; set; }
        /// <summary>Keep the current (overridden) customer price when a line is repriced.</summary>
        public bool KeepCurrentCustomerPrice { get; set; }
        /// <summary>Ask with the price override dialog instead of using the kept choices.</summary>
        public bool ShowOverRidePriceOptions { get; set; }
        /// <summary>Draw the line item control without hardware acceleration (for machines whose graphics driver fails it).</summary>
        public bool ForceLineItemControlSoftwareRenderMode { get; set; }
        /// <summary>The configurator new lines open in by default (a null choice for none).</summary>
        public ConfiguratorChoice DefaultConfiguratorChoice { get; set; }
        /// <summary>Start new quotes with the new quote wizard, and which of its steps to leave out.</summary>
        public bool EnableNewQuoteWorkflow { get; set; }
        public bool NoQuotePrefsInWorkflow { get; set; }
        public bool NoContactPrefsInWorkflow { get; set; }
        public bool ShowCreateContactInWorkflow { get; set; }

        /// <summary>One column of the quote search results as the user left it.</summary>
        public class ColumnHeader
        {
            public string Text { get; set; }
            public int Width { get; set; }
            public int DisplayIndex { get; set; }
        }

        /// <summary>Where the quote search form was and how big (its restored bounds); empty until it is first closed.</summary>
        public System.Drawing.Rectangle FormQuoteSearchCoordinates { get; set; }
        public System.Windows.Forms.FormWindowState FormQuoteSearchWindowState { get; set; }
        /// <summary>The header text of the column the quote search results are sorted by, and the order ("Ascending"/"Descending").</summary>
        public string FormQuoteSearchSortedColumnName { get; set; } = string.Empty;
        public string FormQuoteSearchSortedColumnOrder { get; set; } = string.Empty;
        /// <summary>The quote search result columns in display order.</summary>
        public System.Collections.Generic.List<ColumnHeader> QuoteSearchColumns { get; set; } = new System.Collections.Generic.List<ColumnHeader>();

        /// <summary>The user's saved views of the project tree grid.</summary>
        public ProjectTreeGridViewUserSettings ProjectTreeGridSettings { get; set; } = new ProjectTreeGridViewUserSettings();

        /// <summary>The report options last chosen, per report (when the configuration saves them).</summary>
        public ReportSettingsList SelectedReportSettings { get; set; } = new ReportSettingsList();

        /// <summary>The line item header's column widths the user left, for the full view and for the other views.</summary>
        public LineItemControlColumnList LineItemControlColumnsFull { get; set; } = new LineItemControlColumnList();
        public LineItemControlColumnList LineItemControlColumnsLite { get; set; } = new LineItemControlColumnList();
        /// <summary>Whether the line item tab shows its pricing summary panel.</summary>
        public bool ShowPricingSummaryInLineItemControl { get; set; }

        /// <summary>The user's standing answer to the vendor pricing reset question; none: ask each time.</summary>
        public IndependentPricingOptions? ResetVendorPricingPref { get; set; }

        /// <summary>
        /// The folder of this machine's copy of the preferences (ending in a separator), set by the application object.
        /// </summary>
        public static string PreferencesDirectory { get; set; } = string.Empty;

        /// <summary>How many quotes the user may have open at once; 0: the configuration's limit applies.</summary>
        public int OpenQuoteLimit { get; set; }
        /// <summary>The project tree filter the user picked instead of the configuration's; 0: none.</summary>
        public int ProjectTreeFilterOverride { get; set; }
        /// <summary>The main window's last bounds and state, and its splitters (0: not saved yet).</summary>
        public System.Drawing.Rectangle FormMainCoordinates { get; set; }
        public System.Windows.Forms.FormWindowState FormMainWindowState { get; set; }
        /// <summary>The report viewer's last bounds and state (empty: not saved yet).</summary>
        public System.Drawing.Rectangle FormPrintReportCoordinates { get; set; }
        public System.Windows.Forms.FormWindowState FormPrintReportWindowState { get; set; }
        public int ProjectControlSplitterPosition { get; set; }
        public int ContactSplitterPosition { get; set; }
        /// <summary>How saves and orders are queued (the first value: straight to the server).</summary>
        public QueueSaveType SaveInBackgroundOption { get; set; }
        public QueueSaveType OrderInBackgroundOption { get; set; }
        /// <summary>Whether order integration runs by itself after an order, and the folder it exports to.</summary>
        public bool AutoRunOrderIntegration { get; set; }
        public string OrderIntegrationExportPath { get; set; } = string.Empty;
        /// <summary>Whether logging off checks for updates.</summary>
        public bool CheckForUpdatesOnLogoff { get; set; }
        /// <summary>The screen resolution the user's drawings are made for (-1: not set).</summary>
        public int ResolutionWidth { get; set; } = -1;
        public int ResolutionHeight { get; set; } = -1;
        /// <summary>How the project tree orders the quotes (stored by its code; unknown codes read as alphabetical).</summary>
        public ProjectTreeSortOrders ProjectTreeSortOrder { get; set; } = ProjectTreeSortOrders.OrderAlphabetically;
        /// <summary>The brands and sales territories the custom items tab shows (empty: all; [-1]: none checked).</summary>
        public System.Collections.Generic.List<int> CustomProcessWFQBrandIDs { get; } = new System.Collections.Generic.List<int>();
        public System.Collections.Generic.List<int> CustomProcessWFQSalesTerritories { get; } = new System.Collections.Generic.List<int>();
        /// <summary>The new quote window's last size (empty: not saved yet) and its client columns.</summary>
        public System.Drawing.Rectangle RectFormNewQuote { get; set; }
        public NewQuoteColumnList NewQuoteColumnList { get; set; } = new NewQuoteColumnList();

        private static void LoadIDs(System.Collections.Generic.List<int> ids, string text)
        {
            ids.Clear();
            foreach (string id in text.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                ids.Add(int.Parse(id, System.Globalization.CultureInfo.InvariantCulture));
        }

        /// <summary>Keeps the project list (and the other preferences) on disk.</summary>
        public void SaveProjects()
        {
            Save();
        }

        /// <summary>Drops the stored project list (when projects come only from the quotes).</summary>
        public void ClearProjects()
        {
            ProjectsXML = string.Empty;
        }

        // The project grid's rows the user left expanded or collapsed, by user, then by row key.
        private readonly System.Collections.Generic.Dictionary<string, System.Collections.Generic.Dictionary<string, bool>> m_oGridPreferences =
            new System.Collections.Generic.Dictionary<string, System.Collections.Generic.Dictionary<string, bool>>();

        public void ClearGridPreferencesForUser(string userId)
        {
            m_oGridPreferences.Remove(userId);
        }

        public void StoreUserGridPreference(string userId, string rowKey, bool expanded)
        {
            System.Collections.Generic.Dictionary<string, bool> rows;
            if (!m_oGridPreferences.TryGetValue(userId, out rows))
                m_oGridPreferences[userId] = rows = new System.Collections.Generic.Dictionary<string, bool>();
            rows[rowKey] = expanded;
        }

        /// <summary>A copy of the user's stored row states (empty when none are stored).</summary>
        public System.Collections.Generic.Dictionary<string, bool> GetUserGridPreference(Guid userId)
        {
            System.Collections.Generic.Dictionary<string, bool> rows;
            return m_oGridPreferences.TryGetValue(userId.ToString(), out rows)
                ? new System.Collections.Generic.Dictionary<string, bool>(rows)
                : new System.Collections.Generic.Dictionary<string, bool>();
        }

        private const string LocalFileName = "Properties.xml";    // the name and root the Autoloader reads (129, 124)

        /// <summary>Writes the preferences to this machine's copy in PreferencesDirectory.</summary>
        public void Save()
        {
            File.WriteAllText(PreferencesDirectory + LocalFileName, GetSerialization("AppPreferences"));
        }

        /// <summary>When PreferencesDirectory is no longer previousDirectory, reads the copy kept there, if any.</summary>
        public void ReloadPreferencesIfNeeded(string previousDirectory)
        {
            string path = PreferencesDirectory + LocalFileName;
            if (previousDirectory != PreferencesDirectory && File.Exists(path))
            {
                XmlDocument document = new XmlDocument();
                document.Load(path);
                LoadSerialization(document.DocumentElement);
            }
        }

        public string GetSerialization()
        {
            return GetSerialization("applicationpreferences");
        }

        /// <summary>The preferences under the root element rootName: the user's serialization names it applicationpreferences,
        /// the copy beside the program AppPreferences, the root the Autoloader reads.</summary>
        private string GetSerialization(string rootName)
        {
            StringWriter oWriter = new StringWriter();
            XmlWriter w = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());
            w.WriteStartElement(rootName);
            w.WriteElementString("DefaultStartTab", DefaultStartTab.ToString());
            w.WriteElementString("AlwaysUseConfigDefaultTab", AlwaysUseConfigDefaultTab.ToString());
            w.WriteElementString("LineItemControlView", LineItemControlView.ToString());
            w.WriteElementString("ShowChildLineItems", ShowChildLineItems.ToString());
            w.WriteElementString("ImageToolTipSize", ImageToolTipSize.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ProjectsXML", ProjectsXML ?? string.Empty);
            w.WriteElementString("AutomatedPKManagementEnabled", AutomatedPKManagementEnabled.ToString());
            w.WriteElementString("DaysToKeepPK", DaysToKeepPK.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("HideCustomerPricing", HideCustomerPricing.ToString());
            w.WriteElementString("HideDealerPricing", HideDealerPricing.ToString());
            w.WriteElementString("HideManufacturerPricing", HideManufacturerPricing.ToString());
            w.WriteElementString("HideListPrice", HideListPrice.ToString());
            w.WriteElementString("ImagePPI", ImagePPI.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("CalculateDPRatings", CalculateDPRatings.ToString());
            w.WriteElementString("ForceLineItemControlSoftwareRenderMode", ForceLineItemControlSoftwareRenderMode.ToString());
            w.WriteStartElement("DefaultConfiguratorChoice");
            w.WriteRaw(DefaultConfiguratorChoice.GetSerialization());
            w.WriteEndElement();
            w.WriteElementString("EnableNewQuoteWorkflow", EnableNewQuoteWorkflow.ToString());
            w.WriteElementString("NoQuotePrefsInWorkflow", NoQuotePrefsInWorkflow.ToString());
            w.WriteElementString("NoContactPrefsInWorkflow", NoContactPrefsInWorkflow.ToString());
            w.WriteElementString("ShowCreateContactInWorkflow", ShowCreateContactInWorkflow.ToString());
            w.WriteElementString("FractionTolerancePref", ((int)FractionTolerancePref).ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("InterfaceCulture", InterfaceCulture.LCID.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("UserType", ((int)UserType).ToString(System.Globalization.CultureInfo.InvariantCulture));
            System.Drawing.Rectangle r = FormQuoteSearchCoordinates;
            w.WriteElementString("FormQuoteSearchCoordinates", string.Join(",", r.X, r.Y, r.Width, r.Height));
            w.WriteElementString("FormQuoteSearchWindowState", FormQuoteSearchWindowState.ToString());
            w.WriteElementString("FormQuoteSearchSortedColumnName", FormQuoteSearchSortedColumnName ?? string.Empty);
            w.WriteElementString("FormQuoteSearchSortedColumnOrder", FormQuoteSearchSortedColumnOrder ?? string.Empty);
            w.WriteStartElement("QuoteSearchColumns");
            foreach (ColumnHeader column in QuoteSearchColumns)
            {
                w.WriteStartElement("Column");
                w.WriteAttributeString("Text", column.Text ?? string.Empty);
                w.WriteAttributeString("Width", column.Width.ToString(System.Globalization.CultureInfo.InvariantCulture));
                w.WriteAttributeString("DisplayIndex", column.DisplayIndex.ToString(System.Globalization.CultureInfo.InvariantCulture));
                w.WriteEndElement();
            }
            w.WriteEndElement();
            w.WriteStartElement("ProjectTreeGridSettings");
            w.WriteRaw(ProjectTreeGridSettings.GetSerialization());
            w.WriteEndElement();
            if (ResetVendorPricingPref.HasValue)
                w.WriteElementString("ResetVendorPricingPref", ((int)ResetVendorPricingPref.Value).ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteStartElement("SelectedReportSettings");
            w.WriteRaw(SelectedReportSettings.GetSerialization());
            w.WriteEndElement();
            w.WriteStartElement("LineItemControlColumnsFull");
            w.WriteRaw(LineItemControlColumnsFull.GetSerialization());
            w.WriteEndElement();
            w.WriteStartElement("LineItemControlColumnsLite");
            w.WriteRaw(LineItemControlColumnsLite.GetSerialization());
            w.WriteEndElement();
            w.WriteElementString("ShowPricingSummaryInLineItemControl", ShowPricingSummaryInLineItemControl.ToString());
            w.WriteElementString("OpenQuoteLimit", OpenQuoteLimit.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ProjectTreeFilterOverride", ProjectTreeFilterOverride.ToString(System.Globalization.CultureInfo.InvariantCulture));
            System.Drawing.Rectangle fm = FormMainCoordinates;
            w.WriteElementString("FormMainCoordinates", string.Join(",", fm.X, fm.Y, fm.Width, fm.Height));
            w.WriteElementString("FormMainWindowState", FormMainWindowState.ToString());
            System.Drawing.Rectangle fp = FormPrintReportCoordinates;
            w.WriteElementString("FormPrintReportCoordinates", string.Join(",", fp.X, fp.Y, fp.Width, fp.Height));
            w.WriteElementString("FormPrintReportWindowState", FormPrintReportWindowState.ToString());
            w.WriteElementString("ProjectControlSplitterPosition", ProjectControlSplitterPosition.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ContactSplitterPosition", ContactSplitterPosition.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("SaveInBackgroundOption", SaveInBackgroundOption.ToString());
            w.WriteElementString("OrderInBackgroundOption", OrderInBackgroundOption.ToString());
            w.WriteElementString("AutoRunOrderIntegration", AutoRunOrderIntegration.ToString());
            w.WriteElementString("OrderIntegrationExportPath", OrderIntegrationExportPath ?? string.Empty);
            w.WriteElementString("CheckForUpdatesOnLogoff", CheckForUpdatesOnLogoff.ToString());
            w.WriteElementString("ResolutionWidth", ResolutionWidth.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ResolutionHeight", ResolutionHeight.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ProjectTreeSortOrder", ProjectTreeSortOrder.Code.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("CustomProcessWFQBrandIDs", string.Join(",", CustomProcessWFQBrandIDs));
            w.WriteElementString("CustomProcessWFQSalesTerritories", string.Join(",", CustomProcessWFQSalesTerritories));
            System.Drawing.Rectangle nq = RectFormNewQuote;
            w.WriteElementString("RectFormNewQuote", string.Join(",", nq.X, nq.Y, nq.Width, nq.Height));
            w.WriteStartElement("NewQuoteColumnList");
            w.WriteRaw(NewQuoteColumnList.GetSerialization());
            w.WriteEndElement();
            w.WriteStartElement("GridPreferences");
            foreach (var user in m_oGridPreferences)
                foreach (var row in user.Value)
                {
                    w.WriteStartElement("Row");
                    w.WriteAttributeString("User", user.Key);
                    w.WriteAttributeString("Key", row.Key);
                    w.WriteAttributeString("Expanded", row.Value.ToString());
                    w.WriteEndElement();
                }
            w.WriteEndElement();
            w.WriteEndElement();
            w.Flush();
            w.Close();
            return oWriter.ToString();
        }

        /// <summary>Reads the element written by GetSerialization; a missing child keeps its current value.</summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode n in rootNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "DefaultStartTab": DefaultStartTab = (QuoteTabs)Enum.Parse(typeof(QuoteTabs), n.InnerText); break;
                    case "AlwaysUseConfigDefaultTab": AlwaysUseConfigDefaultTab = bool.Parse(n.InnerText); break;
                    case "LineItemControlView": LineItemControlView = (LineItemControlViews)Enum.Parse(typeof(LineItemControlViews), n.InnerText); break;
                    case "ShowChildLineItems": ShowChildLineItems = bool.Parse(n.InnerText); break;
                    case "ImageToolTipSize": ImageToolTipSize = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "ProjectsXML": ProjectsXML = n.InnerText; break;
                    case "AutomatedPKManagementEnabled": AutomatedPKManagementEnabled = bool.Parse(n.InnerText); break;
                    case "DaysToKeepPK": DaysToKeepPK = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "HideCustomerPricing": HideCustomerPricing = bool.Parse(n.InnerText); break;
                    case "HideDealerPricing": HideDealerPricing = bool.Parse(n.InnerText); break;
                    case "HideManufacturerPricing": HideManufacturerPricing = bool.Parse(n.InnerText); break;
                    case "HideListPrice": HideListPrice = bool.Parse(n.InnerText); break;
                    case "ImagePPI": ImagePPI = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "CalculateDPRatings": CalculateDPRatings = bool.Parse(n.InnerText); break;
                    case "ForceLineItemControlSoftwareRenderMode": ForceLineItemControlSoftwareRenderMode = bool.Parse(n.InnerText); break;
                    case "DefaultConfiguratorChoice":
                        if (n.FirstChild != null)
                        {
                            ConfiguratorChoice choice = new ConfiguratorChoice();
                            choice.LoadSerialization(n.FirstChild);
                            DefaultConfiguratorChoice = choice;
                        }
                        break;
                    case "EnableNewQuoteWorkflow": EnableNewQuoteWorkflow = bool.Parse(n.InnerText); break;
                    case "NoQuotePrefsInWorkflow": NoQuotePrefsInWorkflow = bool.Parse(n.InnerText); break;
                    case "NoContactPrefsInWorkflow": NoContactPrefsInWorkflow = bool.Parse(n.InnerText); break;
                    case "ShowCreateContactInWorkflow": ShowCreateContactInWorkflow = bool.Parse(n.InnerText); break;
                    case "FractionTolerancePref": FractionTolerancePref = (MeasurementTypesFractionTolerance)int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "InterfaceCulture": InterfaceCulture = new System.Globalization.CultureInfo(int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture)); break;
                    case "UserType": UserType = (ManufacturerMeasurementTypes)int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "FormQuoteSearchCoordinates":
                        string[] parts = n.InnerText.Split(',');
                        if (parts.Length == 4)
                            FormQuoteSearchCoordinates = new System.Drawing.Rectangle(int.Parse(parts[0], System.Globalization.CultureInfo.InvariantCulture), int.Parse(parts[1], System.Globalization.CultureInfo.InvariantCulture),
                                int.Parse(parts[2], System.Globalization.CultureInfo.InvariantCulture), int.Parse(parts[3], System.Globalization.CultureInfo.InvariantCulture));
                        break;
                    case "FormQuoteSearchWindowState": FormQuoteSearchWindowState = (System.Windows.Forms.FormWindowState)Enum.Parse(typeof(System.Windows.Forms.FormWindowState), n.InnerText); break;
                    case "FormQuoteSearchSortedColumnName": FormQuoteSearchSortedColumnName = n.InnerText; break;
                    case "FormQuoteSearchSortedColumnOrder": FormQuoteSearchSortedColumnOrder = n.InnerText; break;
                    case "QuoteSearchColumns":
                        QuoteSearchColumns.Clear();
                        foreach (XmlNode c in n.ChildNodes)
                        {
                            QuoteSearchColumns.Add(new ColumnHeader
                            {
                                Text = c.Attributes["Text"]?.Value,
                                Width = int.Parse(c.Attributes["Width"].Value, System.Globalization.CultureInfo.InvariantCulture),
                                DisplayIndex = int.Parse(c.Attributes["DisplayIndex"].Value, System.Globalization.CultureInfo.InvariantCulture)
                            });
                        }
                        break;
                    case "ProjectTreeGridSettings": if (n.FirstChild != null) ProjectTreeGridSettings.LoadSerialization(n.FirstChild); break;
                    case "ResetVendorPricingPref": ResetVendorPricingPref = (IndependentPricingOptions)int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "SelectedReportSettings": if (n.FirstChild != null) SelectedReportSettings.LoadSerialization(n.FirstChild); break;
                    case "LineItemControlColumnsFull": LineItemControlColumnsFull = new LineItemControlColumnList(); if (n.FirstChild != null) LineItemControlColumnsFull.LoadSerialization(n.FirstChild); break;
                    case "ShowPricingSummaryInLineItemControl": ShowPricingSummaryInLineItemControl = bool.Parse(n.InnerText); break;
                    case "LineItemControlColumnsLite": LineItemControlColumnsLite = new LineItemControlColumnList(); if (n.FirstChild != null) LineItemControlColumnsLite.LoadSerialization(n.FirstChild); break;
                    case "OpenQuoteLimit": OpenQuoteLimit = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "ProjectTreeFilterOverride": ProjectTreeFilterOverride = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "FormMainCoordinates":
                        string[] fmParts = n.InnerText.Split(',');
                        if (fmParts.Length == 4)
                            FormMainCoordinates = new System.Drawing.Rectangle(int.Parse(fmParts[0], System.Globalization.CultureInfo.InvariantCulture), int.Parse(fmParts[1], System.Globalization.CultureInfo.InvariantCulture),
                                int.Parse(fmParts[2], System.Globalization.CultureInfo.InvariantCulture), int.Parse(fmParts[3], System.Globalization.CultureInfo.InvariantCulture));
                        break;
                    case "FormMainWindowState": FormMainWindowState = (System.Windows.Forms.FormWindowState)Enum.Parse(typeof(System.Windows.Forms.FormWindowState), n.InnerText); break;
                    case "FormPrintReportCoordinates":
                        string[] fpParts = n.InnerText.Split(',');
                        if (fpParts.Length == 4)
                            FormPrintReportCoordinates = new System.Drawing.Rectangle(int.Parse(fpParts[0], System.Globalization.CultureInfo.InvariantCulture), int.Parse(fpParts[1], System.Globalization.CultureInfo.InvariantCulture),
                                int.Parse(fpParts[2], System.Globalization.CultureInfo.InvariantCulture), int.Parse(fpParts[3], System.Globalization.CultureInfo.InvariantCulture));
                        break;
                    case "FormPrintReportWindowState": FormPrintReportWindowState = (System.Windows.Forms.FormWindowState)Enum.Parse(typeof(System.Windows.Forms.FormWindowState), n.InnerText); break;
                    case "ProjectControlSplitterPosition": ProjectControlSplitterPosition = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "ContactSplitterPosition": ContactSplitterPosition = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "SaveInBackgroundOption": SaveInBackgroundOption = (QueueSaveType)Enum.Parse(typeof(QueueSaveType), n.InnerText); break;
                    case "OrderInBackgroundOption": OrderInBackgroundOption = (QueueSaveType)Enum.Parse(typeof(QueueSaveType), n.InnerText); break;
                    case "AutoRunOrderIntegration": AutoRunOrderIntegration = bool.Parse(n.InnerText); break;
                    case "OrderIntegrationExportPath": OrderIntegrationExportPath = n.InnerText; break;
                    case "CheckForUpdatesOnLogoff": CheckForUpdatesOnLogoff = bool.Parse(n.InnerText); break;
                    case "ResolutionWidth": ResolutionWidth = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "ResolutionHeight": ResolutionHeight = int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture); break;
                    case "ProjectTreeSortOrder": ProjectTreeSortOrder = ProjectTreeSortOrders.GetOrderFromCode(int.Parse(n.InnerText, System.Globalization.CultureInfo.InvariantCulture)); break;
                    case "CustomProcessWFQBrandIDs": LoadIDs(CustomProcessWFQBrandIDs, n.InnerText); break;
                    case "CustomProcessWFQSalesTerritories": LoadIDs(CustomProcessWFQSalesTerritories, n.InnerText); break;
                    case "RectFormNewQuote":
                        string[] nqParts = n.InnerText.Split(',');
                        if (nqParts.Length == 4)
                            RectFormNewQuote = new System.Drawing.Rectangle(int.Parse(nqParts[0], System.Globalization.CultureInfo.InvariantCulture), int.Parse(nqParts[1], System.Globalization.CultureInfo.InvariantCulture),
                                int.Parse(nqParts[2], System.Globalization.CultureInfo.InvariantCulture), int.Parse(nqParts[3], System.Globalization.CultureInfo.InvariantCulture));
                        break;
                    case "NewQuoteColumnList": NewQuoteColumnList = new NewQuoteColumnList(); if (n.FirstChild != null) NewQuoteColumnList.LoadSerialization(n.FirstChild); break;
                    case "GridPreferences":
                        m_oGridPreferences.Clear();
                        foreach (XmlNode row in n.ChildNodes)
                            StoreUserGridPreference(row.Attributes["User"].Value, row.Attributes["Key"].Value, bool.Parse(row.Attributes["Expanded"].Value));
                        break;
                }
            }
        }
    }
}
