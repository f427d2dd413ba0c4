/*
 * Loads the UpdatePK window's WPF styles from a resource dictionary found through the assembly's
 * directory and exposes them under short key names. The constructor resolves the normal and debug
 * directories, loads the resource dictionary once, then looks up each named style and stores it
 * under its key. Callers index this dictionary instead of reading the resources themselves.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Keyed by string so that styles are fetched by name; Dictionary.Add throws ArgumentException
    /// on a repeated key, so each key added below must stay unique.
    /// </summary>
    public class UpdatePKStyleDictionary : Dictionary<string, Style>
    {
        #region "Public Methods"

        /// <summary>
        /// Internal, so only this assembly can construct it; appObj may be null, and the debug path
        /// then falls back to the assembly directory.
        /// </summary>
        internal UpdatePKStyleDictionary(clsApplicationObject appObj)
            : base()
        {
            // Directory of the running UpdatePK assembly, used as the normal location of the style
            // resources.
            string directory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Uses AppConfig.DebugAppPath only when appObj is present and that path is non-empty;
            // otherwise both paths passed below are the same assembly directory.
            string debugDirectory = appObj != null && !String.IsNullOrEmpty(appObj.AppConfig.DebugAppPath) ? appObj.AppConfig.DebugAppPath : directory;
            // Loaded once and shared by every GetStyle lookup that follows.
            System.Windows.ResourceDictionary resourceDictionary = UIHelper.LoadNonPreloadedStyles(directory, debugDirectory, "UpdatePK");

            // Each entry pairs a key with a StyleTarget and a style name in the resources. Keys do
            // not always match those names: "ResultsHeader" reads "UpdatePKResultsHeader",
            // "LineControl" reads "Line" and "DetailText" reads "DetailTextLine". Code that uses
            // this dictionary must use the key, not the resource name.
            this.Add("UpdatePK", UIHelper.GetStyle(StyleTarget.UpdatePK, "UpdatePK", resourceDictionary));
            this.Add("TopRow", UIHelper.GetStyle(StyleTarget.ContainerGrid, "TopRow", resourceDictionary));
            this.Add("SummaryRow", UIHelper.GetStyle(StyleTarget.ContainerGrid, "SummaryRow", resourceDictionary));
            this.Add("LineNumberHeader", UIHelper.GetStyle(StyleTarget.Status, "LineNumberHeader", resourceDictionary));
            this.Add("ResultsHeader", UIHelper.GetStyle(StyleTarget.Status, "UpdatePKResultsHeader", resourceDictionary));
            this.Add("BottomRow", UIHelper.GetStyle(StyleTarget.ContainerGrid, "BottomRow", resourceDictionary));
            this.Add("CurrentProcessingStatus", UIHelper.GetStyle(StyleTarget.Status, "CurrentProcessingStatus", resourceDictionary));
            this.Add("PricingSummaryHeader", UIHelper.GetStyle(StyleTarget.Status, "PricingSummaryHeader", resourceDictionary));
            this.Add("PricingSummaryValue", UIHelper.GetStyle(StyleTarget.Status, "PricingSummaryValue", resourceDictionary));
            this.Add("LineControl", UIHelper.GetStyle(StyleTarget.LineNumber, "Line", resourceDictionary));
            this.Add("DetailText", UIHelper.GetStyle(StyleTarget.Status, "DetailTextLine", resourceDictionary));
            this.Add("DetailListViewItem", UIHelper.GetStyle(StyleTarget.ListViewItem, "DetailItems", resourceDictionary));
            this.Add("DetailHeaderText", UIHelper.GetStyle(StyleTarget.Status, "DetailHeaderText", resourceDictionary));
            this.Add("DetailDataText", UIHelper.GetStyle(StyleTarget.Status, "DetailDataText", resourceDictionary));
            this.Add("DetailControl", UIHelper.GetStyle(StyleTarget.LineNumber, "DetailControl", resourceDictionary));
            this.Add("LineNumberData", UIHelper.GetStyle(StyleTarget.Status, "LineNumberData", resourceDictionary));
            this.Add("SoftLimitation", UIHelper.GetStyle(StyleTarget.Link, "SoftLimitation", resourceDictionary));
            this.Add("HardLimitation", UIHelper.GetStyle(StyleTarget.Link, "HardLimitation", resourceDictionary));
            this.Add("UpdatePKMessageForTwoStepRow", UIHelper.GetStyle(StyleTarget.ContainerGrid, "UpdatePKMessageForTwoStepRow", resourceDictionary));
            this.Add("UpdatePKMessageForTwoStep", UIHelper.GetStyle(StyleTarget.Status, "UpdatePKMessageForTwoStep", resourceDictionary));
        }

        #endregion
    }
}
