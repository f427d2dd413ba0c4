// FormViewQuoteDiagram, used by 078's WorkflowQueueControl, which opens it for the quote selected in the workflow queue
// (read-only when another user holds the quote's lock): the quote's workflow in a
// QuoteDiagramControl. When the diagram changes, OK saves the quote's workflow and returns OK (the queue then refreshes);
// Cancel, or OK with nothing changed, saves nothing. Read-only shows the diagram with a Close button alone.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{
    public class FormViewQuoteDiagram : Form
    {
        private readonly WorkflowHelper m_oWFHelper;
        private readonly QuoteWFInfo m_oQuoteWFInfo;
        private readonly QuoteDiagramControl quoteDiagramControl;
        private readonly Button btnOK;
        private readonly Button btnCancel;
        private bool m_bDirty;

        public FormViewQuoteDiagram(WorkflowHelper helper, Guid quoteID, bool bReadOnly)
        {
            m_oWFHelper = helper;
            m_oQuoteWFInfo = helper.GetQuoteWFInfo(quoteID);

            Text = m_oQuoteWFInfo != null ? m_oQuoteWFInfo.ToString() : string.Empty;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(900, 600);
            ShowInTaskbar = false;

            quoteDiagramControl = new QuoteDiagramControl();
            quoteDiagramControl.Name = "quoteDiagramControl";
            quoteDiagramControl.SetBounds(0, 0, 900, 560);
            quoteDiagramControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            quoteDiagramControl.DiagramSetDirty += delegate { m_bDirty = true; };
            Controls.Add(quoteDiagramControl);

            btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = bReadOnly ? "Close" : "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(815, 567, 75, 23);
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Controls.Add(btnCancel);
            CancelButton = btnCancel;

            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.SetBounds(734, 567, 75, 23);
            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.Visible = !bReadOnly;
            btnOK.Click += new EventHandler(btnOK_Click);
            Controls.Add(btnOK);

            if (m_oQuoteWFInfo != null)
                quoteDiagramControl.Initialize(m_oQuoteWFInfo, helper, bReadOnly);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!m_bDirty)
            {
                DialogResult = DialogResult.Cancel;
                return;
            }
            m_oWFHelper.SaveQuoteWFInfo(m_oQuoteWFInfo);
            DialogResult = DialogResult.OK;
        }
    }
}
