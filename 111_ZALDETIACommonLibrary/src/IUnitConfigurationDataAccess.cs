// Where a line item master's unit configuration is loaded from: the local, remote and remoted data access classes
// beside this file implement it, and clsLineItemMaster calls it.
namespace ZALDETIA.CommonLibrary
{
    public interface IUnitConfigurationDataAccess
    {
        byte[] UnitConfigurationNative(Quotation.clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines);
    }
}
