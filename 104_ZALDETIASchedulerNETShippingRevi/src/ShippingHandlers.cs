// The shipping screens' change handlers and the status of a work order group's move, an item's manufactured type (used by
// BaseShippingControl and MainShippingControl).
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public delegate void OnChangeViewHandler();
    /// <summary>Each returns true when the change was made, so the caller searches again.</summary>
    public delegate bool OnChangeStatusHandler(WorkOrderList WorkOrders);
    public delegate bool OnChangeShipDateHandler(WorkOrderList WorkOrders, bool ActualShipdate);
    public delegate bool OnChangeCompletionEventHandler(WorkOrderList WorkOrders);
    public delegate bool OnChangeLoadDateEventHandler(WorkOrderList WorkOrders);

    /// <summary>A work order group list's StatusMove: 1 when its groups were taken off their shipment.</summary>
    public enum ShippingWOGStatus
    {
        Unassigned = 1
    }

    /// <summary>How an item is made: to stock (0) or to order (1), as the item masters store it.</summary>
    public enum ManufacturedType
    {
        MTS = 0,
        MTO = 1
    }
}
