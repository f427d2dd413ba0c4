using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Edits one quote attachment (FormQuoteAttachments' Edit): its file name, description, whether it shows in
    /// reports, and what it is attached to (the quote or one of its lines). The caller passes a working copy;
    /// OK writes the edits into it, marks it dirty and closes with DialogResult.OK. SelectedSource is the source
    /// chosen.
    /// </summary>
    public class FormEditQuoteAttachment : Form
    {
        private readonly QuoteAttachmentBase m_oAttachment;
        private readonly clsApplicationObject m_oAppObject;
        private TextBox txtFileName;
        private TextBox txtDescription;
        private CheckBox chkShowInReports;
        private ComboBox cboSource;

        public FormEditQuoteAttachment(Icon AppIcon, QuoteAttachmentBase Attachment, clsApplicationObject AppObject, AttachmentSourceInfo OriginalSource, List<AttachmentSourceInfo> SourceChoices)
        {
            m_oAttachment = Attachment;
            m_oAppObject = AppObject;
            if (AppIcon != null)
            {
                Icon = AppIcon;
            }
            InitializeComponent();

            txtFileName.Text = m_oAttachment.AttachmentFileName;
            txtDescription.Text = m_oAttachment.Description;
            chkShowInReports.Checked = m_oAttachment.ShowInReports;
            foreach (AttachmentSourceInfo oSource in SourceChoices)
            {
                cboSource.Items.Add(oSource);
            }
            SelectedSource = OriginalSource;
            cboSource.SelectedItem = OriginalSource;
        }

        /// <summary>
        /// The source the attachment belongs to when the form closes with OK; the original one until then.
        /// </summary>
        public AttachmentSourceInfo SelectedSource { get; private set; }

        private void btnOK_Click(object sender, EventArgs e)
        {
            m_oAttachment.AttachmentFileName = txtFileName.Text;
            m_oAttachment.Description = txtDescription.Text;
            m_oAttachment.ShowInReports = chkShowInReports.Checked;
            m_oAttachment.Dirty = true;
            if (cboSource.SelectedItem != null)
            {
                SelectedSource = (AttachmentSourceInfo)cboSource.SelectedItem;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            txtFileName = new TextBox { Name = "txtFileName", Width = 300 };
            txtDescription = new TextBox { Name = "txtDescription", Width = 300, Multiline = true, Height = 60 };
            chkShowInReports = new CheckBox { Name = "chkShowInReports", Text = "Show in reports", AutoSize = true };
            cboSource = new ComboBox { Name = "cboSource", Width = 300, DropDownStyle = ComboBoxStyle.DropDownList };

            TableLayoutPanel tlp = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true };
            tlp.Controls.Add(new Label { Text = "File name", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(txtFileName);
            tlp.Controls.Add(new Label { Text = "Description", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(txtDescription);
            tlp.Controls.Add(new Label { Text = "Attached to", AutoSize = true, Anchor = AnchorStyles.Left });
            tlp.Controls.Add(cboSource);
            tlp.Controls.Add(chkShowInReports);

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Name = "btnOK", Text = "OK" };
            btnOK.Click += btnOK_Click;
            pnlButtons.Controls.AddRange(new Control[] { btnCancel, btnOK });

            Controls.Add(tlp);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(440, 220);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "FormEditQuoteAttachment";
            Text = "Edit Attachment";
        }
    }
}
