/*
 * Keeps a BindingList of AComponent items and mirrors it as a stack of ComponentControl rows
 * inside a scrolling panel. Adding to SourceComponents, directly or through AddItems, creates a
 * row through the ListChanged handler, and a Reset removes all rows. Every row's selection change
 * goes to one handler. In single-select mode that handler clears the other rows and reselects the
 * sender, using a flag to ignore the events it triggers itself, and then raises SelectionChanged.
 * Dropping one row onto another reorders nothing here; it raises ItemMoved with the old and new
 * list indexes for the owner to act on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Component;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// This control can display a list of components and allow users to select them
    /// </summary>
    public partial class ComponentListControl : UserControl
    {
        #region Delegates

        /// <summary>
        /// This delegate type is used for notification of a change in AllowMultiSelect
        /// see <see cref="AllowMultiSelectChanged"/> event.
        /// </summary>
        public delegate void AllowMultiSelectChangedHandler(object sender, EventArgs e);

        #endregion

        #region Events

        /// <summary>
        /// This event informs the subscriber of state changes in AllowMultiSelect.
        /// </summary>
        public event AllowMultiSelectChangedHandler AllowMultiSelectChanged;
        /// <summary>
        /// This event informs the subscriber of when items have been reordered
        /// </summary>
        public event EventHandler<ItemMovedEventArgs> ItemMoved;
        /// <summary>
        /// This event informs the subscriber of selection changes
        /// </summary>
        public event EventHandler SelectionChanged;

        #endregion

        #region Private

        /// <summary>
        /// The list is the source for the rows, and its ListChanged event is hooked in the
        /// constructor. Only ItemAdded and Reset change the rows.
        /// </summary>
        BindingList<AComponent> oSourceComponents = new BindingList<AComponent>();
        bool bAllowMultiSelect = false;
        /// <summary>
        /// True while oNewControl_SelectedStateChanged is changing rows itself; it is exposed
        /// through SelectionChanging.
        /// </summary>
        bool bSelectionChanging;

        #endregion

        #region Constructor

        /// <summary>
        /// Standard constructor, intialize the component control
        /// </summary>
        public ComponentListControl()
        {
            InitializeComponent();

            oSourceComponents.ListChanged += new ListChangedEventHandler(oSourceComponents_ListChanged);
        }

        #endregion

        #region Public

        /// <summary>
        /// Returns the live list rather than a copy; callers edit it directly, and rows follow
        /// through oSourceComponents_ListChanged.
        /// </summary>
        public BindingList<AComponent> SourceComponents
        {
            get
            {
                return oSourceComponents;
            }
        }

        public bool AllowMultiSelect
        {
            get
            {
                return bAllowMultiSelect;
            }
            set
            {
                // The event fires only on an actual change. The new mode is applied at the next
                // selection change and does not alter the current selection.
                if (bAllowMultiSelect != value)
                {
                    bAllowMultiSelect = value;
                    OnAllowMultiSelectChanged();
                }
            }
        }

        public AComponent[] GetSelectedComponents()
        {
            List<AComponent> lstReturn = new List<AComponent>();

            // Rows are visited in panel order, which is newest first because each new row is moved
            // to index 0. For example, if A, then B, then C are added and all are selected, the
            // result is C, B, A.
            foreach (ComponentControl oControl in pnlComponentControls.Controls)
            {
                if (oControl.Selected)
                {
                    lstReturn.Add(oControl.SourceComponent);
                }
            }

            return lstReturn.ToArray();
        }

        /// <summary>
        /// Each row raises SelectedStateChanged as it is cleared; oNewControl_SelectedStateChanged
        /// skips these while SelectionChanging is true.
        /// </summary>
        public void ClearSelection()
        {
            foreach (ComponentControl oControl in pnlComponentControls.Controls)
            {
                oControl.Selected = false;
            }

        }

        public bool SelectionChanging
        {
            get
            {
                return bSelectionChanging;
            }
        }

        /// <summary>
        /// Compares each row's source with ==, so every row holding the component is set, and each
        /// assignment goes through the normal selection handler.
        /// </summary>
        public void SetComponentSelection(AComponent SourceComponent, bool Selected)
        {
            foreach (ComponentControl oControl in pnlComponentControls.Controls)
            {
                if(oControl.SourceComponent == SourceComponent)
                {
                    oControl.Selected = Selected;
                }
            }

        }

        public void AddItems(AComponent[] SourceItems)
        {
            // Layout is suspended so the docked rows are arranged once after all additions instead
            // of after each one.
            pnlComponentControls.SuspendLayout();

                foreach (AComponent oComponent in SourceItems)
                {
                    SourceComponents.Add(oComponent);
                }

            pnlComponentControls.ResumeLayout(true);
        }

        #endregion

        #region Protected

        protected virtual void OnAllowMultiSelectChanged()
        {
            if (AllowMultiSelectChanged != null)
            {
                AllowMultiSelectChanged(this, new EventArgs());
            }
        }

        protected virtual void OnItemMoved(AComponent MovedItem, int OldIndex, int NewIndex)
        {
            if (ItemMoved != null)
            {
                ItemMoved(this, new ItemMovedEventArgs(MovedItem, OldIndex, NewIndex));
            }
        }

        protected virtual void OnSelectionChanged()
        {
            if (SelectionChanged != null)
            {
                SelectionChanged(this, new EventArgs());
            }
        }
        #endregion

        #region Event Handlers

        private void oSourceComponents_ListChanged(object sender, ListChangedEventArgs e)
        {
            switch (e.ListChangedType)
            {
                // Builds a row for the item at e.NewIndex and subscribes to its selection changes;
                // setting SourceComponent fills in the row's ID label.
                case (ListChangedType.ItemAdded):
                    {
                        ComponentControl oNewControl = new ComponentControl();

                        oNewControl.Dock = DockStyle.Top;
                        oNewControl.BorderStyle = BorderStyle.FixedSingle;
                        oNewControl.SourceComponent = oSourceComponents[e.NewIndex];

                        oNewControl.SelectedStateChanged += new ComponentControl.SelectedStateChangedHandler(oNewControl_SelectedStateChanged);

                        pnlComponentControls.Controls.Add(oNewControl);

                        // Controls.Add puts the new row last, and WinForms docks the highest index
                        // first, which would place it on top. Moving it to index 0 docks it last,
                        // below the existing rows, so appended items appear in list order.
                        pnlComponentControls.Controls.SetChildIndex(pnlComponentControls.Controls[pnlComponentControls.Controls.Count - 1], 0);

                        break;
                    }
                // BindingList.Clear raises Reset, which removes every row; other change types
                // leave the rows as they are.
                case (ListChangedType.Reset):
                    {
                        pnlComponentControls.Controls.Clear();
                        break;
                    }
            }
        }

        /// <summary>
        /// Entered once for a change started outside. The flag makes the nested events raised by
        /// ClearSelection and by reselecting the sender return at once, which prevents endless
        /// recursion. SelectionChanged fires after the flag is reset.
        /// </summary>
        private void oNewControl_SelectedStateChanged(object sender, EventArgs e)
        {
            if (!SelectionChanging)
            {
                bSelectionChanging = true;
                if (!AllowMultiSelect)
                {
                    ClearSelection();
                    ((ComponentControl)sender).Selected = true;
                }
                bSelectionChanging = false;
                OnSelectionChanged();
            }
        }

        /// <summary>
        /// Converts the drop point from screen to panel coordinates, finds the row under it and
        /// reports both indexes. For example, dropping the row at index 3 onto the row at index 1
        /// raises ItemMoved with 3 and 1. A drop on empty panel space finds no row and does
        /// nothing.
        /// </summary>
        private void pnlComponentControls_DragDrop(object sender, DragEventArgs e)
        {
            ComponentControl oSourceControl = (ComponentControl)e.Data.GetData(typeof(ComponentControl));
            Point oPoint = pnlComponentControls.PointToClient(new Point(e.X, e.Y));

            ComponentControl oDestControl = (ComponentControl)pnlComponentControls.GetChildAtPoint(oPoint);

            if (oDestControl != null)
            {

                // A destination row whose component is no longer in the list gives -1, and no
                // event is raised.
                int iDestIndex = oSourceComponents.IndexOf(oDestControl.SourceComponent);

                if (iDestIndex >= 0)
                {
                    // A row dragged in from another list is not in this list, so its old index
                    // arrives as -1.
                    OnItemMoved(oSourceControl.SourceComponent,
                        oSourceComponents.IndexOf(oSourceControl.SourceComponent), iDestIndex);


                }

            }

        }

        private void pnlComponentControls_DragEnter(object sender, DragEventArgs e)
        {
            // Only drags carrying a ComponentControl, as started by a row's handle, are accepted,
            // and only as a move.
            if (e.Data.GetDataPresent(typeof(ComponentControl)))
            {
                e.Effect = DragDropEffects.Move;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        #endregion
    }

    /// <summary>
    /// Read-only values passed with ItemMoved; the indexes refer to positions in SourceComponents
    /// at the time of the drop.
    /// </summary>
    public class ItemMovedEventArgs : EventArgs
    {
        #region Private

        AComponent oMovedItem = null;
        int iOldIndex = -1;
        int iNewIndex = -1;

        #endregion

        public ItemMovedEventArgs(AComponent NewMovedItem, int NewOldIndex, int NewNewIndex)
        {
            oMovedItem = NewMovedItem;
            iOldIndex = NewOldIndex;
            iNewIndex = NewNewIndex;
        }

        public AComponent MovedItem
        {
            get
            {
                return oMovedItem;
            }
        }

        public int OldIndex
        {
            get
            {
                return iOldIndex;
            }
        }

        public int NewIndex
        {
            get
            {
                return iNewIndex;
            }
        }
    }
}
