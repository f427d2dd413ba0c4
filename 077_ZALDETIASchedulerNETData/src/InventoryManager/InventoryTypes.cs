// The inventory manager's data objects, used by 199's item search, label printing and internal requisitions and 122's
// part converter. Their fields are the ItemMasters/ItemLocations/ItemGroups/VendorPartLocations/Branches columns
// those callers and 155's maintenance queries name. BaseDataAccess fills them.
using System;
using System.Collections.Generic;
using ZALDETIA.SchedulerNET;

namespace ZALDETIA.InventoryManager
{
    /// <summary>How an item's cost is figured (ItemMasters.CostMethod, a tinyint).</summary>
    public enum CostMethods
    {
        Standard,
        WeightedAverage,
        LastCost,
        FIFO,
        LIFO
    }

    /// <summary>One item master (an ItemMasters row) with its locations, vendor parts and units of measure.</summary>
    public class InventoryItem : ICloneable
    {
        public int ItemID;
        public string Code = string.Empty;
        public string Description = string.Empty;
        public string ItemMasterDescription = string.Empty;
        public string PurchaseDescription1 = string.Empty;
        public string PurchaseDescription2 = string.Empty;
        public int GroupID;
        public string GroupName = string.Empty;
        public string Category = string.Empty;
        public int ItemType;
        public string BinLocation = string.Empty;
        public double Cost;
        public CostMethods CostMethod;
        public bool Resell;
        public double ResellPrice;
        public int ResellLeadTime;
        public bool AllowDecimalInResellQty;
        public bool Manufactured;
        public bool Purchase;
        public bool SpecialOrder;
        public int InventoryMethod;
        public bool Perpetual;
        public bool HasOwner;
        public string OwnerName = string.Empty;
        public string MultilevelBOM = string.Empty;
        public double PurchaseLeadTime;
        public string UnitOfStock = string.Empty;
        public string UnitOfResell = string.Empty;
        public double RUOMConversionFactor = 1;
        public string UnitOfPurchase = string.Empty;
        public double PUOMConversionFactor = 1;
        public double WasteFactor;
        public double Weight;
        public double Length;
        public double Volume;
        public string ExtraField1 = string.Empty;
        public string ExtraField2 = string.Empty;
        public string Planner = string.Empty;
        public string Class = string.Empty;
        public bool Taxable;
        public double OnHandQuantity;
        public double OrderedQuantity;
        public double QtyBelowReorderPoint;
        public DateTime SuggestedOrderDate = DateTime.MinValue;
        public byte LotStockDepletionType;
        public DateTime ObsoleteDate = DateTime.MinValue;
        public int ReplacementItemMasterID;
        public DateTime CostingCutoffDate = DateTime.MinValue;
        public decimal CostingNoLotTemporaryCost = decimal.MinValue;
        public List<ItemLocation> ItemLocations = new List<ItemLocation>();
        public List<VendorPart> VendorParts = new List<VendorPart>();
        /// <summary>Conversion factors by unit name; an internal requisition scales its quantity by the first.</summary>
        public Dictionary<string, double> UnitsOfMeasure = new Dictionary<string, double>();

        /// <summary>A copy whose lists can change without touching this item.</summary>
        public object Clone()
        {
            InventoryItem copy = (InventoryItem)MemberwiseClone();
            copy.ItemLocations = ItemLocations.ConvertAll(l => (ItemLocation)l.Clone());
            copy.VendorParts = new List<VendorPart>(VendorParts);
            copy.UnitsOfMeasure = new Dictionary<string, double>(UnitsOfMeasure);
            return copy;
        }

        public override string ToString()
        {
            return Code;
        }
    }

    /// <summary>An item's stock at one branch (an ItemLocations row).</summary>
    public class ItemLocation : ICloneable
    {
        public int ItemMasterID;
        public int BranchID;
        public string Branch = string.Empty;
        public string ParentBranch = string.Empty;
        public double QuantityOnHand;
        public double AvailableQuantity;
        public double CommittedQuantity;
        public double WIPQuantity;
        public double QuantityOnOrdered;
        public double ScrapQuantity;
        public string BinLocation = string.Empty;
        public string GLAccountNumber = string.Empty;
        public double FixedReorderQuantity;
        public double MinimumReorderQuantity;
        public double ReorderPoint;
        public double UsagePerWeek;
        public bool DefaultLocation;

        public object Clone()
        {
            return MemberwiseClone();
        }
    }

    /// <summary>One vendor's part number and cost for an item (a VendorPartLocations row).</summary>
    public class VendorPart
    {
        public int VendorID;
        public string VendorName = string.Empty;
        public string VendorPartNumber = string.Empty;
        public string VendorPartDescription = string.Empty;
        public double Cost;
    }

    /// <summary>A bin or shelf inside a branch.</summary>
    public class SubLocation
    {
        public int ID { get; set; }
        public int LocationID { get; set; }
        public string Name { get; set; } = string.Empty;
        public string Code { get; set; } = string.Empty;

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>A sub location holding an item, with the quantity there and its backflush order.</summary>
    public class SubLocationForItem : SubLocation
    {
        public double Quantity { get; set; }
        public int BackflushOrder { get; set; }
        public int BackflushPriority { get; set; }
        public bool IsDeleted { get; set; }
    }

    /// <summary>An item group (ItemGroups).</summary>
    public class InventoryItemGroup
    {
        public int GroupID { get; set; }
        public string Name { get; set; } = string.Empty;

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>An item type; the search's type list binds to ID and Name.</summary>
    public class InventoryItemType
    {
        public int ID { get; set; }
        public string Name { get; set; } = string.Empty;

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>The branches (inventory locations) a search offers.</summary>
    public class BranchList : List<Branch>
    {
    }
}

namespace ZALDETIA.SchedulerNET.Containers
{
    /// <summary>A container of items kept at a branch (Containers; its items in ContainersToItems).</summary>
    public class Container
    {
        public int ContainerID { get; set; }
        public string ContainerCode { get; set; } = string.Empty;
        public int LocationID { get; set; }

        public override string ToString()
        {
            return ContainerCode;
        }
    }
}

namespace ZALDETIA.InventoryManager
{
    /// <summary>The kind of document an inventory transaction belongs to (InventoryTransactions.DocumentType).</summary>
    public enum InventoryTransactionDocType
    {
        Adjustment,
        PurchaseOrder,
        ProductionOrder,
        Transfer,
        Shipment,
        idtPartConversion
    }

    /// <summary>Where an inventory transaction comes from (InventoryTransactions.TransactionSource).</summary>
    public enum TransactionSources
    {
        InventoryManager,
        InternalRequisition
    }
}
