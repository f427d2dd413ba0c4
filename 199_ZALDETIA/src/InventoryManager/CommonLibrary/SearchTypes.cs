// The item search's small types (used by FormSearch, 006's special order form, 199's purchase order window, 254's BOM
// screens).
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Purchasing;

namespace ZALDETIA.InventoryManager.CommonLibrary
{
    /// <summary>The screen that opened the item search; it decides the search's title, accept button and context menu.</summary>
    public enum CallMenuTypes
    {
        None,
        MainMenu,
        Inventory,
        PurchaseOrder,
        PurchaseOrderIB,
        PurchasedPartsGroup,
        ItemTransfer,
        LocationTransfer,
        ContainerSelection,
        CallMenuType_Scheduler,
        NONE = None
    }

    /// <summary>What accepting the search does: open the chosen items, or hand one back to the caller.</summary>
    public enum FormSearchBehavioralStates
    {
        Standard,
        ReturnSingleListViewItem,
        ReturnPart,
        PartOnly,
        SelectingOnInternalSearchControlOnly
    }

    /// <summary>Which saved field values the search loads and keeps: the inventory screen's or the purchase order screen's.</summary>
    public enum ScanPreferenceSearchFormType
    {
        Inventory,
        InventoryMaster
    }

    /// <summary>Raised when the search asks its owner to open a purchase order for the chosen items.</summary>
    public delegate void DisplayPurchaseOrderHandler(DisplayPurchaseOrderEventInfo info);

    /// <summary>Times an operation and writes how long it took to the trace when disposed.</summary>
    public class ViewPerformanceTimer : IDisposable
    {
        private readonly Stopwatch m_oWatch = Stopwatch.StartNew();
        private readonly string m_sOperation;
        private readonly string m_sMessage;

        public ViewPerformanceTimer(string operation, string message)
        {
            m_sOperation = operation;
            m_sMessage = message;
        }

        public void Dispose()
        {
            m_oWatch.Stop();
            Trace.WriteLine(m_sOperation + ": " + m_sMessage + " (" + m_oWatch.ElapsedMilliseconds + " ms)");
        }
    }

    /// <summary>Lists stored reports; the user prints the checked ones or views the selected one.</summary>
    public class ReportChooser : Form
    {
        public delegate void OnPrintReportsHandler(ArrayList reports);
        public delegate void OnViewReportHandler(IActiveReport report);

        public event OnPrintReportsHandler PrintReports;
        public event OnViewReportHandler ViewReport;

        private readonly CheckedListBox lstReports = new CheckedListBox();

        public ReportChooser(ArrayList reports)
        {
            Text = "Reports";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 300);
            lstReports.SetBounds(10, 10, 340, 240);
            lstReports.CheckOnClick = true;
            foreach (object report in reports)
                lstReports.Items.Add(report, true);
            Button btnPrint = new Button { Text = "Print" };
            btnPrint.SetBounds(110, 262, 75, 25);
            btnPrint.Click += delegate
            {
                ArrayList chosen = new ArrayList(lstReports.CheckedItems);
                if (chosen.Count > 0 && PrintReports != null)
                    PrintReports(chosen);
            };
            Button btnView = new Button { Text = "View" };
            btnView.SetBounds(192, 262, 75, 25);
            btnView.Click += delegate
            {
                IActiveReport report = (lstReports.SelectedItem ?? (lstReports.CheckedItems.Count > 0 ? lstReports.CheckedItems[0] : null)) as IActiveReport;
                if (report != null && ViewReport != null)
                    ViewReport(report);
            };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel };
            btnClose.SetBounds(275, 262, 75, 25);
            Controls.AddRange(new Control[] { lstReports, btnPrint, btnView, btnClose });
            CancelButton = btnClose;
        }
    }
}
