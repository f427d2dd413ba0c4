/*
 * Builds and caches a single dictionary of WPF styles for the installation-charge screens, keyed
 * by names such as "BaseButton". The private constructor loads the InstallationCharge style
 * resources through UIHelper. It then fills each key by asking UIHelper for a style by target
 * control type and variant name, where an empty variant selects the base style. GetOrCreate
 * creates the instance on its first call and hands back that same instance afterwards, so the
 * appObj passed on later calls has no effect.
 */
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.GeneralUI
{
    public class InstallationChargeStyleDictionary : Dictionary<string, Style>
    {
        /// <summary>
        /// Holds the shared instance; null until GetOrCreate first runs.
        /// </summary>
        static InstallationChargeStyleDictionary StyleDictionary;

        private InstallationChargeStyleDictionary(clsApplicationObject appObj)
        {
            string sUIAssemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Styles load from the UI assembly's folder unless a DebugAppPath is configured; for
            // example, a null appObj or an empty DebugAppPath makes both paths the assembly
            // folder.
            string sAppPath = (appObj == null || string.IsNullOrEmpty(appObj.AppConfig.DebugAppPath)) ? sUIAssemblyPath : appObj.AppConfig.DebugAppPath;

            ResourceDictionary resDict = UIHelper.LoadNonPreloadedStyles(sUIAssemblyPath, sAppPath, "InstallationCharge");
            // Dictionary.Add throws on a duplicate key, so each key name below must be unique.
            this.Add("BaseLabel", UIHelper.GetStyle(StyleTarget.Label, "", resDict));
            this.Add("BaseButton", UIHelper.GetStyle(StyleTarget.Button, "", resDict));
            this.Add("BaseButtonNavigation", UIHelper.GetStyle(StyleTarget.Button, "Navigation", resDict));
            this.Add("BaseGridViewColumnHeader", UIHelper.GetStyle(StyleTarget.GridViewColumnHeader, "", resDict));
            this.Add("BaseTextBlock", UIHelper.GetStyle(StyleTarget.TextBlock, "", resDict));
            this.Add("BaseTextBlockBold", UIHelper.GetStyle(StyleTarget.TextBlock, "Bold", resDict));
            this.Add("BaseListView", UIHelper.GetStyle(StyleTarget.ListView, "", resDict));
            this.Add("BaseListViewItem", UIHelper.GetStyle(StyleTarget.ListViewItem, "", resDict));
            this.Add("BaseGroupItem", UIHelper.GetStyle(StyleTarget.GroupItem, "", resDict));
            this.Add("BaseGroupItemCharge", UIHelper.GetStyle(StyleTarget.GroupItem, "Charge", resDict));
            this.Add("BaseGroupBox", UIHelper.GetStyle(StyleTarget.GroupBox, "", resDict));
            this.Add("BaseGroupBoxDimGray", UIHelper.GetStyle(StyleTarget.GroupBox, "DimGray", resDict));
            this.Add("BaseBorderHeader", UIHelper.GetStyle(StyleTarget.Border, "Header", resDict));
            this.Add("BaseBorderWhite", UIHelper.GetStyle(StyleTarget.Border, "White", resDict));
            this.Add("BaseBorderAliceBlue", UIHelper.GetStyle(StyleTarget.Border, "AliceBlue", resDict));
            this.Add("BaseBorderCell", UIHelper.GetStyle(StyleTarget.Border, "Cell", resDict));
            this.Add("BaseBorderButton", UIHelper.GetStyle(StyleTarget.Border, "Button", resDict));
            this.Add("BaseGridHeader", UIHelper.GetStyle(StyleTarget.Grid, "Header", resDict));
            // The checkbox entry is looked up with the Header variant rather than the base style.
            this.Add("BaseCheckBox", UIHelper.GetStyle(StyleTarget.CheckBox, "Header", resDict));
        }

        public static InstallationChargeStyleDictionary GetOrCreate(clsApplicationObject appObj)
        {
            // Only the first call constructs the dictionary; every later call returns the cached
            // one.
            if (StyleDictionary == null)
            {
                StyleDictionary = new InstallationChargeStyleDictionary(appObj);
            }

            return StyleDictionary;
        }
    }
}
