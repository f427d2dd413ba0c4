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
        /// <summary>The units the user works in (the main program forces it from the configuration).</summary>
        public ManufacturerMeasurementTypes UserType { get; set; }
        /// <summary>The language of the user's screens; the invariant culture falls back on the system's.</summary>
        public System.Globalization.CultureInfo InterfaceCulture { get; set; } = System.Globalization.CultureInfo.InvariantCulture;

        /// <summary>
        /// The folder of this machine's copy of the preferences (ending in a separator), set by the application object.
        /// </summary>
        public static string PreferencesDirectory { get; set; } = string.Empty;

        private const string LocalFileName = "ApplicationPreferences.xml";

        /// <summary>Writes the preferences to this machine's copy in PreferencesDirectory.</summary>
        public void Save()
        {
            File.WriteAllText(PreferencesDirectory + LocalFileName, GetSerialization());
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
            StringWriter oWriter = new StringWriter();
            XmlWriter w = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());
            w.WriteStartElement("applicationpreferences");
            w.WriteElementString("DefaultStartTab", DefaultStartTab.ToString());
            w.WriteElementString("AlwaysUseConfigDefaultTab", AlwaysUseConfigDefaultTab.ToString());
            w.WriteElementString("LineItemControlView", LineItemControlView.ToString());
            w.WriteElementString("ShowChildLineItems", ShowChildLineItems.ToString());
            w.WriteElementString("ImageToolTipSize", ImageToolTipSize.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("ProjectsXML", ProjectsXML ?? string.Empty);
            w.WriteElementString("AutomatedPKManagementEnabled", AutomatedPKManagementEnabled.ToString());
            w.WriteElementString("DaysToKeepPK", DaysToKeepPK.ToString(System.Globalization.CultureInfo.InvariantCulture));
            w.WriteElementString("HideCustomerPricing", HideCustomerPricing.ToString());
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
                }
            }
        }
    }
}
