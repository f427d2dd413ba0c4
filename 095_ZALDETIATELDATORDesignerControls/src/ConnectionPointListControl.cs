/*
 * Mirrors a BindingList of connection points into a ListBox that shows each point's ID, and passes
 * the box's selection changes on as SelectionChanged. Callers change the contents through
 * SourcePoints or AddItems rather than the ListBox. The ListChanged handler then keeps each box
 * item at the same index as in the list. Selection is read and set by object, looked up by its
 * place in the box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.ConnectionPoint;

namespace ZALDETIA.TELDATORDesigner.Controls
{
    /// <summary>
    /// Lists a model's anchor or connection points by ID (written from ModelControl, its only caller).
    /// </summary>
    public class ConnectionPointListControl : UserControl
    {
        /// <summary>
        /// Created once and never replaced, so the ListChanged subscription made in the constructor
        /// holds for the life of the control.
        /// </summary>
        private BindingList<AConnectionPoint> oSourcePoints = new BindingList<AConnectionPoint>();
        private ListBox lbPoints;

        public event EventHandler SelectionChanged;

        public ConnectionPointListControl()
        {
            lbPoints = new ListBox();
            lbPoints.Dock = DockStyle.Fill;
            lbPoints.DisplayMember = "ID";
            // Lets the box fill its docked area exactly instead of shrinking to a whole number of
            // rows.
            lbPoints.IntegralHeight = false;
            lbPoints.SelectedIndexChanged += new EventHandler(lbPoints_SelectedIndexChanged);
            Controls.Add(lbPoints);

            oSourcePoints.ListChanged += new ListChangedEventHandler(oSourcePoints_ListChanged);
        }

        public BindingList<AConnectionPoint> SourcePoints
        {
            get { return oSourcePoints; }
        }

        public bool AllowMultiSelect
        {
            get { return lbPoints.SelectionMode == SelectionMode.MultiExtended; }
            set { lbPoints.SelectionMode = value ? SelectionMode.MultiExtended : SelectionMode.One; }
        }

        /// <summary>
        /// Each Add appends and raises ItemAdded, so the box gains the items one at a time at its
        /// end.
        /// </summary>
        public void AddItems(AConnectionPoint[] SourceItems)
        {
            foreach (AConnectionPoint oPoint in SourceItems)
                oSourcePoints.Add(oPoint);
        }

        public AConnectionPoint[] GetSelectedPoints()
        {
            List<AConnectionPoint> lstPoints = new List<AConnectionPoint>();
            foreach (AConnectionPoint oPoint in lbPoints.SelectedItems)
                lstPoints.Add(oPoint);
            return lstPoints.ToArray();
        }

        public void ClearSelection()
        {
            lbPoints.ClearSelected();
        }

        /// <summary>
        /// A point that is not in the box gives -1 and is ignored. In single-selection mode,
        /// selecting one item drops the previous selection.
        /// </summary>
        public void SetSelection(AConnectionPoint SourcePoint, bool Selected)
        {
            int iIndex = lbPoints.Items.IndexOf(SourcePoint);
            if (iIndex >= 0)
                lbPoints.SetSelected(iIndex, Selected);
        }

        private void oSourcePoints_ListChanged(object sender, ListChangedEventArgs e)
        {
            // For ItemDeleted, NewIndex is the index the removed item had, so removing at it keeps
            // the box aligned. Reassigning the same object on ItemChanged makes the box redraw its
            // text, for example after an ID edit. Moves and other change types are ignored.
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    lbPoints.Items.Insert(e.NewIndex, oSourcePoints[e.NewIndex]);
                    break;
                case ListChangedType.ItemDeleted:
                    lbPoints.Items.RemoveAt(e.NewIndex);
                    break;
                case ListChangedType.ItemChanged:
                    lbPoints.Items[e.NewIndex] = oSourcePoints[e.NewIndex];
                    break;
                case ListChangedType.Reset:
                    lbPoints.Items.Clear();
                    foreach (AConnectionPoint oPoint in oSourcePoints)
                        lbPoints.Items.Add(oPoint);
                    break;
            }
        }

        /// <summary>
        /// Also fires when SetSelection or ClearSelection change the selection, not only on user
        /// clicks.
        /// </summary>
        private void lbPoints_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (SelectionChanged != null)
                SelectionChanged(this, new EventArgs());
        }
    }
}
