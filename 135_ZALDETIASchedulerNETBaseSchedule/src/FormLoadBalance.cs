// The load of the quotes' line items (opened by the main control's Load Balance): for the quote numbers searched for,
// their work orders' assemblies by schedule and start date.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormLoadBalance : System.Windows.Forms.Form
    {
        private readonly ListView lvLoad = new ListView();

        public FormLoadBalance()
        {
            Size = new Size(640, 400);
            lvLoad.Name = "lvLoad";
            lvLoad.Dock = DockStyle.Fill;
            lvLoad.View = System.Windows.Forms.View.Details;
            lvLoad.FullRowSelect = true;
            foreach (string column in new[] { "Quote", "Work Order", "Schedule", "Start Date", "Assemblies" })
                lvLoad.Columns.Add(column, 120);
            Controls.Add(lvLoad);
        }

        /// <summary>What is searched for (the window's caption).</summary>
        public string SearchFor { get; set; }

        /// <summary>The quote numbers searched for, comma separated.</summary>
        public string QuoteNumberForInitialSearch { get; set; }

        public void Initialize(BaseDataAccess oDataAccess, clsApplicationObject clsAppObject, Icon icon)
        {
            Icon = icon;
            Text = "Load Balance - " + SearchFor;
            lvLoad.Items.Clear();
            foreach (DataRow row in oDataAccess.GetLoadByQuoteNumbers(QuoteNumberForInitialSearch.Split(',')).Rows)
                lvLoad.Items.Add(new ListViewItem(new[] { Convert.ToString(row["QuoteNumber"]), Convert.ToString(row["WorkOrderNumber"]),
                    Convert.ToString(row["ScheduleName"]), Convert.ToString(row["StartDate"]), Convert.ToString(row["Assemblies"]) }));
        }
    }
}
