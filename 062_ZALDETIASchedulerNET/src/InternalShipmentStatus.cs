// InternalShipmentStatus (used by Shipment and the shipping screens): where a shipment between the company's own
// branches stands; NotInternal for a shipment to a customer.
namespace ZALDETIA.SchedulerNET
{
    public enum InternalShipmentStatus
    {
        UNDEFINE = -1,
        NotInternal = 0,
        NewInternal,
        NotShipped,
        InTransit,
        Received
    }
}
