/*
 * A WinForms dialog that lists invalid line items, one row per item showing its number and
 * description, above OK and Cancel buttons. The caller creates it, calls LoadInvalidateLineItems,
 * then shows it and reads the DialogResult set by whichever button closes it.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using WeltaRia.CenterpointQuoteControlsResources;

using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for FormInvalidLineItems.
    /// </summary>
    public class FormInvalidLineItems : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeaderLineNum;
        private System.Windows.Forms.ColumnHeader columnHeaderDes;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public FormInvalidLineItems()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // F1 or the title-bar help button opens HELP_FILE_TOPIC in HELP_FILE_NAME; WinForms
            // shows HelpButton only when MaximizeBox and MinimizeBox are false, as
            // InitializeComponent sets them.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Appends one row per entry, with the number in the first column and the description as
        /// its sub-item; listView1 is never cleared, so a second call adds its rows after the first
        /// set.
        /// </summary>
        public void LoadInvalidateLineItems(List<InvalidLineItemMaster> alInvalidLineItems)
        {
            foreach (InvalidLineItemMaster m in alInvalidLineItems)
            {
                ListViewItem item = new ListViewItem();
                item.Text = m.LineItemNumber;
                item.SubItems.Add(m.LineItemDescription);
                listView1.Items.Add(item);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only a managed dispose (disposing true) releases components; base.Dispose runs in
            // both cases.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormInvalidLineItems));
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeaderLineNum = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDes = new System.Windows.Forms.ColumnHeader();
            this.label1 = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderLineNum,
            this.columnHeaderDes});
            this.listView1.FullRowSelect = true;
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderLineNum
            // 
            resources.ApplyResources(this.columnHeaderLineNum, "columnHeaderLineNum");
            // 
            // columnHeaderDes
            // 
            resources.ApplyResources(this.columnHeaderDes, "columnHeaderDes");
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormInvalidLineItems
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.listView1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormInvalidLineItems";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);

        }
        #endregion
    }
}
