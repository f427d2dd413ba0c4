/*
 * Lets the user pick one of the PK test reports from the remote list and run it against XML
 * supplied by the caller. The constructor writes the XML to a copy in the application folder and
 * lists every report that is not a sub-report, selecting the first. Choosing an item shows its
 * description. OK generates the chosen report, passing the full report list along, and shows it in
 * a modal viewer before the form closes with OK. Closing the form deletes the XML copy.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Reporting;

namespace ZALDETIA.PKTesting
{
   public partial class FormSelectPKTestReport : Form
   {
      private ActiveReportList m_oAllActiveReports;
      private clsApplicationObject m_oAppObject;
      private string m_sReportXML;
      /// <summary>
      /// Path of the XML copy written in the constructor; FormClosing deletes the file if it
      /// exists.
      /// </summary>
      private string m_sLocalReportXMLFileCopy;

      public FormSelectPKTestReport(System.Drawing.Icon Icon, clsApplicationObject AppObject, String ReportXML)
      {
         this.Icon = Icon;
         m_oAppObject = AppObject;
         m_sReportXML = ReportXML;
         // The copy is written before InitializeComponent. Any exception from writing it is caught
         // and ignored, so the dialog still opens.
         try
         {
            m_sLocalReportXMLFileCopy = AppObject.AppPath + "\\PKTestingData.xml";
            File.WriteAllText(m_sLocalReportXMLFileCopy, ReportXML);
         }
         catch { }
         InitializeComponent();
         LoadReports();
      }

      void LoadReports()
      {
         listReports.Items.Clear();
         // Sub-reports stay in m_oAllActiveReports for report generation but are left out of the
         // visible list.
         m_oAllActiveReports = m_oAppObject.RemoteDataAccessSQL.GetAllPKTestActiveReports();
         foreach (ActiveReport oReport in m_oAllActiveReports)
         {
            if (oReport.SubReport == false)
               listReports.Items.Add(oReport);
         }

         if (listReports.Items.Count > 0)
            listReports.SelectedIndex = 0;

      }

      private string PrepareXMLDocumentForReport(string sXML)
      {
         string sTempFile = Guid.NewGuid().ToString() + ".xml";

         StreamWriter swWriter = new StreamWriter(sTempFile, false);
         swWriter.Write(sXML);
         swWriter.Flush();
         swWriter.Close();

         return sTempFile;
      }

      private void listReports_SelectedIndexChanged(object sender, EventArgs e)
      {
         if (listReports.SelectedItem != null)
         {
            ActiveReport oReport = (ActiveReport)listReports.SelectedItem;
            textDesc.Text = oReport.Description;
         }
      }

      private void BtnCancel_Click(object sender, EventArgs e)
      {
         this.DialogResult = DialogResult.Cancel;
      }

      private void btnOK_Click(object sender, EventArgs e)
      {
         // With nothing selected, a warning is shown and the dialog stays open.
         if (listReports.SelectedItem != null)
         {
            ActiveReport oReport = (ActiveReport)listReports.SelectedItem;

            // generate the report ( we need to see if we have sub reports) for the report and open the form
            ActiveReports.ActiveReportWrapper oReportWrapper = ReportHelper.GenerateReport(m_sReportXML, 
               false, oReport.Definition, oReport.RecordSetPattern, m_oAllActiveReports, false, oReport.LayoutType, oReport.ScriptReferences,
               m_oAppObject.AppConfig.ActiveReportsTimeout);

            using (WeltaRia.frmGenericReportViewer frmReport = new WeltaRia.frmGenericReportViewer(GetType(), this.Icon, oReportWrapper))
            {
               frmReport.ShowDialog(this);
            }

            DialogResult = DialogResult.OK;
         }
         else
         {
            MessageBox.Show(PKTestingResources.Strings.NoPKTestActiveReportSelected, PKTestingResources.Strings.PKTestActiveReportMessageBoxCaption,
               MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
         }
      }

      private void FormSelectPKTestReport_FormClosing(object sender, FormClosingEventArgs e)
      {
         if (File.Exists(m_sLocalReportXMLFileCopy))
         {
            File.Delete(m_sLocalReportXMLFileCopy);
         }
      }
   }
}
