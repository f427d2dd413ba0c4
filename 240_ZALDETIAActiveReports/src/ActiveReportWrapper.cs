/*
 * Puts the two ActiveReports object models behind one API. Each public instance member checks
 * LayoutType and forwards to a private V2 or V9 twin, which casts ReportObject to the
 * V1ActiveReport or V2SectionReport alias. The static helpers do the same for report objects and
 * controls passed in by the caller. The full constructor works in a fixed order: create the empty
 * report, register script references, add the ItemBag named item, load the layout from a file or
 * string, then attach an XML data source. LoadSubReports walks the subreport controls, builds a
 * child wrapper for each named report and recurses into it, RunReport generates the pages with
 * optional printer-name clearing, and Dispose tears down the subreports before the parent.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Drawing;

using ZALDETIA.CommonLibrary;

using V1Ns = DataDynamics.ActiveReports;
using V2Ns = GrapeCity.ActiveReports;
using Printing = System.Drawing.Printing;

// Makes the code less readable, but fewer instances of making it unreadable
using V1ActiveReport = DataDynamics.ActiveReports.ActiveReport;
using V2SectionReport = GrapeCity.ActiveReports.SectionReport;
using V2SectionReportModel = GrapeCity.ActiveReports.SectionReportModel;
using V1SubReport = DataDynamics.ActiveReports.SubReport;
using V2SubReport = GrapeCity.ActiveReports.SectionReportModel.SubReport;
using V1XMLDataSource = DataDynamics.ActiveReports.DataSources.XMLDataSource;
using V2XMLDataSource = GrapeCity.ActiveReports.Data.XMLDataSource;
using V1Section = DataDynamics.ActiveReports.Section;
using V2Section = GrapeCity.ActiveReports.SectionReportModel.Section;
using V1ARControl = DataDynamics.ActiveReports.ARControl;
using V2ARControl = GrapeCity.ActiveReports.SectionReportModel.ARControl;
using V1Document = DataDynamics.ActiveReports.Document;
using V2Document = GrapeCity.ActiveReports.Document;
using V1StyleSheet = DataDynamics.ActiveReports.StyleSheet;
using V2StyleSheet = GrapeCity.ActiveReports.SectionReportModel.StyleSheet;
using V1TextBox = DataDynamics.ActiveReports.TextBox;
using V2TextBox = GrapeCity.ActiveReports.SectionReportModel.TextBox;
using V1Label = DataDynamics.ActiveReports.Label;
using V2Label = GrapeCity.ActiveReports.SectionReportModel.Label;
using V1CheckBox = DataDynamics.ActiveReports.CheckBox;
using V2CheckBox = GrapeCity.ActiveReports.SectionReportModel.CheckBox;
using V1Page = DataDynamics.ActiveReports.Document.Page;
using V2Page = GrapeCity.ActiveReports.Document.Section.Page;

namespace ZALDETIA.ActiveReports
{
    /// <summary>
    /// This class wraps both ActiveReports v2 and v9 reports and performs the versioned API calls internally.
    /// </summary>
    public class ActiveReportWrapper : IDisposable
    {
        #region Constructors
        /// <summary>
        /// Create an empty wrapper for the provided version of ActiveReports
        /// </summary>
        public ActiveReportWrapper(ActiveReportLayoutType LayoutType)
            : this(LayoutType, null, (LayoutType == ActiveReportLayoutType.Version2) ? (object)CreateReportObjectV2() : (object)CreateReportObjectV9())
        {
        }

        /// <summary>
        /// Create an empty wrapper for the provided version of ActiveReports
        /// </summary>
        public ActiveReportWrapper(ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences)
            : this(LayoutType, ScriptReferences, (LayoutType == ActiveReportLayoutType.Version2) ? (object)CreateReportObjectV2() : (object)CreateReportObjectV9())
        {
        }

        /// <summary>
        /// Wrap the provided ActiveReports object, copying out the necessary properties
        /// </summary>
        public ActiveReportWrapper(ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, object ReportObject)
        {
            // LayoutType has to be assigned before the script loop below, because
            // AddScriptReference dispatches on it. The stored value also decides every later cast
            // of ReportObject, so passing a report object of the other model leads to an
            // InvalidCastException on its first use.
            this.LayoutType = LayoutType;
            this.ReportObject = ReportObject;

            // A null or empty list leaves the ScriptReferences property null rather than empty.
            // Each entry's FileName goes to AddScriptReference, and its bool result is discarded
            // here. A Version2 report, or a Version9 add that fails, therefore skips that entry,
            // while the list is still stored as given.
            if (ScriptReferences != null && ScriptReferences.Count > 0)
            {
                this.ScriptReferences = ScriptReferences;
                foreach (ScriptReference oScriptRef in ScriptReferences)
                {
                    AddScriptReference(oScriptRef.FileName);
                }
            }
        }

        /// <summary>
        /// Create a wrapper prepared to print a report in the provided
        /// ActiveReports version, optionally including scripts
        /// </summary>
        public ActiveReportWrapper(ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, string DefinitionSource, bool DefinitionSourceIsFile, string RecordSetPattern, string DataSource, bool DataSourceIsFile)
            : this(LayoutType, ScriptReferences)
        {
            // The ItemBag is registered on the freshly created, still empty report. Only after
            // that is the layout loaded into it, and the data source is attached last of all.
            AddItemBag();

            // DefinitionSourceIsFile decides how DefinitionSource is read: either as a path handed
            // to LoadLayoutFromFile, or as the layout XML text itself handed to LoadLayoutFromXML.
            if (DefinitionSourceIsFile)
            {
                LoadLayoutFromFile(DefinitionSource);
            }
            else
            {
                LoadLayoutFromXML(DefinitionSource);
            }

            // The data source is built for the same LayoutType as the report, so SetDataSource's
            // cast and the report's own expectations agree. With DataSourceIsFile true, DataSource
            // is a path, and a path ending in .enc is decrypted first. Otherwise it is XML text.
            SetDataSource(ActiveReportWrapper.GetXMLDataSource(LayoutType, RecordSetPattern, DataSource, DataSourceIsFile));
        }
        #endregion Constructors
    
        #region Add Report Content Via Object
        /// <summary>
        /// Add an ZALDETIA.CommonLibrary.ReportItemBag to the report and
        /// load it with current user data.
        /// </summary>
        public void AddItemBag()
        {
            // Both branches register a new ReportItemBag under the name ItemBag on ReportObject.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                DoAddItemBagV2(ReportObject);
            }
            else
            {
                DoAddItemBagV9(ReportObject);
            }
        }

        /// <summary>
        /// Load the report from a string containing the report XML for
        /// the report's ActiveReports version
        /// </summary>
        public void LoadLayoutFromXML(string XMLDefinition)
        {
            // The Version2 path turns the string into a Unicode MemoryStream and loads it under
            // the invariant culture. The Version9 path reads the string through an XmlReader with
            // no culture change.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                LoadLayoutFromXMLV2(XMLDefinition);
            }
            else
            {
                LoadLayoutFromXMLV9(XMLDefinition);
            }
        }

        /// <summary>
        /// Load the report from an xml file containing the report XML for
        /// the report's ActiveReports version
        /// </summary>
        public void LoadLayoutFromFile(string FileName)
        {
            // The Version2 branch hands the path straight to LoadLayout. The Version9 branch opens
            // it itself with XmlReader.Create and closes it again afterwards.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                LoadLayoutFromFileV2(FileName);
            }
            else
            {
                LoadLayoutFromFileV9(FileName);
            }
        }

        /// <summary>
        /// Load the report from an xml stream containing the report XML for
        /// the report's ActiveReports version
        /// </summary>
        public void LoadLayoutFromStream(Stream Stream)
        {
            // The caller keeps ownership of Stream. Neither branch disposes it, and the XmlReader
            // used by the Version9 branch leaves its input open under default settings.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                LoadLayoutFromStreamV2(Stream);
            }
            else
            {
                LoadLayoutFromStreamV9(Stream);
            }
        }

        /// <summary>
        /// Returns the backing report from a subreport control for the report's ActiveReports version
        /// </summary>
        public object GetSubReportReport(object SubReport)
        {
            // SubReport must be a subreport control of this wrapper's model. The result is that
            // control's Report, returned as object, just like ReportObject.
            return (LayoutType == ActiveReportLayoutType.Version2) ? (object)GetSubReportReportV2(SubReport) : GetSubReportReportV9(SubReport);
        }

        /// <summary>
        /// Utility to set this report as the report of the subreport control
        /// in the version of this wrapper
        /// </summary>
        public void SetAsSubReport(object SubReport)
        {
            // Makes this wrapper's ReportObject the report behind the given control.
            // LoadSubReports calls this for every child it builds, after checking that the child's
            // layout type equals this one.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetAsSubReportV2(SubReport);
            }
            else
            {
                SetAsSubReportV9(SubReport);
            }
        }

        /// <summary>
        /// Set the datasource for the internal report
        /// </summary>
        public void SetDataSource(object DataSource)
        {
            // Replaces the report's DataSource with whatever object is passed. The constructor
            // passes the result of GetXMLDataSource, which is already built for the matching
            // model.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetDataSourceV2(DataSource);
            }
            else
            {
                SetDataSourceV9(DataSource);
            }
        }

        /// <summary>
        /// Prints all of the pages of the report to the specified printer.
        /// Doesn't send the job to printer processor until the entire job has been generated.
        /// </summary>
        public void PrintAllPages(string ReportName, Printing.PrinterSettings PrinterSetting)
        {
            // Pages are taken from the report's Document, so they must have been generated
            // earlier, for example by RunReport. Of PrinterSetting, only PrinterName is used.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                PrintAllPagesV2(ReportName, PrinterSetting);
            }
            else
            {
                PrintAllPagesV9(ReportName, PrinterSetting);
            }
        }

        /// <summary>
        /// RunReport, optionally first copying the ActiveReports page settings to the printer.
        /// This ensures that custom paper sizes are used, which is neccessary when running a report.
        /// </summary>
        public void RunReport(bool ClearPrinterName)
        {
            // This document wrapper is held across the whole run. That way the printer name saved
            // before Run can be written back to the same document afterwards.
            ActiveReportDocument oDocument = GetDocument();
            // Stays empty when ClearPrinterName is false, and it is only read back when
            // ClearPrinterName is true.
            string OriginalPrinterName = string.Empty;

            //  If the document's printer name is set to a fake printer (like XPS writer), then use the paper
            //  settings from the page settings and manually set the document's paper size.  This will enable
            //  user selection of custom paper sizes for non-printed outputs.
            if (ClearPrinterName)
            {
                // The order is save the name, blank it, then copy the page settings. Orientation,
                // paper kind and, for custom paper, the width and height are therefore pushed to
                // the printer while no printer name is set.
                OriginalPrinterName = oDocument.PrinterName;
                oDocument.PrinterName = string.Empty;
                CopyPageSettingsToPrinter();
            }

            // Both branches call Run(false). The Version2 branch sets the license on the report
            // first.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                DoRunReportV2();
            }
            else
            {
                DoRunReportV9();
            }

            // After the run, the saved name is restored and the page settings are copied once
            // more, now for that printer. If either step throws, the printer name is left empty
            // and the exception does not escape. The run itself is not repeated.
            if (ClearPrinterName)
            {
                try
                {
                    oDocument.PrinterName = OriginalPrinterName;
                    CopyPageSettingsToPrinter();
                }
                catch { oDocument.PrinterName = string.Empty; }
            }
        }

        /// <summary>
        /// Recursively load and set the subreports for this report from a list
        /// of IActiveReport objects
        /// </summary>
        public void LoadSubReports(string ReportSource, bool ReportSourceIsFile, System.Collections.IList AllActiveReports)
        {
            // The list becomes the State object, and the static matcher
            // LoadSubReportFromAllActiveReports becomes the delegate. ReportSource and
            // ReportSourceIsFile are forwarded as the data source for every child, not as layout
            // sources.
            LoadSubReports(ReportSource, ReportSourceIsFile, LoadSubReportFromAllActiveReports, AllActiveReports);
        }

        /// <summary>
        /// Examine the subreports in this report to find a list
        /// of subreport names.
        /// </summary>
        public List<string> GetSubReportNames(string FormatString)
        {
            // The list starts as null and is created only when the first subreport is found. A
            // report without subreport controls therefore returns null, not an empty list. Each
            // name goes through string.Format, so FormatString needs {0} to include it: "Sub_{0}"
            // with ReportName "Totals" gives "Sub_Totals". Duplicate names are kept.
            List<string> oSubReportNames = null;
            foreach (object oItem in GetSubReports())
            {
                if (oSubReportNames == null)
                {
                    oSubReportNames = new List<string>();
                }

                oSubReportNames.Add(string.Format(FormatString, GetSubReportName(oItem)));
            }

            return oSubReportNames;
        }

        /// <summary>
        /// Recursively load the subreports in this report from a source
        /// object and a delegate that knows how to translate the sub report
        /// name into the source.
        /// </summary>
        public void LoadSubReports(string DataSource, bool DataSourceIsFile, LoadSubreportByName LoadSubReportByName, object State)
        {
            // Each subreport control is resolved by its ReportName through the delegate, which
            // receives State unchanged on every level of the recursion.
            foreach (object oChildSubReport in GetSubReports())
            {
                string SubReportName = GetSubReportName(oChildSubReport);

                IActiveReport oChildReportContent = LoadSubReportByName.Invoke(SubReportName, State);

                // A null result stops the whole load with an exception. Subreports attached
                // earlier in this loop stay attached.
                if (oChildReportContent == null)
                {
                    throw new Exception("Can't find subreport " + SubReportName + ".  Make sure that this report exists.");
                }

                // The child wrapper is built with this report's LayoutType and loads the child's
                // Definition into it. A definition written for the other model is therefore
                // refused here, before any load is tried.
                if (oChildReportContent.LayoutType != LayoutType)
                {
                    throw new Exception("Subreport " + SubReportName + " has layout type " + oChildReportContent.LayoutType.ToString() + ", which conflicts with this report's layout type " + LayoutType.ToString());
                }

                // Each child goes through the full constructor. It gets its own script references
                // and ItemBag, its layout is loaded from the Definition string (never from a
                // file), and it gets a new XML data source made from the parent's DataSource and
                // filtered by the child's RecordSetPattern. Every level thus reads the same data,
                // and a .enc file is decrypted again for each child.
                ActiveReportWrapper oChildReport = new ActiveReportWrapper(LayoutType, oChildReportContent.ScriptReferences, oChildReportContent.Definition, false, oChildReportContent.RecordSetPattern, DataSource, DataSourceIsFile);
                // The child's report object is attached to the control before recursing. The child
                // wrapper itself is not kept; only its report object stays reachable, through the
                // control.
                oChildReport.SetAsSubReport(oChildSubReport);

                // Finally, recursively set this report's subreports
                oChildReport.LoadSubReports(DataSource, DataSourceIsFile, LoadSubReportByName, State);
            }
        }

        /// <summary>
        /// Returns a new ZALDETIA.ActiveReports.ActiveReportDocument compatible
        /// with report's ActiveReports version
        /// </summary>
        public ActiveReportDocument GetDocument()
        {
            // Each call builds a new ActiveReportDocument from the report's current Document and
            // the LayoutType.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetDocumentV2();
            }
            else
            {
                return GetDocumentV9();
            }
        }

        /// <summary>
        /// Add a script reference to the report prior to running it
        /// </summary>
        public bool AddScriptReference(string scriptRef)
        {
            // Only Version9 reports take script references; for Version2 nothing is done and false
            // is returned. For Version9, false also comes back for a null or empty path, or when
            // the library throws.
            if (LayoutType == ActiveReportLayoutType.Version9)
            {
                return AddScriptReferenceV9(scriptRef);
            }

            // It's not supported by V2 ActiveReports
            return false;
        }
        #endregion

        #region Static Utility Functions
        /// <summary>
        /// Works on a report object passed in, with no wrapper instance needed. LayoutType must
        /// match the object's model. The names are produced lazily, in stylesheet index order, each
        /// time the result is enumerated, so a wrong type only throws once that enumeration starts.
        /// </summary>
        public static IEnumerable<string> GetStyleSheetNames(object ReportObject, ActiveReportLayoutType LayoutType)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetStyleSheetNamesV2(ReportObject);
            }
            else
            {
                return GetStyleSheetNamesV9(ReportObject);
            }
        }

        /// <summary>
        /// Replaces the report's Script text as given. Nothing here checks or compiles it.
        /// </summary>
        public static void SetScript(object ReportObject, ActiveReportLayoutType LayoutType, string Script)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetScriptV2(ReportObject, Script);
            }
            else
            {
                SetScriptV9(ReportObject, Script);
            }
        }

        /// <summary>
        /// Reads the report's IsDirty flag from the model chosen by LayoutType.
        /// </summary>
        public static bool GetIsDirty(object ReportObject, ActiveReportLayoutType LayoutType)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetIsDirtyV2(ReportObject);
            }
            else
            {
                return GetIsDirtyV9(ReportObject);
            }
        }

        /// <summary>
        /// Sets the report's IsDirty flag on the model chosen by LayoutType.
        /// </summary>
        public static void SetIsDirty(object ReportObject, ActiveReportLayoutType LayoutType, bool IsDirty)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetIsDirtyV2(ReportObject, IsDirty);
            }
            else
            {
                SetIsDirtyV9(ReportObject, IsDirty);
            }
        }

        /// <summary>
        /// Has the same effect as the instance SetDataSource, but acts on a report object passed
        /// in. Both paths assign the same DataSource property.
        /// </summary>
        public static void SetDataSource(object ReportObject, ActiveReportLayoutType LayoutType, object DataSource)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetDataSourceV2(ReportObject, DataSource);
            }
            else
            {
                SetDataSourceV9(ReportObject, DataSource);
            }
        }

        /// <summary>
        /// The report's DataSource must be an XMLDataSource of the matching model, such as one made
        /// by GetXMLDataSource. Any other type throws InvalidCastException, and a null DataSource
        /// throws NullReferenceException when RecordsetPattern is read.
        /// </summary>
        public static string GetRecordSetPattern(object ReportObject, ActiveReportLayoutType LayoutType)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetRecordSetPatternV2(ReportObject);
            }
            else
            {
                return GetRecordSetPatternV9(ReportObject);
            }
        }

        /// <summary>
        /// The result is the XMLDataSource of the requested model, typed as object, and it is meant
        /// for SetDataSource on a report of that same model.
        /// </summary>
        public static object GetXMLDataSource(ActiveReportLayoutType LayoutType, string RecordSetPattern, string DataSource, bool DataSourceIsFile)
        {
            // A data file that the invoice creator wrote encrypted (".enc", EncryptReportingXMLFile) is read decrypted.
            if (DataSourceIsFile && DataSource.EndsWith(".enc", StringComparison.OrdinalIgnoreCase))
            {
                // The result of Decrypt replaces DataSource, and the flag is cleared, so the text
                // goes through LoadXML and no FileURL is set. The suffix test ignores case, so
                // data.ENC also qualifies. A text source is never decrypted, whatever it ends
                // with.
                DataSource = new ZALDETIA.CommonLibrary.Security.Encryption().Decrypt(DataSource);
                DataSourceIsFile = false;
            }
            // RecordSetPattern is passed unchanged to either model and applied before any data is
            // attached.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetXMLDataSourceV2(RecordSetPattern, DataSource, DataSourceIsFile);
            }
            else
            {
                return GetXMLDataSourceV9(RecordSetPattern, DataSource, DataSourceIsFile);
            }
        }

        /// <summary>
        /// An empty FontName, or a FontSize that float.TryParse rejects, keeps the control's
        /// current value. Controls that are not text boxes, labels or check boxes are left
        /// untouched.
        /// </summary>
        public static void SetTextBoxLabelCheckBoxFont(object Control, ActiveReportLayoutType LayoutType, string FontName, string FontSize)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetTextBoxLabelCheckBoxFontV2(Control, FontName, FontSize);
            }
            else
            {
                SetTextBoxLabelCheckBoxFontV9(Control, FontName, FontSize);
            }
        }

        /// <summary>
        /// Only text boxes, labels and check boxes receive the class name; any other control is
        /// ignored without error.
        /// </summary>
        public static void SetTextBoxLabelCheckBoxClassName(object Control, ActiveReportLayoutType LayoutType, string ClassName)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                SetTextBoxLabelCheckBoxClassNameV2(Control, ClassName);
            }
            else
            {
                SetTextBoxLabelCheckBoxClassNameV9(Control, ClassName);
            }
        }

        /// <summary>
        /// If the control is a textbox, label or checkbox, return its configuration.  Otherwise, return false.
        /// </summary>
        public static bool GetTextBoxLabelCheckBoxProperties(object Control, ActiveReportLayoutType LayoutType, out string FontName, out string FontSize, out string ClassName)
        {
            // This checks exact types, while the setters use 'is', so an instance of a subclass of
            // one of the three types returns false here yet is still changed by the setters.
            // FontSize is formatted with the current culture, so 10.5 comes out as "10,5" under a
            // culture with a comma decimal separator.
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetTextBoxLabelCheckBoxPropertiesV2(Control, out FontName, out FontSize, out ClassName);
            }
            else
            {
                return GetTextBoxLabelCheckBoxPropertiesV9(Control, out FontName, out FontSize, out ClassName);
            }
        }
        #endregion

        #region Private Members
        /// <summary>
        /// Returns a lazy sequence. The sections are walked only when it is enumerated, and they
        /// are walked again on every enumeration.
        /// </summary>
        internal IEnumerable<object> GetSubReports()
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetSubReportsV2();
            }
            else
            {
                return GetSubReportsV9();
            }
        }

        /// <summary>
        /// The returned ReportName is the key that LoadSubReports passes to its delegate.
        /// </summary>
        internal string GetSubReportName(object SubReport)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return GetSubReportNameV2(SubReport);
            }
            else
            {
                return GetSubReportNameV9(SubReport);
            }
        }

        /// <summary>
        /// Used only by RunReport: once before Run while the printer name is blank, and once after,
        /// with the name restored.
        /// </summary>
        private void CopyPageSettingsToPrinter()
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                CopyPageSettingsToPrinterV2();
            }
            else
            {
                CopyPageSettingsToPrinterV9();
            }
        }

        /// <summary>
        /// State must be a System.Collections.IList whose entries are all IActiveReport, or the
        /// foreach cast throws. The name comparison uses string ==, which is ordinal and
        /// case-sensitive. When no entry qualifies, null is returned, and LoadSubReports then
        /// throws.
        /// </summary>
        private static IActiveReport LoadSubReportFromAllActiveReports(string SubReportName, object State)
        {
            IActiveReport oChildReportContent = null;

            foreach (IActiveReport oCompareReportContent in (System.Collections.IList)State)
            {
                // IMPORTANT: Only select reports with a non-empty definitions.
                // Otherwise the system will pick the first report with the expected name even if it's blank
                if (oCompareReportContent.Name == SubReportName && oCompareReportContent.Definition != null && oCompareReportContent.Definition.Length > 0)
                {
                    // The first qualifying entry wins, and later entries with the same name are
                    // never examined.
                    oChildReportContent = oCompareReportContent;
                    break;
                }
            }

            return oChildReportContent;
        }
        #endregion

        #region Version 2 Implementation
        /// <summary>
        /// Add an ZALDETIA.CommonLibrary.ReportItemBag to the report and
        /// load it with current user data.
        /// </summary>
        private void DoAddItemBagV2(object ReportObject)
        {
            ((V1ActiveReport)ReportObject).AddNamedItem("ItemBag", new ReportItemBag());
        }

        /// <summary>
        /// Load the string into memory as a stream, converting it to unicode using the invariant culture
        /// </summary>
        private void LoadLayoutFromXMLV2(string XMLDefinition)
        {
            // A simpler trick to fix the number parsing issue with ActiveReports
            // Reports create from the xml string had number parsing as German
            using (MemoryStream oStream = new MemoryStream(Encoding.Unicode.GetBytes(XMLDefinition)))
            {
                // The XML string was turned into UTF-16 bytes above. Both the culture and the UI
                // culture are saved here, so the thread can be put back after the load. The switch
                // affects only the current thread.
                System.Globalization.CultureInfo oOriginalCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                System.Globalization.CultureInfo oOriginalUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                // Under the invariant culture, numbers in the layout are parsed with '.' as the
                // decimal point, so a value written 1.5 is read the same whatever culture the
                // thread had before.
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture;
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.InvariantCulture;

                // LoadLayoutFromStreamV2 reads from position zero of the new stream.
                LoadLayoutFromStreamV2(oStream);

                // The cultures are restored inside the using block, right after LoadLayout returns
                // normally.
                System.Threading.Thread.CurrentThread.CurrentCulture = oOriginalCulture;
                System.Threading.Thread.CurrentThread.CurrentUICulture = oOriginalUICulture;
            }
        }

        /// <summary>
        /// Load from XML file
        /// </summary>
        private void LoadLayoutFromFileV2(string FileName)
        {
            ((V1ActiveReport)ReportObject).LoadLayout(FileName);
        }

        /// <summary>
        /// Load from XML in a stream
        /// </summary>
        private void LoadLayoutFromStreamV2(Stream Stream)
        {
            ((V1ActiveReport)ReportObject).LoadLayout(Stream);
        }

        /// <summary>
        /// Returns an object that is actually a V?Report
        /// </summary>
        private object GetSubReportReportV2(object SubReport)
        {
            // The cast requires a V1SubReport control, such as one yielded by GetSubReportsV2.
            return ((V1SubReport)SubReport).Report;
        }

        /// <summary>
        /// Sets an object that is actually a V?Report
        /// </summary>
        private void SetAsSubReportV2(object SubReport)
        {
            ((V1SubReport)SubReport).Report = (V1ActiveReport)ReportObject;
        }

        /// <summary>
        /// Version-specific datasource
        /// </summary>
        private void SetDataSourceV2(object DataSource)
        {
            ((V1ActiveReport)ReportObject).DataSource = DataSource;
        }

        /// <summary>
        /// This ReportName is what LoadSubReportFromAllActiveReports compares with
        /// IActiveReport.Name.
        /// </summary>
        private string GetSubReportNameV2(object SubReport)
        {
            return ((V1SubReport)SubReport).ReportName;
        }

        /// <summary>
        /// Because of the 'is' check, a ReportObject of any other type yields nothing instead of
        /// throwing. Null entries and controls that are not subreports are skipped.
        /// </summary>
        private IEnumerable<object> GetSubReportsV2()
        {
            if (ReportObject is V1ActiveReport)
            {
                // Iterate through the sections to find the sub-reports
                foreach (V1Section Section in ((V1ActiveReport)ReportObject).Sections)
                {
                    foreach (V1ARControl oControl in Section.Controls)
                    {
                        if (oControl != null && oControl is V1SubReport)
                        {
                            yield return oControl;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Accessor to translate between the two versions
        /// </summary>
        private string GetExpressionErrorMessageV2()
        {
            // Backs the public ExpressionErrorMessage getter for Version2 reports.
            return ((V1ActiveReport)ReportObject).ExpressionErrorMessage;
        }

        /// <summary>
        /// Accessor to translate between the two versions
        /// </summary>
        private void SetExpressionErrorMessageV2(string ExpressionErrorMessage)
        {
            ((V1ActiveReport)ReportObject).ExpressionErrorMessage = ExpressionErrorMessage;
        }

        /// <summary>
        /// Version-specific Run - licenses the report, then calls Run(false)
        /// </summary>
        private void DoRunReportV2()
        {
            // Called by RunReport in the middle of its printer-name handling. Run(false) fills the
            // report's Document, which GetDocument, PrintAllPages and Dispose use later.
            V1ActiveReport oReport = ((V1ActiveReport)ReportObject);

            oReport.SetLicense("LICENSE_KEY_PLACEHOLDER");
            oReport.Run(false);
        }

        /// <summary>
        /// Version specific implementation
        /// First, set the document's printer paper settings
        /// </summary>
        private void CopyPageSettingsToPrinterV2()
        {
            // ActiveReportPageSettings accepts either model's settings object, and here it reads
            // the Version2 one. Orientation is compared with the literal "Landscape", so any other
            // value, including null, sets the printer to portrait.
            V1ActiveReport oReport = ((V1ActiveReport)ReportObject);
            ActiveReportPageSettings oPageSettings = new ActiveReportPageSettings(LayoutType, oReport.PageSettings);

            // oReport.Document.Printer.PaperKind is the printer's paper size.
            V1Document.Printer oPrinter = oReport.Document.Printer;
            oPrinter.Landscape = oPageSettings.Orientation == "Landscape";
            oPrinter.PaperKind = oPageSettings.PaperKind;

            // Explicit dimensions are set only for custom paper. PaperSize counts in hundredths of
            // an inch, and the settings values are multiplied by 100 and truncated by the int
            // cast. For example, 8.5 and 11.005 become 850 and 1100.
            if (oPrinter.PaperKind == Printing.PaperKind.Custom)
            {
                Printing.PaperSize oPageSize = oPrinter.PaperSize;
                oPageSize.RawKind = (int)Printing.PaperKind.Custom;
                oPageSize.Width = (int)(oPageSettings.PaperWidth * 100);
                oPageSize.Height = (int)(oPageSettings.PaperHeight * 100);
            }
        }

        /// <summary>
        /// Used by GetDocument for Version2 reports; the result wraps the report's Document.
        /// </summary>
        private ActiveReportDocument GetDocumentV2()
        {
            return new ActiveReportDocument(((V1ActiveReport)ReportObject).Document, LayoutType);
        }

        /// <summary>
        /// Version-specific disposal - ActiveReport has different behaviors
        /// </summary>
        private void DisposeReportV2(object Report)
        {
            // A null report is skipped. The Document is disposed before the report that holds it.
            V1ActiveReport oReport = (V1ActiveReport)Report;

            if (oReport != null)
            {
                if (oReport.Document != null)
                {
                    oReport.Document.Dispose();
                }
                oReport.Dispose();
            }
        }

        /// <summary>
        /// Disposes the report behind a subreport control; the control itself is left alone.
        /// </summary>
        private void DisposeSubReportV2(object SubReport)
        {
            DisposeReportV2(((V1SubReport)SubReport).Report);
        }

        /// <summary>
        /// The print job is driven directly: StartJob, then StartPage, Draw and EndPage for each
        /// page, then EndJob. Orientation is read once from the report's CurrentPage and applies to
        /// every page in the job.
        /// </summary>
        private void PrintAllPagesV2(string ReportName, Printing.PrinterSettings PrinterSetting)
        {
            // Create the PrintDocument and assign the PrinterName property.
            V1Ns.Interop.SystemPrinter oPrintDocument = new V1Ns.Interop.SystemPrinter();
            // The printer name is set before StartJob, so the job is opened on that printer.
            V1ActiveReport oReport = (V1ActiveReport)ReportObject;
            oPrintDocument.PrinterName = PrinterSetting.PrinterName;
            oPrintDocument.StartJob(ReportName);
            //Set landscape orientation.
            oPrintDocument.Landscape = (oReport.CurrentPage.Orientation == V1Ns.Document.PageOrientation.Landscape);
            //Specify the unit of measurement in pixels
            oPrintDocument.Graphics.PageUnit = GraphicsUnit.Pixel;

            //loop through all the pages of the report.
            int currentPageNumber = 0;

            // The page count is read from the Document on every pass, and pages are printed in
            // index order from 0 to Count minus 1. An empty document produces a job with no pages.
            for (currentPageNumber = 0; currentPageNumber < oReport.Document.Pages.Count; currentPageNumber++)
            {
                V1Page CurrentPage = oReport.Document.Pages[currentPageNumber];
                oPrintDocument.StartPage();

                //Specify the unit of measurement in 1/100th of an inch.
                CurrentPage.Units = V1Ns.Document.Units.Hundredths;
                //Specify the graphic area size.
                RectangleF rectangledF = RectangleF.Empty;
                // Units is set before Width and Height are read, so these sizes are in hundredths
                // of an inch, for example 850 by 1100 for an 8.5 by 11 page. The rectangle starts
                // at 0,0.
                rectangledF.Width = CurrentPage.Width;
                rectangledF.Height = CurrentPage.Height;

                //Generate the output for the current page
                CurrentPage.Draw(oPrintDocument.Graphics, rectangledF);
                oPrintDocument.EndPage();
            }

            oPrintDocument.EndJob();
        }

        private object GetPageSettingsV2()
        {
            // Returned as object. The PageSettings property wraps it in ActiveReportPageSettings.
            return ((V1ActiveReport)ReportObject).PageSettings;
        }

        private static IEnumerable<string> GetStyleSheetNamesV2(object ReportObject)
        {
            // This is an iterator method, so the cast and the StyleSheet read run only on first
            // enumeration, not when GetStyleSheetNames returns.
            V1StyleSheet oStyleSheet = ((V1ActiveReport)ReportObject).StyleSheet;

            for (int i = 0; i < oStyleSheet.Count; i++)
            {
                yield return oStyleSheet[i].Name;
            }
        }

        /// <summary>
        /// Version-specific script setter
        /// </summary>
        private static void SetScriptV2(object ReportObject, string Script)
        {
            ((V1ActiveReport)ReportObject).Script = Script;
        }

        /// <summary>
        /// Reads IsDirty on a Version2 report; the cast throws for any other object.
        /// </summary>
        private static bool GetIsDirtyV2(object ReportObject)
        {
            return ((V1ActiveReport)ReportObject).IsDirty;
        }

        /// <summary>
        /// Sets IsDirty on a Version2 report; the cast throws for any other object.
        /// </summary>
        private static void SetIsDirtyV2(object ReportObject, bool IsDirty)
        {
            ((V1ActiveReport)ReportObject).IsDirty = IsDirty;
        }

        /// <summary>
        /// Static twin of the instance SetDataSourceV2; the two differ only in where the report
        /// object comes from.
        /// </summary>
        private static void SetDataSourceV2(object ReportObject, object DataSource)
        {
            ((V1ActiveReport)ReportObject).DataSource = DataSource;
        }

        private static object GetXMLDataSourceV2(string RecordSetPattern, string DataSource, bool DataSourceIsFile)
        {
            // RecordsetPattern is set before the data is attached. A path goes to FileURL, while
            // XML text is passed to LoadXML.
            V1XMLDataSource oDataSource = new V1XMLDataSource();
            oDataSource.RecordsetPattern = RecordSetPattern;

            if (DataSourceIsFile)
            {
                oDataSource.FileURL = DataSource;
            }
            else
            {
                oDataSource.LoadXML(DataSource);
            }

            return oDataSource;
        }

        /// <summary>
        /// Assumes the report's DataSource is a V1XMLDataSource, as produced by GetXMLDataSourceV2.
        /// </summary>
        private static string GetRecordSetPatternV2(object ReportObject)
        {
            return ((V1XMLDataSource)((V1ActiveReport)ReportObject).DataSource).RecordsetPattern;
        }

        private static void SetTextBoxLabelCheckBoxFontV2(object Control, string FontName, string FontSize)
        {
            // A true NeedToUpdate flag means the caller gave no usable value, so the control's
            // current value is kept. On an Arial 10 text box, FontName "" with FontSize "12" gives
            // Arial 12, and FontName "Courier" with FontSize "big" gives Courier 10.
            bool NeedToUpdateFontName = string.IsNullOrEmpty(FontName);
            // float.TryParse uses the current thread culture. When it fails, Size is 0 until the
            // control's own size replaces it below.
            float Size; bool NeedToUpdateFontSize = !float.TryParse(FontSize, out Size);
            // The style is always copied from the control, so bold or italic settings survive the
            // change.
            FontStyle UseStyle;
            V1TextBox TextBox = null;
            V1Label Label = null;
            V1CheckBox CheckBox = null;

            // 'is' also matches subclasses, and the first matching branch wins.
            if (Control is V1TextBox)
            {
                TextBox = (V1TextBox)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = TextBox.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = TextBox.Font.Size;
                }
                UseStyle = TextBox.Font.Style;
            }
            else if (Control is V1Label)
            {
                Label = (V1Label)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = Label.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = Label.Font.Size;
                }
                UseStyle = Label.Font.Style;
            }
            else if (Control is V1CheckBox)
            {
                CheckBox = (V1CheckBox)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = CheckBox.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = CheckBox.Font.Size;
                }
                UseStyle = CheckBox.Font.Style;
            }
            else
            {
                // Any other control returns here, before a Font is created.
                return;
            }

            // The Font constructor throws ArgumentException when Size is zero or negative, so
            // FontSize "0" or "-2" parses successfully but fails at this line.
            Font UseFont = new Font(FontName, Size, UseStyle);

            // Exactly one of the three locals was set above, and the new font goes to that
            // control.
            if (TextBox != null)
            {
                TextBox.Font = UseFont;
            }
            else if (Label != null)
            {
                Label.Font = UseFont;
            }
            else if (CheckBox != null)
            {
                CheckBox.Font = UseFont;
            }
        }

        /// <summary>
        /// Checks the same three types, in the same order, as the font setter.
        /// </summary>
        private static void SetTextBoxLabelCheckBoxClassNameV2(object Control, string ClassName)
        {
            if (Control is V1TextBox)
            {
                ((V1TextBox)Control).ClassName = ClassName;
            }
            else if (Control is V1Label)
            {
                ((V1Label)Control).ClassName = ClassName;
            }
            else if (Control is V1CheckBox)
            {
                ((V1CheckBox)Control).ClassName = ClassName;
            }
        }

        /// <summary>
        /// Matches on exact runtime type, so a subclass instance falls to the empty-string branch
        /// and returns false. A null Control throws NullReferenceException at GetType.
        /// </summary>
        private static bool GetTextBoxLabelCheckBoxPropertiesV2(object Control, out string FontName, out string FontSize, out string ClassName)
        {
            bool Success = true;

            Type ControlType = Control.GetType();

            if (ControlType == typeof(V1TextBox))
            {
                V1TextBox TextBox = (V1TextBox)Control;
                FontName = TextBox.Font.Name;
                // Size is formatted with the current culture.
                FontSize = TextBox.Font.Size.ToString();
                ClassName = TextBox.ClassName;
            }
            else if (ControlType == typeof(V1Label))
            {
                V1Label Label = (V1Label)Control;
                FontName = Label.Font.Name;
                FontSize = Label.Font.Size.ToString();
                ClassName = Label.ClassName;
            }
            else if (ControlType == typeof(V1CheckBox))
            {
                V1CheckBox CheckBox = (V1CheckBox)Control;
                FontName = CheckBox.Font.Name;
                FontSize = CheckBox.Font.Size.ToString();
                ClassName = CheckBox.ClassName;
            }
            else
            {
                // Out parameters must be assigned on every path, so a control that does not match
                // gets empty strings along with the false result.
                FontName = string.Empty;
                FontSize = string.Empty;
                ClassName = string.Empty;
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Called as an argument in the constructor chain, before any instance exists, which is why
        /// it has to be static.
        /// </summary>
        private static object CreateReportObjectV2()
        {
            return new V1ActiveReport();
        }
        #endregion

        #region Version 9 Implementation
        /// <summary>
        /// Add an ZALDETIA.CommonLibrary.ReportItemBag to the report and
        /// load it with current user data.
        /// </summary>
        private void DoAddItemBagV9(object ReportObject)
        {
            ((V2SectionReport)ReportObject).AddNamedItem("ItemBag", new ReportItemBag());
        }

        /// <summary>
        /// Load the report layout from the XML string through an XmlReader
        /// </summary>
        private void LoadLayoutFromXMLV9(string XMLDefinition)
        {
            // Unlike the Version2 path, there is no byte conversion and no culture switch. Both
            // readers are disposed on leaving, including when LoadLayout throws.
            using (StringReader oStringReader = new StringReader(XMLDefinition))
            {
                using (System.Xml.XmlReader oReader = System.Xml.XmlReader.Create(oStringReader))
                {
                    ((V2SectionReport)ReportObject).LoadLayout(oReader);
                }
            }
        }

        /// <summary>
        /// Load from XML file
        /// </summary>
        private void LoadLayoutFromFileV9(string FileName)
        {
            // XmlReader.Create opens FileName itself, and the file is closed when the reader is
            // disposed at the end of the using block.
            using (System.Xml.XmlReader oReader = System.Xml.XmlReader.Create(FileName))
            {
                ((V2SectionReport)ReportObject).LoadLayout(oReader);
            }
        }

        /// <summary>
        /// Load from XML in a stream
        /// </summary>
        private void LoadLayoutFromStreamV9(Stream Stream)
        {
            // Disposing this reader leaves Stream open under default XmlReaderSettings, so the
            // caller still owns the stream.
            using (System.Xml.XmlReader oReader = System.Xml.XmlReader.Create(Stream))
            {
                ((V2SectionReport)ReportObject).LoadLayout(oReader);
            }
        }

        /// <summary>
        /// Returns an object that is actually a V?Report
        /// </summary>
        private object GetSubReportReportV9(object SubReport)
        {
            // The cast requires a V2SubReport control, such as one yielded by GetSubReportsV9.
            return ((V2SubReport)SubReport).Report;
        }

        /// <summary>
        /// Sets an object that is actually a V?Report
        /// </summary>
        private void SetAsSubReportV9(object SubReport)
        {
            ((V2SubReport)SubReport).Report = (V2SectionReport)ReportObject;
        }

        /// <summary>
        /// Version-specific datasource
        /// </summary>
        private void SetDataSourceV9(object DataSource)
        {
            ((V2SectionReport)ReportObject).DataSource = DataSource;
        }

        /// <summary>
        /// This ReportName is what LoadSubReportFromAllActiveReports compares with
        /// IActiveReport.Name.
        /// </summary>
        private string GetSubReportNameV9(object SubReport)
        {
            return ((V2SubReport)SubReport).ReportName;
        }

        /// <summary>
        /// Because of the 'is' check, a ReportObject of any other type yields nothing. Null entries
        /// and controls that are not subreports are skipped.
        /// </summary>
        private IEnumerable<object> GetSubReportsV9()
        {
            if (ReportObject is V2SectionReport)
            {
                // Iterate through the sections to find the sub-reports
                foreach (V2Section Section in ((V2SectionReport)ReportObject).Sections)
                {
                    foreach (V2ARControl oControl in Section.Controls)
                    {
                        if (oControl != null && oControl is V2SubReport)
                        {
                            yield return oControl;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Accessor to translate between the two versions
        /// </summary>
        private string GetExpressionErrorMessageV9()
        {
            // Backs the public ExpressionErrorMessage getter for Version9 reports.
            return ((V2SectionReport)ReportObject).ExpressionErrorMessage;
        }

        /// <summary>
        /// Accessor to translate between the two versions
        /// </summary>
        private void SetExpressionErrorMessageV9(string ExpressionErrorMessage)
        {
            ((V2SectionReport)ReportObject).ExpressionErrorMessage = ExpressionErrorMessage;
        }

        /// <summary>
        /// Version-specific Run - assumes you must call Run(false) so you can preview the report
        /// </summary>
        private void DoRunReportV9()
        {
            ((V2SectionReport)ReportObject).Run(false);
        }

        /// <summary>
        /// Version specific implementation
        /// First, set the document printer settings
        /// </summary>
        private void CopyPageSettingsToPrinterV9()
        {
            // Follows the same steps as CopyPageSettingsToPrinterV2, against this model's printer
            // type. Orientation is again compared with the literal "Landscape".
            V2SectionReport oReport = ((V2SectionReport)ReportObject);
            ActiveReportPageSettings oPageSettings = new ActiveReportPageSettings(LayoutType, oReport.PageSettings);
            V2Ns.Extensibility.Printing.Printer oPrinter = oReport.Document.Printer;
            oPrinter.Landscape = oPageSettings.Orientation == "Landscape";
            oPrinter.PaperKind = oPageSettings.PaperKind;

            // Custom paper gets explicit hundredths, truncated by the int cast; for example, 4 by
            // 6.25 becomes 400 by 625.
            if (oPrinter.PaperKind == Printing.PaperKind.Custom)
            {
                Printing.PaperSize oPageSize = oPrinter.PaperSize;
                oPageSize.RawKind = (int)Printing.PaperKind.Custom;
                oPageSize.Width = (int)(oPageSettings.PaperWidth * 100);
                oPageSize.Height = (int)(oPageSettings.PaperHeight * 100);
            }
        }

        /// <summary>
        /// Used by GetDocument for Version9 reports; the result wraps the report's Document.
        /// </summary>
        private ActiveReportDocument GetDocumentV9()
        {
            return new ActiveReportDocument(((V2SectionReport)ReportObject).Document, LayoutType);
        }

        /// <summary>
        /// Version-specific disposal - ActiveReport has different behaviors
        /// </summary>
        private void DisposeReportV9(object Report)
        {
            // A null report is skipped. The Document is disposed before the report that holds it.
            V2SectionReport oReport = (V2SectionReport)Report;

            if (oReport != null)
            {
                if (oReport.Document != null)
                {
                    oReport.Document.Dispose();
                }
                oReport.Dispose();
            }
        }

        /// <summary>
        /// Disposes the report behind a subreport control; the control itself is left alone.
        /// </summary>
        private void DisposeSubReportV9(object SubReport)
        {
            DisposeReportV9(((V2SubReport)SubReport).Report);
        }

        /// <summary>
        /// Mirrors PrintAllPagesV2, using this model's SystemPrinter and page types. Orientation is
        /// again taken once, from CurrentPage.
        /// </summary>
        private void PrintAllPagesV9(string ReportName, Printing.PrinterSettings PrinterSetting)
        {
            // Create the PrintDocument and assign the PrinterName property.
            V2Ns.SystemPrinter oPrintDocument = new V2Ns.SystemPrinter();
            V2SectionReport oReport = (V2SectionReport)ReportObject;
            oPrintDocument.PrinterName = PrinterSetting.PrinterName;
            oPrintDocument.StartJob(ReportName);
            //Set landscape orientation.
            oPrintDocument.Landscape = (oReport.CurrentPage.Orientation == V2Ns.Document.Section.PageOrientation.Landscape);
            //Specify the unit of measurement in pixels
            oPrintDocument.Graphics.PageUnit = GraphicsUnit.Pixel;

            //loop through all the pages of the report.
            int currentPageNumber = 0;

            // Pages are printed in index order. The page is fetched through ReportObject, which is
            // the same object as oReport.
            for (currentPageNumber = 0; currentPageNumber < oReport.Document.Pages.Count; currentPageNumber++)
            {
                V2Page CurrentPage = ((V2SectionReport)ReportObject).Document.Pages[currentPageNumber];
                oPrintDocument.StartPage();

                //Specify the unit of measurement in 1/100th of an inch.
                CurrentPage.Units = V2Ns.Document.Section.Units.Hundredths;
                //Specify the graphic area size.
                RectangleF rectangledF = RectangleF.Empty;
                // Width and Height are read after Units is set, so they are in hundredths of an
                // inch.
                rectangledF.Width = CurrentPage.Width;
                rectangledF.Height = CurrentPage.Height;

                //Generate the output for the current page
                CurrentPage.Draw(oPrintDocument.Graphics, rectangledF);
                oPrintDocument.EndPage();
            }

            oPrintDocument.EndJob();
        }

        /// <summary>
        /// Returned as object. The PageSettings property wraps it in ActiveReportPageSettings.
        /// </summary>
        private object GetPageSettingsV9()
        {
            return ((V2SectionReport)ReportObject).PageSettings;
        }

        /// <summary>
        /// A null or empty scriptRef returns false without touching the report. Any exception from
        /// AddScriptReference becomes false, so the constructor's loop carries on past a reference
        /// that cannot be added.
        /// </summary>
        private bool AddScriptReferenceV9(string scriptRef)
        {
            if (string.IsNullOrEmpty(scriptRef))
            {
                return false;
            }
            try
            {
                ((V2SectionReport)ReportObject).AddScriptReference(scriptRef);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// This is an iterator method: the cast runs only when the names are first enumerated.
        /// </summary>
        private static IEnumerable<string> GetStyleSheetNamesV9(object ReportObject)
        {
            V2StyleSheet oStyleSheet = ((V2SectionReport)ReportObject).StyleSheet;

            for(int i = 0; i < oStyleSheet.Count; i++)
            {
                yield return oStyleSheet[i].Name;
            }
        }

        /// <summary>
        /// Version-specific script setter
        /// </summary>
        private static void SetScriptV9(object ReportObject, string Script)
        {
            ((V2SectionReport)ReportObject).Script = Script;
        }

        /// <summary>
        /// Reads IsDirty on a Version9 report; the cast throws for any other object.
        /// </summary>
        private static bool GetIsDirtyV9(object ReportObject)
        {
            return ((V2SectionReport)ReportObject).IsDirty;
        }

        /// <summary>
        /// Sets IsDirty on a Version9 report; the cast throws for any other object.
        /// </summary>
        private static void SetIsDirtyV9(object ReportObject, bool IsDirty)
        {
            ((V2SectionReport)ReportObject).IsDirty = IsDirty;
        }

        /// <summary>
        /// Static twin of the instance SetDataSourceV9; the two differ only in where the report
        /// object comes from.
        /// </summary>
        private static void SetDataSourceV9(object ReportObject, object DataSource)
        {
            ((V2SectionReport)ReportObject).DataSource = DataSource;
        }

        private static object GetXMLDataSourceV9(string RecordSetPattern, string DataSource, bool DataSourceIsFile)
        {
            // The pattern is set first. Then either the path goes to FileURL or the XML text goes
            // to LoadXML.
            V2XMLDataSource oDataSource = new V2XMLDataSource();
            oDataSource.RecordsetPattern = RecordSetPattern;

            if (DataSourceIsFile)
            {
                oDataSource.FileURL = DataSource;
            }
            else
            {
                oDataSource.LoadXML(DataSource);
            }

            return oDataSource;
        }

        /// <summary>
        /// Assumes the report's DataSource is a V2XMLDataSource, as produced by GetXMLDataSourceV9.
        /// </summary>
        private static string GetRecordSetPatternV9(object ReportObject)
        {
            return ((V2XMLDataSource)((V2SectionReport)ReportObject).DataSource).RecordsetPattern;
        }

        private static void SetTextBoxLabelCheckBoxFontV9(object Control, string FontName, string FontSize)
        {
            // Follows the same merge rules as the Version2 setter. On a Tahoma 9 label, FontName
            // "" with FontSize "14" gives Tahoma 14.
            bool NeedToUpdateFontName = string.IsNullOrEmpty(FontName);
            // When parsing fails, Size holds 0 until the control's own size replaces it below.
            float Size; bool NeedToUpdateFontSize = !float.TryParse(FontSize, out Size);
            FontStyle UseStyle;
            V2TextBox TextBox = null;
            V2Label Label = null;
            V2CheckBox CheckBox = null;

            if (Control is V2TextBox)
            {
                TextBox = (V2TextBox)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = TextBox.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = TextBox.Font.Size;
                }
                // The style is always kept from the control.
                UseStyle = TextBox.Font.Style;
            }
            else if (Control is V2Label)
            {
                Label = (V2Label)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = Label.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = Label.Font.Size;
                }
                UseStyle = Label.Font.Style;
            }
            else if (Control is V2CheckBox)
            {
                CheckBox = (V2CheckBox)Control;

                if (NeedToUpdateFontName)
                {
                    FontName = CheckBox.Font.Name;
                }
                if (NeedToUpdateFontSize)
                {
                    Size = CheckBox.Font.Size;
                }
                UseStyle = CheckBox.Font.Style;
            }
            else
            {
                // Any other control returns before a Font is created.
                return;
            }

            // Size must be positive, or the Font constructor throws ArgumentException.
            Font UseFont = new Font(FontName, Size, UseStyle);

            // Only the one control found above receives the new font.
            if (TextBox != null)
            {
                TextBox.Font = UseFont;
            }
            else if (Label != null)
            {
                Label.Font = UseFont;
            }
            else if (CheckBox != null)
            {
                CheckBox.Font = UseFont;
            }
        }

        /// <summary>
        /// Checks the same three types, in the same order, as the font setter.
        /// </summary>
        private static void SetTextBoxLabelCheckBoxClassNameV9(object Control, string ClassName)
        {
            if (Control is V2TextBox)
            {
                ((V2TextBox)Control).ClassName = ClassName;
            }
            else if (Control is V2Label)
            {
                ((V2Label)Control).ClassName = ClassName;
            }
            else if (Control is V2CheckBox)
            {
                ((V2CheckBox)Control).ClassName = ClassName;
            }
        }

        /// <summary>
        /// Exact-type matching, as in the Version2 reader. A null Control throws at GetType.
        /// </summary>
        private static bool GetTextBoxLabelCheckBoxPropertiesV9(object Control, out string FontName, out string FontSize, out string ClassName)
        {
            bool Success = true;

            Type ControlType = Control.GetType();

            if (ControlType == typeof(V2TextBox))
            {
                V2TextBox TextBox = (V2TextBox)Control;
                FontName = TextBox.Font.Name;
                // Size is formatted with the current culture.
                FontSize = TextBox.Font.Size.ToString();
                ClassName = TextBox.ClassName;
            }
            else if (ControlType == typeof(V2Label))
            {
                V2Label Label = (V2Label)Control;
                FontName = Label.Font.Name;
                FontSize = Label.Font.Size.ToString();
                ClassName = Label.ClassName;
            }
            else if (ControlType == typeof(V2CheckBox))
            {
                V2CheckBox CheckBox = (V2CheckBox)Control;
                FontName = CheckBox.Font.Name;
                FontSize = CheckBox.Font.Size.ToString();
                ClassName = CheckBox.ClassName;
            }
            else
            {
                // Non-matching controls get empty strings along with the false result.
                FontName = string.Empty;
                FontSize = string.Empty;
                ClassName = string.Empty;
                Success = false;
            }

            return Success;
        }

        /// <summary>
        /// Static for the same reason as CreateReportObjectV2: it is evaluated inside the
        /// constructor initializer.
        /// </summary>
        private static object CreateReportObjectV9()
        {
            return new V2SectionReport();
        }
        #endregion

        #region Auto-Property Private Setters
        /// <summary>
        /// Version used when creating this object's actual report
        /// </summary>
        public ActiveReportLayoutType LayoutType { get; private set; }

        /// <summary>
        /// The actual loaded report object, instanced as the LayoutVersion provided (either a ActiveReport or a SectionReport
        /// </summary>
        public object ReportObject { get; private set; }
        #endregion

        #region IDisposable Members
        /// <summary>
        /// The subreports found in this report's own sections are disposed first, each through the
        /// report behind its control. Then the parent report and its Document are disposed.
        /// </summary>
        public void Dispose()
        {
            // GetSubReports reads the live sections, so this loop must finish before the parent
            // report is disposed below.
            foreach (object oSubReport in GetSubReports())
            {
                if (LayoutType == ActiveReportLayoutType.Version2)
                {
                    DisposeSubReportV2(oSubReport);
                }
                else
                {
                    DisposeSubReportV9(oSubReport);
                }
            }

            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                DisposeReportV2(ReportObject);
            }
            else
            {
                DisposeReportV9(ReportObject);
            }
        }
        #endregion

        #region Version-Backward-Compatible Auto-Property Facade Getters and Setters

        /// <summary>
        /// A single property over both models' ExpressionErrorMessage; get and set each dispatch on
        /// LayoutType.
        /// </summary>
        public string             ExpressionErrorMessage
        {
            get
            {
                if (LayoutType == ActiveReportLayoutType.Version2)
                {
                    return GetExpressionErrorMessageV2();
                }
                else
                {
                    return GetExpressionErrorMessageV9();
                }
            }

            set
            {
                if (LayoutType == ActiveReportLayoutType.Version2)
                {
                    SetExpressionErrorMessageV2(value);
                }
                else
                {
                    SetExpressionErrorMessageV9(value);
                }
            }
        }

        /// <summary>
        /// Every read builds a new ActiveReportPageSettings from the report's current page
        /// settings, and there is no setter. CopyPageSettingsToPrinterV2 and V9 build the same kind
        /// of object directly from oReport.PageSettings.
        /// </summary>
        public ActiveReportPageSettings PageSettings
        {
            get
            {
                return new ActiveReportPageSettings(LayoutType, (LayoutType == ActiveReportLayoutType.Version2) ? GetPageSettingsV2() : GetPageSettingsV9());
            }
        }
        #endregion Version-Backward-Compatible Auto-Property Facade Getters and Setters

        #region Additional Members
        /// <summary>
        /// List of script references that must be added to the script engine consisting of ScriptReference objects.
        /// </summary>
        public List<ScriptReference> ScriptReferences { get; private set; } = null;
        #endregion Additional Members
    }
}
