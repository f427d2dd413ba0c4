// The manufacturing routing status of a line; 0 is a line not yet routed.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum RoutingStatus
    {
        TOOL = 1
    }
}
