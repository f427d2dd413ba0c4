using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using Strings = ZALDETIA.GeneralUI.GeneralUIResources.Strings;

namespace ZALDETIA.GeneralUI
{
    public class FormSelectFax : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Select_Fax_Form.htm";

        private FaxNumberForFaxForm m_oSelectedFax;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ListView listViewFaxNumbers;
        private System.Windows.Forms.ColumnHeader colHeaderFaxNumber;
        private System.Windows.Forms.ColumnHeader colHeaderName;
        private System.Windows.Forms.ColumnHeader colHeaderType;
        private System.Windows.Forms.ColumnHeader colHeaderRole;

        public FormSelectFax(FaxNumberForFaxFormList alFaxNumbers, FaxNumberForFaxForm oFaxToSelect, string ClientSingular)
        {
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormSelectFax.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormSelectFax.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            //populate the listview
            foreach (FaxNumberForFaxForm oFax in alFaxNumbers)
            {
                ListViewItem oItem = new ListViewItem(oFax.FaxNumber);
                oItem.SubItems.Add(oFax.Name);
                oItem.SubItems.Add(oFax.Role);

                string sType = string.Empty;
                switch(oFax.Type)
                {
                    case FaxNumberForFaxFormType.Client:
                        sType = ClientSingular;
                        break;
                    case FaxNumberForFaxFormType.User:
                        sType = Strings.FaxNumberTypeUser;
                        break;
                    case FaxNumberForFaxFormType.ShippingBranch:
                    case FaxNumberForFaxFormType.ShipToLocation:
                        sType = Strings.FaxNumberTypeShipping;
                        break;
                    default:
                        break;
                }

                if (!string.IsNullOrEmpty(sType))
                    oItem.SubItems.Add(sType);

                oItem.Tag = oFax;
                listViewFaxNumbers.Items.Add(oItem);

                //if the "fax to select" is null, then select the default fax...otherwise select the fax that's passed in
                if ((oFaxToSelect == null && oFax.DefaultFax) || (oFaxToSelect != null && oFaxToSelect == oFax))
                {
                    oItem.Selected = true;
                    m_oSelectedFax = oFax;
                }
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (this.listViewFaxNumbers.SelectedItems.Count == 1)
                m_oSelectedFax = (FaxNumberForFaxForm)this.listViewFaxNumbers.SelectedItems[0].Tag;

            this.DialogResult = DialogResult.OK;
        }

        public FaxNumberForFaxForm SelectedFax { get { return m_oSelectedFax; } }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectFax));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.listViewFaxNumbers = new System.Windows.Forms.ListView();
            this.colHeaderFaxNumber = new System.Windows.Forms.ColumnHeader();
            this.colHeaderName = new System.Windows.Forms.ColumnHeader();
            this.colHeaderRole = new System.Windows.Forms.ColumnHeader();
            this.colHeaderType = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // listViewFaxNumbers
            // 
            this.listViewFaxNumbers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHeaderFaxNumber,
            this.colHeaderName,
            this.colHeaderRole,
            this.colHeaderType});
            this.listViewFaxNumbers.FullRowSelect = true;
            resources.ApplyResources(this.listViewFaxNumbers, "listViewFaxNumbers");
            this.listViewFaxNumbers.Name = "listViewFaxNumbers";
            this.listViewFaxNumbers.MultiSelect = false;
            this.listViewFaxNumbers.UseCompatibleStateImageBehavior = false;
            this.listViewFaxNumbers.View = System.Windows.Forms.View.Details;
            // 
            // colHeaderFaxNumber
            // 
            resources.ApplyResources(this.colHeaderFaxNumber, "colHeaderFaxNumber");
            // 
            // colHeaderName
            // 
            resources.ApplyResources(this.colHeaderName, "colHeaderName");
            // 
            // colHeaderRole
            // 
            resources.ApplyResources(this.colHeaderRole, "colHeaderRole");
            // 
            // colHeaderType
            // 
            resources.ApplyResources(this.colHeaderType, "colHeaderType");
            // 
            // FormSelectFax
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.listViewFaxNumbers);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormSelectFax";
            this.ResumeLayout(false);
        }
    }
}
