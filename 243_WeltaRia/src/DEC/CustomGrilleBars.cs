using System;
using System.Windows.Forms;

namespace WeltaRia.DEC
{
    /// <summary>
    /// Dialog that shows the window group's drawing and, on OK, combines the grille bars of its units
    /// (AWindowGroup.CombineGrilleBars), so that bars the user or dealer changed run on as one across
    /// the units. The group's grilles are edited in place; Cancel leaves them as they were.
    /// </summary>
    public class CustomGrilleBars : Form
    {
        private readonly DrawControl ctlDrawControl;
        private readonly Button btnOK;
        private readonly Button btnCancel;
        private AWindowGroup m_oWindowGroup;

        public CustomGrilleBars()
        {
            this.ctlDrawControl = new DrawControl();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            Panel pnlButtons = new Panel();

            this.ctlDrawControl.Dock = DockStyle.Fill;
            pnlButtons.Dock = DockStyle.Bottom;
            // As wide as the form before the buttons are placed, so their right anchors keep them in view.
            pnlButtons.Size = new System.Drawing.Size(456, 40);
            this.btnOK.Text = "OK";
            this.btnOK.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnOK.SetBounds(290, 8, 75, 23);
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnCancel.SetBounds(372, 8, 75, 23);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            pnlButtons.Controls.Add(this.btnOK);
            pnlButtons.Controls.Add(this.btnCancel);

            this.Text = "Combine Grille Bars";
            this.ClientSize = new System.Drawing.Size(456, 400);
            this.StartPosition = FormStartPosition.CenterParent;
            this.MinimizeBox = false;
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.ctlDrawControl);
            this.Controls.Add(pnlButtons);
        }

        /// <summary>The window group whose grille bars are combined; its drawing is shown.</summary>
        public void Initialize(AWindowGroup windowGroup)
        {
            m_oWindowGroup = windowGroup;
            this.ctlDrawControl.Initialize(windowGroup);
            this.ctlDrawControl.Update();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (m_oWindowGroup != null)
            {
                m_oWindowGroup.CombineGrilleBars(true);
            }
            this.DialogResult = DialogResult.OK;
        }
    }
}
