/*
 * Mirrors SourceModelConnectionDetails in a list box, change by change. The ListChanged handler
 * inserts, removes or rebuilds items at the same indexes, so both keep the same order. Each row's
 * text is built in the Format handler from both sides' child ID and point ID. GetSelectedItems
 * returns the selected connections.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.TELDATORCore.Elements.Model;

namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    /// <summary>
    /// Lists a complex model's model to model connections (written from ComplexModelControl, its only caller).
    /// </summary>
    public class ModelToModelItemListControl : UserControl
    {
        private BindingList<ModelToModelDetail> oSourceModelConnectionDetails = new BindingList<ModelToModelDetail>();
        private ListBox lbDetails;

        public ModelToModelItemListControl()
        {
            lbDetails = new ListBox();
            lbDetails.Dock = DockStyle.Fill;
            lbDetails.IntegralHeight = false;
            // FormattingEnabled is what makes the list box raise Format, which supplies each row's
            // text.
            lbDetails.FormattingEnabled = true;
            lbDetails.Format += new ListControlConvertEventHandler(lbDetails_Format);
            Controls.Add(lbDetails);

            oSourceModelConnectionDetails.ListChanged += new ListChangedEventHandler(oSourceModelConnectionDetails_ListChanged);
        }

        public BindingList<ModelToModelDetail> SourceModelConnectionDetails
        {
            get { return oSourceModelConnectionDetails; }
        }

        public bool AllowMultiSelect
        {
            get { return lbDetails.SelectionMode == SelectionMode.MultiExtended; }
            set { lbDetails.SelectionMode = value ? SelectionMode.MultiExtended : SelectionMode.One; }
        }

        public ModelToModelDetail[] GetSelectedItems()
        {
            List<ModelToModelDetail> lstItems = new List<ModelToModelDetail>();
            foreach (ModelToModelDetail oDetail in lbDetails.SelectedItems)
                lstItems.Add(oDetail);
            return lstItems.ToArray();
        }

        private void oSourceModelConnectionDetails_ListChanged(object sender, ListChangedEventArgs e)
        {
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    // NewIndex is the added item's position in the binding list, so the item lands
                    // at the same position in the list box.
                    lbDetails.Items.Insert(e.NewIndex, oSourceModelConnectionDetails[e.NewIndex]);
                    break;
                case ListChangedType.ItemDeleted:
                    // For a deletion, NewIndex is the removed item's former index, and the item is
                    // already gone from the binding list, so only the index is used.
                    lbDetails.Items.RemoveAt(e.NewIndex);
                    break;
                // BindingList raises Reset on Clear, so the list box is rebuilt from scratch.
                // Other change types, such as ItemChanged, leave the list box as it is.
                case ListChangedType.Reset:
                    lbDetails.Items.Clear();
                    foreach (ModelToModelDetail oDetail in oSourceModelConnectionDetails)
                        lbDetails.Items.Add(oDetail);
                    break;
            }
        }

        private static string Describe(ComplexModelChildModelDetail Model, ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint Point)
        {
            // A child C1 with point P2 gives "C1.P2"; a missing part shows as "?", as in "C1.?".
            return (Model != null ? Model.ChildID : "?") + "." + (Point != null ? Point.ID : "?");
        }

        private void lbDetails_Format(object sender, ListControlConvertEventArgs e)
        {
            ModelToModelDetail oDetail = e.ListItem as ModelToModelDetail;
            if (oDetail != null)
                e.Value = Describe(oDetail.ModelA, oDetail.ModelAConnectionPoint) + " - " + Describe(oDetail.ModelB, oDetail.ModelBConnectionPoint);
        }
    }
}
