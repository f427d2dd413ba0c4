/*
 * Shows one AComponent as a strip with a colored selection handle on the left and the component's
 * ID on the right. Clicking the handle flips Selected, which recolors the handle and raises
 * SelectedStateChanged. Dragging the handle with the left button starts a move drag that carries
 * the control itself. Setting SourceComponent copies the ID into the label and raises
 * SourceComponentChanged, so an owner such as ComponentListControl can react to both kinds of
 * change.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Component;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// This element wraps a single component
    /// </summary>
    public partial class ComponentControl : UserControl
    {
        #region Delegates

        public delegate void SelectedStateChangedHandler(object sender, EventArgs e);
        public delegate void SourceComponentChangedHandler(object sender, EventArgs e);

        #endregion

        #region Events

        public event SourceComponentChangedHandler SourceComponentChanged;
        public event SelectedStateChangedHandler SelectedStateChanged;

        #endregion

        #region Private

        private Color oSelectedColor = Color.LightSalmon;
        private Color oUnselectedColor = Color.LightSteelBlue;

        AComponent oSourceComponent = null;
        bool bSelected = false;

        #endregion

        #region Constructor

        /// <summary>
        /// Standard Constructor, initializes the control.
        /// </summary>
        public ComponentControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Public

        public AComponent SourceComponent
        {
            get
            {
                return oSourceComponent;
            }
            // Every assignment raises SourceComponentChanged, even when the same component is set
            // again.
            set
            {
                oSourceComponent = value;
                OnSourceComponentChanged();
            }
        }

        /// <summary>
        /// Both colors are read only when Selected is assigned, so a new color shows nothing until
        /// the next Selected assignment.
        /// </summary>
        public Color SelectedColor
        {
            get
            {
                return oSelectedColor;
            }
            set
            {
                oSelectedColor = value;
            }
        }

        public Color UnselectedColor
        {
            get
            {
                return oUnselectedColor;
            }
            set
            {
                oUnselectedColor = value;
            }
        }

        public bool Selected
        {
            get
            {
                return bSelected;
            }
            // Every assignment, including one with the current value, recolors the handle and
            // raises SelectedStateChanged, so a subscriber's handler runs each time.
            set
            {
                bSelected = value;
                OnSelectedStateChanged();
            }
        }

        #endregion

        #region Protected

        protected virtual void OnSourceComponentChanged()
        {
            // A null source leaves the label showing its previous text, which starts as Unknown.
            if (SourceComponent != null)
            {
                lblID.Text = SourceComponent.ID;
            }

            if (SourceComponentChanged != null)
            {
                SourceComponentChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedStateChanged()
        {
            if (Selected)
            {
                pnlSelect.BackColor = oSelectedColor;
            }
            else
            {
                pnlSelect.BackColor = oUnselectedColor;
            }

            if (SelectedStateChanged != null)
            {
                SelectedStateChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Only flips the flag; the Selected setter does the recoloring and the notification.
        /// </summary>
        private void pnlSelect_Click(object sender, EventArgs e)
        {
            if (Selected)
            {
                Selected = false;
            }
            else
            {
                Selected = true;
            }
        }

        private void pnlSelect_MouseDown(object sender, MouseEventArgs e)
        {

        }



        /// <summary>
        /// Each mouse move with the left button held starts a drag whose data is this control;
        /// ComponentListControl's DragEnter accepts only data of this type.
        /// </summary>
        private void pnlSelect_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                DoDragDrop(this, DragDropEffects.Move);
            }
        }

        #endregion
    }
}
