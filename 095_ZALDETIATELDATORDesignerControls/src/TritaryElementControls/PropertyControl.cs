/*
 * Shows one property's ID and ValueType in a label above a text box, with a select panel on the
 * left. Typing in the text box raises PropertyValueChanged with the property and the new text.
 * Setting Value from code is marked by bSettingValue, so no event fires for it. Clicking the panel
 * toggles Selected, which recolors the panel and raises SelectedStateChanged through the
 * overridable OnSelectedStateChanged. The control never writes the text into the property itself;
 * PropertyValueChanged handlers receive it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Property;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// This element wraps a single property of a compiled model: its ID and an editable value.
    /// </summary>
    public class PropertyControl : UserControl
    {
        #region Delegates

        public delegate void SelectedStateChangedHandler(object sender, EventArgs e);
        public delegate void PropertyValueChangedHandler(object sender, PropertyValueChangedEventArgs e);

        #endregion

        #region Events

        public event SelectedStateChangedHandler SelectedStateChanged;
        public event PropertyValueChangedHandler PropertyValueChanged;

        #endregion

        #region Private

        /// <summary>
        /// The same salmon and steel blue pair as the other item rows marks selected and
        /// unselected.
        /// </summary>
        private Color oSelectedColor = Color.LightSalmon;
        private Color oUnselectedColor = Color.LightSteelBlue;

        AProperty oSourceProperty = null;
        bool bSelected = false;
        /// <summary>
        /// bSettingValue is true only inside Value's setter, so the TextChanged raised by that
        /// assignment is ignored.
        /// </summary>
        bool bSettingValue = false;

        private Panel pnlSelect;
        private Label lblID;
        private TextBox txtValue;

        #endregion

        #region Constructor

        public PropertyControl()
        {
            pnlSelect = new Panel();
            lblID = new Label();
            txtValue = new TextBox();
            SuspendLayout();
            pnlSelect.BackColor = oUnselectedColor;
            pnlSelect.Dock = DockStyle.Left;
            pnlSelect.Width = 25;
            pnlSelect.Click += new EventHandler(pnlSelect_Click);
            lblID.AutoSize = true;
            lblID.Dock = DockStyle.Top;
            lblID.Text = "Unknown";
            txtValue.Dock = DockStyle.Top;
            txtValue.TextChanged += new EventHandler(txtValue_TextChanged);
            // Docking runs from the last added control. The panel takes the left edge first, the
            // label the top, and the text box stacks under the label.
            Controls.Add(txtValue);
            Controls.Add(lblID);
            Controls.Add(pnlSelect);
            Size = new Size(323, 40);
            ResumeLayout(false);
        }

        #endregion

        #region Public

        public AProperty SourceProperty
        {
            get { return oSourceProperty; }
            set
            {
                oSourceProperty = value;
                // Setting null leaves the label showing the previous property.
                if (oSourceProperty != null)
                {
                    lblID.Text = oSourceProperty.ID + " (" + oSourceProperty.ValueType + ")";
                }
            }
        }

        /// <summary>
        /// The value shown; setting it raises no PropertyValueChanged.
        /// </summary>
        public string Value
        {
            get { return txtValue.Text; }
            set
            {
                // The flag wraps only the assignment, so later typing raises events again.
                bSettingValue = true;
                txtValue.Text = value;
                bSettingValue = false;
            }
        }

        public bool Selected
        {
            get { return bSelected; }
            set
            {
                // The event and recolor follow every set, even when the value is unchanged.
                bSelected = value;
                OnSelectedStateChanged();
            }
        }

        #endregion

        #region Protected

        /// <summary>
        /// An override that skips the base call loses both the recolor and the event.
        /// </summary>
        protected virtual void OnSelectedStateChanged()
        {
            pnlSelect.BackColor = Selected ? oSelectedColor : oUnselectedColor;

            if (SelectedStateChanged != null)
            {
                SelectedStateChanged(this, new EventArgs());
            }
        }

        protected virtual void OnPropertyValueChanged()
        {
            if (PropertyValueChanged != null)
            {
                // SourceProperty is passed as it stands and is null if it was never set.
                PropertyValueChanged(this, new PropertyValueChangedEventArgs(SourceProperty, Value));
            }
        }

        #endregion

        #region Event Handlers

        private void pnlSelect_Click(object sender, EventArgs e)
        {
            Selected = !Selected;
        }

        private void txtValue_TextChanged(object sender, EventArgs e)
        {
            // Only user edits pass this check.
            if (!bSettingValue)
            {
                OnPropertyValueChanged();
            }
        }

        #endregion
    }

    /// <summary>
    /// The property whose value was edited and the value entered.
    /// </summary>
    public class PropertyValueChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Private setters fix both values at construction.
        /// </summary>
        public AProperty SourceProperty { get; private set; }

        public string NewValue { get; private set; }

        public PropertyValueChangedEventArgs(AProperty SourceProperty, string NewValue)
        {
            this.SourceProperty = SourceProperty;
            this.NewValue = NewValue;
        }
    }
}
