// The inventory manager's item master and item location choices that the maintenance grids list and store (tinyint
// columns of ItemMasters and ItemLocations).
// ManufacturedType's numbers are those 199's item search reads (0 MTS, 1 MTO, -1 neither).
namespace ZALDETIA.InventoryManager
{
    public enum ItemTypes : byte { Hardware, Glass, Extrusion, Miscellaneous }

    public enum InventoryMethods : byte { Batch, Lot, Serial }

    public enum OverheadMethod : byte { PercentageOfMaterial, FixedAmount }

    public enum LotStockDepletionType : byte { FIFO, LIFO }

    public enum ManufacturedType { None = -1, MTS = 0, MTO = 1 }

    /// <summary>How a location's stock is requested: not at all, by kanban, or by transfer from a source location.</summary>
    public enum InventoryRequestMethods : byte { None, KanBan, InternalTransfer }

    public enum InventoryRequestTrigger : byte { None, Manual, Automatic }
}
