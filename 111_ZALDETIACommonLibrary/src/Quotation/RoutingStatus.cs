// The manufacturing routing status of a line (missing from the first commit); 0 is a line not yet routed.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum RoutingStatus
    {
        TOOL = 1
    }
}
