/*
 * Shows a list of AProperty items as a scrolling stack of PropertyControl rows and keeps the rows
 * in step with a BindingList. Callers add, remove or clear items through SourceProperties or
 * AddItems, and the list's ListChanged event builds or drops the matching row. Each row's value
 * changes are passed on through PropertyValueChanged. Each row's selection changes go to a handler
 * that leaves only the sender selected when multi-select is off. A shared flag keeps that handler
 * from acting on selection changes it causes itself.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.TELDATORCore.Elements.Property;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    public partial class PropertyListControl : UserControl
    {
        public delegate void PropertyValueChangedHandler(object sender, PropertyValueChangedEventArgs e);
        public delegate void AllowMultiSelectChangedHandler(object sender, EventArgs e);
        /// <summary>
        /// The list is created here and never replaced, so the constructor's subscription and the
        /// reference SourceProperties hands out stay valid for the control's life.
        /// </summary>
        private BindingList<AProperty> oSourceProperties = new BindingList<AProperty>();

        #region Event Declarations

        public event PropertyValueChangedHandler PropertyValueChanged;
        public event AllowMultiSelectChangedHandler AllowMultiSelectChanged;
        #endregion

        #region Constructors

        public PropertyListControl()
        {
            InitializeComponent();
            // Subscribing after InitializeComponent matters because the handler adds rows to
            // pnlPropertyControls, which exists only once that call has run.
            oSourceProperties.ListChanged += new ListChangedEventHandler(oSourceProperties_ListChanged);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Editing this list directly with Add, Remove or Clear is how rows are created and
        /// removed; there is no setter.
        /// </summary>
        public BindingList<AProperty> SourceProperties
        {
            get
            {
                return oSourceProperties;
            }
        }

        public bool AllowMultiSelect
        {
            get { return bAllowMultiSelect; }
            set
            {
                // The event is raised only on an actual change, and turning multi-select off
                // leaves existing selections as they are.
                if (bAllowMultiSelect != value)
                {
                    bAllowMultiSelect = value;
                    OnAllowMultiSelectChanged();
                }
            }
        }

        public bool SelectionChanging
        {
            get { return bSelectionChanging; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Rows are matched with ==, and every matching row is updated, so a property added twice
        /// has both rows set.
        /// </summary>
        public void SetPropertyValue(AProperty SourceProperty, string NewValue)
        {
            foreach (PropertyControl ctrl in pnlPropertyControls.Controls)
            {
                if (ctrl.SourceProperty == SourceProperty)
                {
                    ctrl.Value = NewValue;
                }
            }
        }

        /// <summary>
        /// Results follow child order, which is newest row first, and the array is empty when
        /// nothing is selected.
        /// </summary>
        public AProperty[] GetSelectedProperties()
        {
            List<AProperty> oProperties = new List<AProperty>();
            foreach (PropertyControl ctrl in pnlPropertyControls.Controls)
            {
                if (ctrl.Selected)
                {
                    oProperties.Add(ctrl.SourceProperty);
                }
            }
            return oProperties.ToArray();
        }

        public void ClearSelection()
        {
            foreach (PropertyControl ctrl in pnlPropertyControls.Controls)
            {
                ctrl.Selected = false;
            }
        }

        public void SetComponentSelection(AProperty SourceProperty, bool Selected)
        {
            foreach (PropertyControl ctrl in pnlPropertyControls.Controls)
            {
                if (ctrl.SourceProperty == SourceProperty)
                {
                    ctrl.Selected = Selected;
                }
            }
        }

        public void AddItems(AProperty[] SourceItems)
        {
            // Each Add below creates a row through ListChanged; suspending layout lets them be
            // laid out once at ResumeLayout instead of one by one.
            pnlPropertyControls.SuspendLayout();

            foreach (AProperty tmpElement in SourceItems)
            {
                SourceProperties.Add(tmpElement);
            }

            pnlPropertyControls.ResumeLayout(true);
        }

        #region "Event Raisers"

        protected virtual void OnPropertyValueChanged(PropertyValueChangedEventArgs NewArgs)
        {
            if (PropertyValueChanged != null)
            {
                PropertyValueChanged(this, NewArgs);
            }
        }

        protected virtual void OnAllowMultiSelectChanged()
        {
            if (AllowMultiSelectChanged != null)
            {
                AllowMultiSelectChanged(this, new EventArgs());
            }
        }

        #endregion "Event Raisers"

        #endregion

        #region Private Members

        private void oSourceProperties_ListChanged(object sender, ListChangedEventArgs e)
        {
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    PropertyControl oNewControl = new PropertyControl();
                    oNewControl.Dock = DockStyle.Top;
                    oNewControl.BorderStyle = BorderStyle.FixedSingle;
                    oNewControl.SourceProperty = oSourceProperties[e.NewIndex];
                    oNewControl.PropertyValueChanged += new PropertyControl.PropertyValueChangedHandler(oNewControl_PropertyValueChanged);
                    oNewControl.SelectedStateChanged += new PropertyControl.SelectedStateChangedHandler(oNewControl_SelectedStateChanged);

                    //Add the new control and ensure that it's at the top of the list
                    pnlPropertyControls.Controls.Add(oNewControl);
                    // Docking lays out the highest child index first, so placing the newest row at
                    // index 0 keeps rows on screen in the same order as the list.
                    pnlPropertyControls.Controls.SetChildIndex(pnlPropertyControls.Controls[pnlPropertyControls.Controls.Count - 1], 0);

                    break;

                // Rows are held newest first, so the removed item's row sits at the mirrored index.
                case ListChangedType.ItemDeleted:
                    // Example: with three rows, removing list item 0 takes out child 3 - 1 - 0 =
                    // 2, which is the oldest row.
                    pnlPropertyControls.Controls.RemoveAt(pnlPropertyControls.Controls.Count - 1 - e.NewIndex);
                    break;

                // BindingList.Clear raises Reset. Only ItemAdded, ItemDeleted and Reset change the rows.
                case ListChangedType.Reset:
                    pnlPropertyControls.Controls.Clear();
                    break;
            }
        }

        private void oNewControl_PropertyValueChanged(object sender, PropertyValueChangedEventArgs e)
        {
            // The row's arguments are passed on unchanged, with this list as the sender.
            OnPropertyValueChanged(e);
        }

        private void oNewControl_SelectedStateChanged(object sender, EventArgs e)
        {
            // If ClearSelection or the reselect below raise this handler again, the flag makes
            // that nested call return without acting.
            if (!SelectionChanging)
            {
                //We are now changing selections
                bSelectionChanging = true;
                // In multi-select mode each row keeps whatever state it set; otherwise every row
                // is cleared and the sender ends up selected, whatever state it reported.
                if (!AllowMultiSelect)
                {
                    ClearSelection();
                    ((PropertyControl)sender).Selected = true;
                }
                bSelectionChanging = false;
            }
        }

        #endregion

        #region Private Variables

        private bool bAllowMultiSelect = false;
        private bool bSelectionChanging = false;

        #endregion
    }
}
