/*
 * Declares the contract between a host and a PO line item control. The host pushes data in through
 * the write-only Quote, Initialize and the line item master methods. The control reports
 * selections, edits, quantity changes, deletions, drags and dirty state back through the events,
 * typed by the delegates declared here.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace DorroTo.LineItemControl
{
    public delegate void OnUpdateLineItemMasterHandler(Guid lineItemMasterID, Guid lineItemID);

    public delegate void OnSelectLineItemMasterHandler(Guid lineItemMasterID);

    /// <summary>
    /// Carries both the quote quantity and the PO quantity, so a handler can compare the two values
    /// for one line item master.
    /// </summary>
    public delegate void OnPOQtyChanged(clsQuotation Quote, clsLineItemMaster LineItemMaster, float QuoteQty, float POQty, ConfiguratorTypes LIConfigType);

    public delegate void OnQuoteSetDirtyHandler(bool bHeavy);

    public delegate void OnRefreshLineItemMasters();

    public delegate void OnDeleteLineItemMasterHandler(clsQuotation Quote, clsLineItemMaster LineItemMaster);
    public delegate void POLineItemEventHandler(object activeLineItemMaster);

    public interface IPOControl
    {
            event OnUpdateLineItemMasterHandler OnUpdateLineItemMaster;
            event OnSelectLineItemMasterHandler OnSelectLineItemMaster;
            event OnDeleteLineItemMasterHandler OnDeleteLineItemMaster;
            event OnPOQtyChanged POQtyChanged;
            event OnQuoteSetDirtyHandler QuoteSetDirty;
            event OnRefreshLineItemMasters RefreshLineItemMasters;
            event POLineItemEventHandler POLineItemDragOut;

            event EventHandler<ReorderFlagCheckedEventArgs> ReorderFlagChecked;

            /// <summary>
            /// Write-only, so callers holding only this interface cannot read the quotation back.
            /// </summary>
            clsQuotation Quote { set; }
            /// <summary>
            /// Selection is exposed as Guid IDs rather than objects.
            /// </summary>
            Guid SelectedLineItemMasterID { get; }
            Guid SelectedLineItemID { get; }
            int ScrollingRowIndex { get; set; }
            int RowCount { get; }

            void Initialize(bool limitedFieldEditing, POLineItemStatusCodeList poLineItemStatusCodeList, 
                            bool showPOViewAdmin, bool allowBACOverride, clsApplicationObject AppObject, 
                            WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, 
                            ZALDETIA.ICustomLineData.ICustomLineData CustomLineItemData);

            void ClearAllItems();
            void AddLineItemMaster(clsLineItemMaster lim);
            void AfterLoadLineItemMasters();
            void QuantityChanged(Guid lineItemMasterID);
            void ResetLineItem(Guid lineItemID);
            void AcquireDirtyData();
            /// <summary>
            /// Meant to be paired with RestoreSelectedCells around work that may disturb the
            /// current cell selection.
            /// </summary>
            void SaveSelectedCells();
            void RestoreSelectedCells();
            void SelectLineItemMaster(clsLineItemMaster lim);
    }

    /// <summary>
    /// All properties have public setters, and the args object is shared by reference, so values a
    /// handler writes (such as UserCancelledForm) remain visible to the code that raised the event.
    /// </summary>
    public class ReorderFlagCheckedEventArgs : EventArgs
    {
        public bool ReadOnly { get; set; }
        public clsLineItemMaster LineItemMaster { get; set; }
        public bool UserCancelledForm { get; set; }
    }
}
