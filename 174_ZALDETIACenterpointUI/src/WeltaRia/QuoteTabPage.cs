/*
 * Provides a tab page that holds a front control, shown and docked to fill the page, and a back
 * control kept off screen. SwitchVisibleControls swaps the two and shows the new front control.
 * SetOnDeckControl replaces the back control without changing what is shown. Mode records which
 * state the tab is in. It starts as UNINITIALIZED until Initialize sets it.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia
{
    public enum QuoteTabPageModes { UNINITIALIZED, NEW_QUOTE, OPEN_QUOTE,
        // Named by 009 (WeltaRia.ClientApplication).
        Used, InDownload, Downloaded, OldVersionAdjustment }

    public class QuoteTabPage : System.Windows.Forms.TabPage
    {
        /// <summary>
        /// Only the front control sits in the page's Controls collection; the back control is held
        /// here until the next switch.
        /// </summary>
        private System.Windows.Forms.Control m_oFrontControl, m_oBackControl;

        private bool m_bShowQuoteControl;

        private System.ComponentModel.IContainer components = null;

        public QuoteTabPage()
        {
            Mode = QuoteTabPageModes.UNINITIALIZED;
            InitializeComponent();
        }

        public QuoteTabPageModes Mode { get; set; }

        /// <summary>
        /// Adds frontControl without clearing the page first, so it is meant for a page that is
        /// still empty.
        /// </summary>
        public void Initialize(System.Windows.Forms.Control frontControl, System.Windows.Forms.Control backControl, QuoteTabPageModes mode)
        {
            m_oFrontControl = frontControl;
            m_oBackControl = backControl;
            Mode = mode;

            SuspendLayout();

            Controls.Add(frontControl);
            frontControl.Dock = DockStyle.Fill;

            ResumeLayout();
        }

        /// <summary>
        /// The new control appears only after the next SwitchVisibleControls call; the one it
        /// replaces is just dropped from this field.
        /// </summary>
        public void SetOnDeckControl(Control control)
        {
            m_oBackControl = control;
        }

        public void SwitchVisibleControls()
        {
            SuspendLayout();

            // Clearing removes the current front control from the page but does not dispose it; it
            // is kept as the new back control.
            this.Controls.Clear();
            System.Windows.Forms.Control ctrTemp = m_oFrontControl;

            m_oFrontControl = m_oBackControl;
            m_oBackControl = ctrTemp;

            // With no back control the page is left empty after the switch; switching again brings
            // the old front control back.
            if (m_oFrontControl != null)
            {
                this.Controls.Add(m_oFrontControl);
                m_oFrontControl.Dock = System.Windows.Forms.DockStyle.Fill;
            }

            m_bShowQuoteControl = !m_bShowQuoteControl;

            this.ResumeLayout(true);
            this.PerformLayout();
        }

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
            this.SuspendLayout();
            this.ResumeLayout(false);
        }

    }
}
