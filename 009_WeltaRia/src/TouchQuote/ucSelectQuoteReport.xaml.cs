/*
 * A modal control shows available reports or signed documents as full-width buttons in a touch
 * scroll viewer, with two tab buttons switching between the lists. A click on a signed document
 * accepts it at once. A click on a report goes through DisplayReportOptions, which may show a
 * WinForms options dialog, and accepts only if that returns true. FinishForm records the outcome
 * and signals ResetEvent once, after which the caller reads FormWasAccepted, SelectedReportObject
 * and SelectedReportOptions.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Media;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using System.Threading;
using ZALDETIA.CommonLibrary.Quotation;
using System.Windows.Interop;

namespace WeltaRia.TouchQuote {
    using Window = System.Windows.Window;
   /// <summary>
   /// Interaction logic for ucSelectQuoteReport.xaml
   /// </summary>
   internal partial class ucSelectQuoteReport : UserControl, IModalUserControl {
      /// <summary>
      /// Written only by FinishForm, together with the signal on ResetEvent.
      /// </summary>
      public bool FormWasAccepted;
      private bool FormIsFinished;
      private System.Drawing.Icon m_oParentIcon;
      private Window m_oParentWindow;
      private clsApplicationObject m_oAppObject;
      private List<ActiveReport> m_oAvailableReports;
      private List<QuoteAttachmentBase> m_oAvailableSignedDocuments;

      private ResourceDictionary m_oStyles;
      private bool m_bLayoutUpdated;

      /// <summary>
      /// Lets PopulateList choose the item source per tab; each tuple holds the button text and the
      /// object stored in the button's Tag.
      /// </summary>
      private delegate IEnumerable<Tuple<string, object>> GetReportItems();

      #region IModalUserControl Implementation
      public ReportOptions SelectedReportOptions { get; private set; }
      public object SelectedReportObject { get; private set; }
      public double? ExpandToHeightWidthRatio { get { return null; } }

      public ucSelectQuoteReport(List<ActiveReport> AvailableReports, System.Drawing.Icon ParentIcon, Window ParentWindow, clsApplicationObject AppObject,
         List<QuoteAttachmentBase> AvailableSignedDocuments, ResourceDictionary Styles, bool InTouchMode) {
         InitializeComponent();
         // spList is removed from the grid before being handed to the scroll viewer, because a WPF
         // element can have only one logical parent.
         grdMain.Children.Remove(spList);
         scrollList.SetScrollViewerContent(spList);
         ResetEvent = new ManualResetEvent(false);
         m_oParentIcon = ParentIcon;
         m_oParentWindow = ParentWindow;
         m_oAppObject = AppObject;
         m_oStyles = Styles;
         m_oAvailableReports = AvailableReports;
         m_oAvailableSignedDocuments = AvailableSignedDocuments;

         // Opens on the reports list when any reports exist, otherwise on the signed documents
         // list.
         PopulateList(m_oAvailableReports.Count > 0);
         // The tabs are shown only when both lists have entries; otherwise only one list has
         // content to show.
         if (m_oAvailableReports.Count == 0 || m_oAvailableSignedDocuments.Count == 0) {
            btnReportsTab.Visibility = System.Windows.Visibility.Collapsed;
            btnSignedDocumentsTab.Visibility = System.Windows.Visibility.Collapsed;
         }

         this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "SelectReport", m_oStyles);
         grdMain.Style = UIHelper.GetStyle(StyleTarget.Grid, "SelectReport", m_oStyles);
         tbHeader.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "SelectReportHeader", m_oStyles);
         brdHeader.Style = UIHelper.GetStyle(StyleTarget.Border, "SelectReportHeader", m_oStyles);
         scrollList.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerInlineSelectReport", m_oStyles), InTouchMode);
         btnCancel.Style = UIHelper.GetStyle(StyleTarget.Button, "XCancel", m_oStyles);
      }

      private void PopulateList(bool ForReports) {
         // Detaches the click handler from each old button before the panel is cleared. The cast
         // assumes the panel holds only GenericWPFButton children.
         foreach (GenericWPFButton b in spList.Children) {
            b.Click -= oReportButton_Click;
         }

         Style btnStyle = UIHelper.GetStyle(StyleTarget.Button, "SelectReportChoice", m_oStyles);
         spList.Children.Clear();

         var GetReportItemsDel = ForReports ? new GetReportItems(GetAvailableReportsForList) : GetAvailableSignedDocumentsForList;

         bool AlternateRowItem = true;
         foreach (Tuple<string, object> s in GetReportItemsDel()) {
            GenericWPFButton oReportButton = new GenericWPFButton();
            oReportButton.ButtonText = s.Item1;
            oReportButton.Tag = s.Item2;
            oReportButton.Template = (ControlTemplate)Resources["ctReportButtons"];
            oReportButton.Click += oReportButton_Click;
            oReportButton.Style = btnStyle;
            // Binding Width to this control's ActualWidth makes each button span the control and
            // follow its resizes.
            Binding bdgWidth = new Binding("ActualWidth");
            bdgWidth.Source = this;
            bdgWidth.Mode = BindingMode.OneWay;
            BindingOperations.SetBinding(oReportButton, FrameworkElement.WidthProperty, bdgWidth);

            spList.Children.Add(oReportButton);
            AlternateRowItem = !AlternateRowItem;
         }

         // The tab that matches the list now shown gets the selected style, and the other gets the
         // unselected style.
         var SelectedBtn = ForReports ? btnReportsTab : btnSignedDocumentsTab;
         var UnselectedBtn = ForReports ? btnSignedDocumentsTab : btnReportsTab;
         SelectedBtn.Style = UIHelper.GetStyle(StyleTarget.Button, "SelectReportSelectedTab", m_oStyles);
         UnselectedBtn.Style = UIHelper.GetStyle(StyleTarget.Button, "SelectReportUnselectedTab", m_oStyles);
      }

      /// <summary>
      /// Iterator, enumerated lazily by PopulateList's foreach. Each report yields its name as the
      /// text and the report itself as the tag.
      /// </summary>
      private IEnumerable<Tuple<string, object>> GetAvailableReportsForList() {
         foreach (ActiveReport R in m_oAvailableReports) {
            yield return new Tuple<string, object>(R.Name, R);
         }
      }

      private IEnumerable<Tuple<string, object>> GetAvailableSignedDocumentsForList() {
         foreach (QuoteAttachmentBase QAttach in m_oAvailableSignedDocuments) {
            yield return new Tuple<string, object>(QAttach.Description, QAttach);
         }
      }

      /// <summary>
      /// The Tag holds either the report or the attachment. An attachment is accepted right away. A
      /// report uses the parent window's handle, wrapped for WinForms, as the dialog owner. If the
      /// options dialog is declined, the control stays open even though SelectedReportObject has
      /// already changed.
      /// </summary>
      private void oReportButton_Click(object sender, RoutedEventArgs e) {
         if (FormIsFinished) { return; }
         SelectedReportObject = ((GenericWPFButton)sender).Tag;
         bool Accepted = SelectedReportObject is QuoteAttachmentBase;
         if (SelectedReportObject is ActiveReport) {
            Accepted = DisplayReportOptions((ActiveReport)SelectedReportObject, m_oParentIcon, new WinFormsWindowHandleWrapper(new WindowInteropHelper(m_oParentWindow).Handle), 
               m_oAppObject, out ReportOptions SelectedReportOptions); 
            this.SelectedReportOptions = SelectedReportOptions;
         }

         if (Accepted) { FinishForm(true); }
      }
      #endregion

      public ManualResetEvent ResetEvent { get; private set; }

      private void btnCancel_Click(object sender, RoutedEventArgs e) {
         // No FormIsFinished check is needed here, because FinishForm ignores every call after the
         // first.
         FinishForm(false);
      }

      /// <summary>
      /// Only the first call records the result and signals, so later clicks cannot change an
      /// outcome the caller may already have read.
      /// </summary>
      private void FinishForm(bool Accepted) {
         if (!FormIsFinished) {
            FormWasAccepted = Accepted;
            FormIsFinished = true;
            ResetEvent.Set();
         }
      }

      /// <summary>
      /// Without options XML it returns true with null options. If the form reports no options, it
      /// returns true with the form's AvailableReportOptions and shows no dialog. Otherwise it
      /// shows the dialog modally and returns true, with the options, only on OK.
      /// </summary>
      public static bool DisplayReportOptions(ActiveReport Report, System.Drawing.Icon Icon, System.Windows.Forms.IWin32Window Parent, clsApplicationObject AppObject,
         out ReportOptions SelectedReportOptions) {
         bool Accepted = true;
         SelectedReportOptions = null;
         if (Report.ReportOptionsXml != null && Report.ReportOptionsXml.Length > 0) {
            var ReportOptions = new ZALDETIA.CenterpointUI.FormReportOptions(Icon, Report.ID, Report.ReportOptionsXml, AppObject);
            if (ReportOptions.HasOptions) {
               ReportOptions.ShowDialog(Parent);
               if (ReportOptions.DialogResult == System.Windows.Forms.DialogResult.OK) {
                  SelectedReportOptions = ReportOptions.AvailableReportOptions;
                  Accepted = true;
               } else {
                  Accepted = false;
               }
            } else {
               SelectedReportOptions = ReportOptions.AvailableReportOptions;
            }
         }
         return Accepted;
      }

      private void btnTab_Click(object sender, RoutedEventArgs e) {
         if (FormIsFinished) { return; }
         var oBtn = (GenericWPFButton)sender;
         // A Tag of "Reports" selects the reports list; any other tag selects signed documents.
         PopulateList(oBtn.Tag.ToString() == "Reports");
      }

      #region IModalUserControl Implementation
      public void HandleClickOutsideBounds() {
         if (m_bLayoutUpdated) { //A click outside the bounds of this control while it's loading is ignored
            FinishForm(false);
         }
      }

      #endregion

      /// <summary>
      /// Set on every layout pass; from the first pass on, a click outside the control cancels it.
      /// </summary>
      private void UserControl_LayoutUpdated(object sender, EventArgs e) {
         m_bLayoutUpdated = true;
      }
   }
}
