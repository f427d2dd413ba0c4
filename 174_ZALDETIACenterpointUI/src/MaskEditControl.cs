/*
 * Holds the real number in m_sNumber and shows only a masked copy of it in a read-only box. Every
 * setter and the Show button's press and release call UpdateText, which rebuilds the shown text
 * from the number, the mask character, the last-four flag and whether Show is held down. Editing
 * happens outside the control: the Edit button only raises NumberEdit, and the host is expected to
 * set Number with the new value.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Shows a sensitive number (credit card, account or authorization number) masked, with a Show button that
    /// reveals it while held down and an Edit button that asks the host for a new number (NumberEdit). The number
    /// itself is set through Number; the box is read only.
    /// </summary>
    public class MaskEditControl : UserControl
    {
        public delegate void OnEditHandler();
        public delegate void OnNumberTextChangedHandler();

        public event OnEditHandler NumberEdit;
        public event OnNumberTextChangedHandler NumberTextChanged;

        private TextBox textBoxNumber;
        private Button buttonShow;
        private Button buttonEdit;
        private string m_sNumber = string.Empty;
        private char m_cMaskCharacter = '*';
        private bool m_bUnMaskLastFour;
        private bool m_bShowing;

        public MaskEditControl()
        {
            textBoxNumber = new TextBox();
            buttonShow = new Button();
            buttonEdit = new Button();
            SuspendLayout();
            buttonEdit.Text = "Edit";
            buttonEdit.Dock = DockStyle.Right;
            buttonEdit.Width = 45;
            // The control has no editor of its own; the host supplies the new number by setting
            // Number.
            buttonEdit.Click += (s, e) => { if (NumberEdit != null) NumberEdit(); };
            buttonShow.Text = "Show";
            buttonShow.Dock = DockStyle.Right;
            buttonShow.Width = 45;
            // The number stays visible only between mouse down and mouse up on Show.
            buttonShow.MouseDown += (s, e) => { m_bShowing = true; UpdateText(); };
            buttonShow.MouseUp += (s, e) => { m_bShowing = false; UpdateText(); };
            textBoxNumber.Dock = DockStyle.Fill;
            textBoxNumber.ReadOnly = true;
            textBoxNumber.BackColor = SystemColors.Window;
            // This event also fires when masking is turned on or off, because that rewrites the
            // box's text.
            textBoxNumber.TextChanged += (s, e) => { if (NumberTextChanged != null) NumberTextChanged(); };
            Controls.Add(textBoxNumber);
            Controls.Add(buttonShow);
            Controls.Add(buttonEdit);
            // The control is sized to one text line, with the buttons docked to its right.
            Height = textBoxNumber.PreferredHeight;
            ResumeLayout(false);
        }

        /// <summary>The number unmasked; null is kept as empty.</summary>
        public string Number
        {
            get { return m_sNumber; }
            // Null is stored as empty, so UpdateText can always read the number's Length.
            set { m_sNumber = value ?? string.Empty; UpdateText(); }
        }

        public char MaskCharacter
        {
            get { return m_cMaskCharacter; }
            set { m_cMaskCharacter = value; UpdateText(); }
        }

        /// <summary>Leaves the last four characters readable, as on a card receipt.</summary>
        public bool UnMaskLastFourCharacters
        {
            get { return m_bUnMaskLastFour; }
            set { m_bUnMaskLastFour = value; UpdateText(); }
        }

        public Color BackColorNumber
        {
            get { return textBoxNumber.BackColor; }
            set { textBoxNumber.BackColor = value; }
        }

        public bool EditButtonEnabled
        {
            get { return buttonEdit.Enabled; }
            set { buttonEdit.Enabled = value; }
        }

        public bool ShowButtonEnabled
        {
            get { return buttonShow.Enabled; }
            set { buttonShow.Enabled = value; }
        }

        public bool ShowButtonVisible
        {
            get { return buttonShow.Visible; }
            set { buttonShow.Visible = value; }
        }

        public void SetFocusToNumber()
        {
            textBoxNumber.Focus();
        }

        public void SetFocusToEditButton()
        {
            buttonEdit.Focus();
        }

        private void UpdateText()
        {
            string sText = m_sNumber;
            if (!m_bShowing)
            {
                // Example: "123456789" with the last-four flag keeps 4 characters and shows
                // "*****6789". A three-character number with the flag keeps all 3, so it shows
                // unmasked. Without the flag every character is masked, and an empty number stays
                // empty.
                int iKeep = (m_bUnMaskLastFour && sText.Length > 4) ? 4 : (m_bUnMaskLastFour ? sText.Length : 0);
                sText = new string(m_cMaskCharacter, sText.Length - iKeep) + sText.Substring(sText.Length - iKeep);
            }
            textBoxNumber.Text = sText;
        }
    }
}
