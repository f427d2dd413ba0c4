/*
 * Shows a special order list report in a maximized WinForms window. DisplayReport finds the .rpx
 * layout beside the assembly, or under a configured debug path, and feeds it the caller's XML. It
 * then runs the report and hands it to a viewer control that it adds to the form. The constructor
 * wires the help button and F1 to one topic in a compiled help file. Errors while building the
 * report are shown in a message box, not thrown.
 */
using ZALDETIA.ActiveReports;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccess;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia.SpecialOrder
{
    /// <summary>
    /// This class displays the Special Order report viewer.
    /// </summary>
    public class SpecialOrderReportViewer : System.Windows.Forms.Form
    {
        /// <summary>
        /// Created by DisplayReport, not by InitializeComponent, so it is null until that method
        /// runs.
        /// </summary>
        private ZALDETIA.ActiveReports.ActiveReportViewer viewerMain;

        System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Select_Report_Form.htm";

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Creates the report viewer form and sets up its help.
        /// </summary>
        public SpecialOrderReportViewer()
        {
            // Runs first so the resource-applied form settings exist before the help settings are
            // added.
            InitializeComponent();

            // Set up the help provider.
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = SpecialOrderReportViewer.HELP_FILE_NAME;
            // The namespace names the .chm file and the keyword names the page inside it; the
            // Topic navigator below opens that page directly.
            this.hpHelpProvider.SetHelpKeyword(this, SpecialOrderReportViewer.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #region Methods

        /// <summary>
        /// Loads the special order report layout, fills it with the passed-in XML and shows it.
        /// </summary>
        public bool DisplayReport(string sXML, Icon icon, clsApplicationObject appObj)
        {
            try
            {
                this.Icon = icon;

                // Local variables
                Type typMyType = typeof(SpecialOrderReportViewer);
                string sTemplateReportFullPath = typMyType.Assembly.Location;
                // If the assembly is at C:\App\WeltaRia.dll, the layout is read from
                // C:\App\RptSpecialOrderListPrint.rpx.
                sTemplateReportFullPath = System.IO.Path.GetDirectoryName(sTemplateReportFullPath) + "\\" + "RptSpecialOrderListPrint.rpx";

                // Overriding this for our debug environment
                if (appObj != null && !string.IsNullOrEmpty(appObj.AppConfig.DebugAppPath))
                {
                    // This replaces the whole folder; when appObj is null or DebugAppPath is
                    // empty, the assembly folder is kept.
                    sTemplateReportFullPath = appObj.AppConfig.DebugAppPath + "\\" + "RptSpecialOrderListPrint.rpx";
                }

                // The XPath selects each SpecialOrder element under /root/SpecialOrderList in sXML
                // as one report record.
                ActiveReportWrapper rptMain = new ActiveReportWrapper(ZALDETIA.CommonLibrary.ActiveReportLayoutType.Rpx,
                                                                null,
                                                                sTemplateReportFullPath,
                                                                true,
                                                                "/root/SpecialOrderList/SpecialOrder",
                                                                sXML,
                                                                false);

                // Orientation
                rptMain.PageSettings.Orientation = "Portrait";

                // Invoke ActiveReportViewer
                viewerMain = new ActiveReportViewer(rptMain.LayoutType);
                this.Controls.Add(viewerMain.ViewerControl);

                // Fill in Page Layout Settings, Print Ordering, and Grouping
                rptMain.RunReport(false);

                // Called after RunReport so the viewer receives the generated pages.
                viewerMain.SetDocument(rptMain);
            }
            catch (Exception ex)
            {
                // The message combines a localized heading, the exception text and its stack
                // trace.
                string sMsg = WeltaRia.CenterpointResources.Strings.AnErrorOccuredWhileDisplayingTheReport + "\n\n" + ex.Message + "\n" + ex.StackTrace;
                System.Windows.Forms.MessageBox.Show(sMsg);
            }

            // Returns true in every case, including after a caught exception.
            return true;
        }

        #region Dispose

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #endregion

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SpecialOrderReportViewer));
            this.SuspendLayout();
            // 
            // SpecialOrderReportViewer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "SpecialOrderReportViewer";
            this.WindowState = FormWindowState.Maximized;
            this.ResumeLayout(false);
        }
    }
}
