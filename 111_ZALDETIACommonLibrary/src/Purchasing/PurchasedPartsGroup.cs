/*
 * Holds one purchase-order line group: a list of PurchasedPart records plus the item, vendor,
 * cost, unit-of-measure and grouping data they share. Quantities, status, stock UoM and expected
 * dates are not stored at this level. They are summed or read from the parts in PurchasedParts, or
 * pushed down to every part, so that list must be filled before those members return anything but
 * zero, None, MinValue or empty. NetCost, Quantity and the conversion factors feed
 * LandedCostApplies and DiscountApplies, which test the group against a landed cost's or a vendor
 * discount's filters. GroupingKey builds a text key from the grouping method that
 * PurchaseOrderGroupingMethodToUse picks, and Clone copies the group while either sharing or
 * copying its parts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    /// <summary>
    /// Cost values mix types: BaseCost is a double, while LandedCost, Discount and NetCost are
    /// decimals. The cost math therefore runs the double values through Convert.ToDecimal before
    /// combining them.
    /// </summary>
    public class PurchasedPartsGroup
    {
        private int m_iPurchasedPartsGroupID;
        private int m_iPurchaseOrderID;
        private int m_iItemMasterID;
        private int m_iPartID;
        private int m_iVarianceReasonID;
        private int m_iPartOrder;
        /// <summary>
        /// Cost per purchase unit. NetCost starts from it, and the BaseCost and BaseAndLandedCost
        /// range filters multiply it by Quantity.
        /// </summary>
        private double m_fBaseCost;
        /// <summary>
        /// Stored values set by callers, unlike Quantity and QuantityReceived, which are summed
        /// from the parts each time they are read.
        /// </summary>
        private double m_fQuantityStock;
        private double m_fQuantityStockReceived;
        private bool m_Reintegrate;
        private bool m_UpdateWorkOrderLink;
        private bool m_ToBeDeleted;
        private bool m_IsNew;
        private bool m_ExceedsMaxCost;
        private double m_fWeight;
        private double m_fVolume;
        private int m_iItemGroupID;
        /// <summary>
        /// Discount is one amount for the whole group: NetCost spreads it over Quantity to get a
        /// per-unit effect.
        /// </summary>
        private decimal m_dLandedCost;
        private decimal m_dDiscount;
        private PurchaseOrderType m_eType;

        /// <summary>
        /// Two competing grouping methods. They can only be set from outside;
        /// PurchaseOrderGroupingMethodToUse decides which one counts, and the BOM override wins
        /// unless it is NotSet.
        /// </summary>
        private PurchaseOrderGroupingMethod m_ePurchaseOrderGroupingMethodOnVendorPartLocation;
        private PurchaseOrderGroupingMethod m_ePurchaseOrderGroupingMethodBOMOverride;


        /// <summary>
        /// Both line item IDs start as Guid.Empty, which GroupingKey prints as is when it groups by
        /// line item or line item master.
        /// </summary>
        private Guid m_gLineItemID = Guid.Empty;
        private Guid m_gLineItemMasterID = Guid.Empty;
        private string m_sDescription = string.Empty;
        private string m_sVendorDescription = string.Empty;
        private string m_sPartInstructionDescription = string.Empty;
        private string m_sPartDescription = string.Empty;
        private string m_sPurchaseDescription = string.Empty;
        private string m_sItemMasterDescription = string.Empty;
        private string m_sLineItemDescription = string.Empty;
        private string m_sVarianceComment = string.Empty;
        private string m_sVarianceName = string.Empty;
        private string m_sVarianceDescription = string.Empty;
        private string m_sPartCode = string.Empty;
        private string m_sGLAccountNumber = string.Empty;
        /// <summary>
        /// Both factors default to 1.0. With those defaults PreviousQuantityReceived returns the
        /// plain sum of the parts, and the weight, volume and instruction filters multiply by
        /// Quantity alone.
        /// </summary>
        private double m_fConversionFactor = 1.0d;
        private double m_dPreviousConversionFactor = 1.0d;
        private string m_sPurchaseUoM = string.Empty;
        private string m_sPreviousPurchaseUoM = string.Empty;
        private string m_sStockUoM = string.Empty;
        private string m_sVendorPartNumber = string.Empty;
        private string m_sWorkOrderNumber = string.Empty;
        private string m_sSalesOrderNumber = string.Empty;
        /// <summary>
        /// Dates start at DateTime.MinValue instead of being nullable.
        /// </summary>
        private DateTime m_dtDateRequested = DateTime.MinValue;
        private DateTime m_dtPromisedDate = DateTime.MinValue;
        private string m_sComment = string.Empty;
        private double m_fDefaultPurchaseConversionFactor = 1.0d;
        private string m_sCategory = string.Empty;
        private string m_sClass = string.Empty;
        private string m_sGroup = string.Empty;
        private string m_sExtraField1 = string.Empty;
        private string m_sExtraField2 = string.Empty;
        private string m_sVendorPartExtraField1 = string.Empty;
        private string m_sVendorPartExtraField2 = string.Empty;
        /// <summary>
        /// Starts as an empty list, so the aggregate getters on a new group return zero, None,
        /// MinValue or an empty string rather than throwing.
        /// </summary>
        private List<PurchasedPart> m_alPurchasedParts = new List<PurchasedPart>();
        /// <summary>
        /// Part instruction values are keyed by instruction name. The PartInstruction range filters
        /// look one up by the landed cost's or discount's PartInstructionForRateType and parse it
        /// as a decimal.
        /// </summary>
        private Dictionary<string, string> m_dcPartInstructionValues = new Dictionary<string, string>();

        private string m_sLineItemMasterNumber = string.Empty;

        // All other fields are Public Properties ...

        #region Constructor

        public PurchasedPartsGroup()
        {
            m_iPurchaseOrderID = 0;
            m_iItemMasterID = 0;
            m_iVarianceReasonID = 0;
            m_iItemGroupID = 0;
            m_iPartID = 0;
            // Rack and Slot are auto-properties that would otherwise start as null. Setting them
            // here makes them start empty like the other string fields.
            Rack = string.Empty;
            Slot = string.Empty;
        }
        #endregion

        #region Clone()

        /// <summary>
        /// Shallow on the parts: the copy gets a new list holding the same PurchasedPart objects.
        /// </summary>
        public object Clone()
        {
            return Clone(false);
        }

        /// <summary>
        /// Copies the group's settable values one by one into a new instance. When
        /// clonePurchasedParts is true, each part is cloned through its own Clone; otherwise the
        /// part objects are shared between source and copy.
        /// </summary>
        public object Clone(bool clonePurchasedParts)
        {
            var _ppg = new PurchasedPartsGroup();
            _ppg.Category = Category;
            _ppg.Class = Class;
            _ppg.Comment = Comment;
            _ppg.ConversionFactor = ConversionFactor;
            _ppg.BaseCost = BaseCost;
            _ppg.DateRequested = DateRequested;
            _ppg.Description = Description;
            _ppg.GLAccountNumber = GLAccountNumber;
            _ppg.Group = Group;
            _ppg.IsNew = IsNew;
            _ppg.ItemMasterDescription = ItemMasterDescription;
            _ppg.ItemMasterID = ItemMasterID;
            _ppg.LineItemDescription = LineItemDescription;
            _ppg.LineItemID = LineItemID;
            _ppg.LineItemMasterID = LineItemMasterID;
            _ppg.PartCode = PartCode;
            _ppg.PartDescription = PartDescription;
            _ppg.PartID = PartID;
            _ppg.PartInstructionDescription = PartInstructionDescription;
            _ppg.PartOrder = PartOrder;
            _ppg.PromisedDate = PromisedDate;
            _ppg.PurchaseDescription = PurchaseDescription;
            // A new list is always built, so adding or removing parts in the clone never changes
            // the source's list. In the shared case, edits to a part object still show in both
            // groups.
            List<PurchasedPart> pps = new List<PurchasedPart>();
            foreach (PurchasedPart pp in PurchasedParts)
            {
                if (clonePurchasedParts)
                    pps.Add((PurchasedPart)pp.Clone());
                else
                    pps.Add(pp);
            }
            _ppg.PurchasedParts = pps;
            _ppg.PurchasedPartsGroupID = PurchasedPartsGroupID;
            _ppg.PurchaseOrderID = PurchaseOrderID;
            _ppg.PurchaseUoM = PurchaseUoM;
            _ppg.Reintegrate = Reintegrate;
            _ppg.SalesOrderNumber = SalesOrderNumber;
            _ppg.ToBeDeleted = ToBeDeleted;
            _ppg.UpdateWorkOrderLink = UpdateWorkOrderLink;
            _ppg.VarianceComment = VarianceComment;
            _ppg.VarianceDescription = VarianceDescription;
            _ppg.VarianceName = VarianceName;
            _ppg.VarianceReasonID = VarianceReasonID;
            _ppg.VendorDescription = VendorDescription;
            _ppg.VendorPartNumber = VendorPartNumber;
            _ppg.Volume = Volume;
            _ppg.Weight = Weight;
            _ppg.WorkOrderNumber = WorkOrderNumber;
            _ppg.ExceedsMaxCost = ExceedsMaxCost;
            // A new dictionary is filled entry by entry, so later edits to either group's
            // instructions stay separate. It uses the default string comparer, not the source
            // dictionary's comparer.
            _ppg.PartInstructions = new Dictionary<string, string>();
            foreach (string key in PartInstructions.Keys)
                _ppg.PartInstructions.Add(key, PartInstructions[key]);
            _ppg.ItemGroupID = ItemGroupID;
            _ppg.Rack = Rack;
            _ppg.Slot = Slot;
            _ppg.StockUoM = StockUoM;
            _ppg.PreviousPurchaseUoM = PreviousPurchaseUoM;
            _ppg.PreviousConversionFactor = PreviousConversionFactor;
            _ppg.LandedCost = LandedCost;
            _ppg.Discount = Discount;
            _ppg.Type = Type;
            // These go through the private fields because the two grouping-method properties are
            // write-only.
            _ppg.PurchaseOrderGroupingMethodBOMOverride = this.m_ePurchaseOrderGroupingMethodBOMOverride;
            _ppg.PurchaseOrderGroupingMethodOnVendorPartLocation = this.m_ePurchaseOrderGroupingMethodOnVendorPartLocation;
            _ppg.LineItemMasterLineNumber = LineItemMasterLineNumber;
            _ppg.ItemMasterExtraField1 = ItemMasterExtraField1;
            _ppg.ItemMasterExtraField2 = ItemMasterExtraField2;
            return _ppg;
        }

        #endregion

        #region Properties

        public int PurchasedPartsGroupID
        {
            get { return m_iPurchasedPartsGroupID; }
            set { m_iPurchasedPartsGroupID = value; }
        }

        public int PurchaseOrderID
        {
            get { return m_iPurchaseOrderID; }
            set { m_iPurchaseOrderID = value; }
        }

        /// <summary>
        /// The setter swaps the whole list reference. Quantity, Status, StockUoM, ExpectedDate and
        /// the other aggregates then read from whatever list was assigned.
        /// </summary>
        public List<PurchasedPart> PurchasedParts
        {
            get { return m_alPurchasedParts; }         
            set { m_alPurchasedParts = value; }
        }

        public int ItemMasterID
        {
            get { return m_iItemMasterID; }
            set { m_iItemMasterID = value; }
        }

        public int PartID
        {
            get { return m_iPartID; }
            set { m_iPartID = value; }
        }

        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
        }

        public Guid LineItemMasterID
        {
            get { return m_gLineItemMasterID; }
            set { m_gLineItemMasterID = value; }
        }

        public string PartCode
        {
            get { return m_sPartCode; }
            set { m_sPartCode = value; }
        }

        public string PartDescription
        {
            get { return m_sPartDescription; }
            set { m_sPartDescription = value; }
        }

        public string ItemMasterDescription
        {
            get { return m_sItemMasterDescription; }
            set { m_sItemMasterDescription = value; }
        }

        public string VendorDescription
        {
            get { return m_sVendorDescription; }
            set { m_sVendorDescription = value; }
        }

        public string PartInstructionDescription
        {
            get { return m_sPartInstructionDescription; }
            set { m_sPartInstructionDescription = value; }
        }

        public string PurchaseDescription
        {
            get { return m_sPurchaseDescription; }
            set { m_sPurchaseDescription = value; }
        }

        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        public string LineItemDescription
        {
            get { return m_sLineItemDescription; }
            set { m_sLineItemDescription = value; }
        }

        public string GLAccountNumber
        {
            get { return m_sGLAccountNumber; }
            set { m_sGLAccountNumber = value; }
        }

        public int VarianceReasonID
        {
            get { return m_iVarianceReasonID; }
            set { m_iVarianceReasonID = value; }
        }

        public string VarianceName
        {
            get { return m_sVarianceName; }
            set { m_sVarianceName = value; }
        }

        public string VarianceDescription
        {
            get { return m_sVarianceDescription; }
            set { m_sVarianceDescription = value; }
        }

        public string VarianceComment
        {
            get { return m_sVarianceComment; }
            set { m_sVarianceComment = value; }
        }
        
        public int PartOrder
        {
            get { return m_iPartOrder; }
            set { m_iPartOrder = value; }
        }

        public DateTime DateRequested
        {
            get { return m_dtDateRequested; }
            set { m_dtDateRequested = value; }
        }

        public DateTime PromisedDate
        {
            get { return m_dtPromisedDate; }
            set { m_dtPromisedDate = value; }
        }

        public string WorkOrderNumber
        {
            get { return m_sWorkOrderNumber; }
            set { m_sWorkOrderNumber = value; }
        }

        public string SalesOrderNumber
        {
            get { return m_sSalesOrderNumber; }
            set { m_sSalesOrderNumber = value; }
        }

        public string VendorPartNumber
        {
            get { return m_sVendorPartNumber; }
            set { m_sVendorPartNumber = value; }
        }

        public double ConversionFactor
        {
            get { return m_fConversionFactor; }
            set { m_fConversionFactor = value; }
        }

        public double DefaultPurchaseConversionFactor
        {
            get { return m_fDefaultPurchaseConversionFactor; }
            set { m_fDefaultPurchaseConversionFactor = value; }
        }

        public double BaseCost
        {
            get { return m_fBaseCost; }
            set { m_fBaseCost = value; }
        }

        public string PurchaseUoM
        {
            get { return m_sPurchaseUoM; }
            set { m_sPurchaseUoM = value; }
        }

        public PurchaseOrderType Type
        {
            get { return m_eType; }
            set { m_eType = value; }
        }

        /// <summary>
        /// Read from the first part only; returns empty when there are no parts. Setting it stamps
        /// the value on every part, so on an empty group the assignment has no effect.
        /// </summary>
        public string StockUoM
        {
            get
            {
                if (m_alPurchasedParts.Count > 0)
                    return m_alPurchasedParts[0].StockUoM;
                else
                    return string.Empty;
            }
            set
            {
                foreach (PurchasedPart pp in m_alPurchasedParts)
                    pp.StockUoM = value;
            }
        }

        /// <summary>
        /// Total purchase units ordered in the group
        /// </summary>
        public double Quantity
        {
            // Sum of each part's Quantity in purchase units; 0.0 for an empty group. NetCost, the
            // cost and size filters, and UpdateCanceledStatus all build on this sum.
            get
            {
                double _fQuantity = 0.0;
                if (m_alPurchasedParts.Count > 0)
                {
                    foreach (PurchasedPart pp in m_alPurchasedParts)
                        _fQuantity += pp.Quantity;
                }
                return _fQuantity;
            }
        }

        public double? QuantityOriginal { get; set; }
        public double? QuantityValidated { get; set; }

        /// <summary>
        /// Total units ordered in the group in terms of a stocking unit of measure so it can be validate against the inventory transaction quantity
        /// </summary>
        public double QuantityStock
        {
            get { return m_fQuantityStock; }
            set { m_fQuantityStock = value; }
        }

        /// <summary>
        /// Total purchase units received in the group
        /// </summary>
        public double QuantityReceived
        {
            // Sums each part's QuantityReceived with no unit conversion, so the total stays in
            // whatever units the parts record.
            get
            {
                double _fReceived = 0.0;
                foreach (PurchasedPart pp in m_alPurchasedParts)
                    _fReceived += pp.QuantityReceived;
                return _fReceived;
            }
        }

        /// <summary>
        /// Total units received in the group in terms of a stocking unit of measure so it can be validate against the inventory transaction quantity
        /// </summary>
        public double QuantityStockReceived
        {
            get { return m_fQuantityStockReceived; }
            set { m_fQuantityStockReceived = value; }
        }

        /// <summary>
        /// Returns the total of all previously received pp's in the group, expressed in the current purchase UoM conversion.
        /// </summary>
        public double PreviousQuantityReceived
        {
            // Sums the parts' PreviousQuantityReceived and rescales it from the previous
            // conversion factor to the current one. Example: parts previously received 3 and 3,
            // PreviousConversionFactor 12, ConversionFactor 4 gives 6 × 12 / 4 = 18.
            // UpdateCanceledStatus compares this rescaled value against Quantity.
            get
            {
                double _fReceived = 0.0;
                foreach (PurchasedPart pp in m_alPurchasedParts)
                    _fReceived += pp.PreviousQuantityReceived;
                return (_fReceived * m_dPreviousConversionFactor / m_fConversionFactor); //convert to current purchase UoM conversion
            }
        }

        public PurchasedPartStatusEnum Status
        {
            // Folds the part statuses into one group status. First each of the five known statuses
            // is flagged if any part has it; any other part status is ignored. Then Received is
            // checked first: it yields PartiallyReceived if some part is still Ordered or
            // PartiallyReceived, else Received. After that come PartiallyReceived, Ordered,
            // Cancelled and Unapproved, and finally None. Example: parts {Received, Cancelled}
            // give Received; {Ordered, Cancelled} give Ordered; an empty list gives None.
            get
            {
                bool _bPartiallyReceived = false, _bOrdered = false, _bReceived = false, _bCancelled = false, _bUnapproved = false;
                foreach (PurchasedPart pp in m_alPurchasedParts)
                {
                    switch (pp.Status)
                    {
                        case PurchasedPartStatusEnum.Ordered: _bOrdered = true; break;
                        case PurchasedPartStatusEnum.PartiallyReceived: _bPartiallyReceived = true; break;
                        case PurchasedPartStatusEnum.Received: _bReceived = true; break;
                        case PurchasedPartStatusEnum.Cancelled: _bCancelled = true; break;
                        case PurchasedPartStatusEnum.Unapproved: _bUnapproved = true; break;
                    }
                }
                //Combining statuses at the PPG level! complicated ...
                if (_bReceived) //start at end ...
                {
                    if (_bPartiallyReceived || _bOrdered)
                        return PurchasedPartStatusEnum.PartiallyReceived;
                    else
                        return PurchasedPartStatusEnum.Received;
                }
                else if (_bPartiallyReceived)
                        return PurchasedPartStatusEnum.PartiallyReceived;
                else if (_bOrdered)
                        return PurchasedPartStatusEnum.Ordered;
                else if (_bCancelled)
                        return PurchasedPartStatusEnum.Cancelled;
                else if (_bUnapproved)
                        return PurchasedPartStatusEnum.Unapproved;
                return PurchasedPartStatusEnum.None;
            }
            // Setting the status overwrites every part's own status with the same value. Reading
            // it back afterwards returns that value, unless the group has no parts or the value is
            // outside the five statuses the getter recognises.
            set
            {
                foreach (PurchasedPart pp in m_alPurchasedParts)
                    pp.Status = value;
            }
        }
            

        /// <summary>
        /// Taken from the first part only. Returns DateTime.MinValue when there are no parts.
        /// </summary>
        public DateTime ExpectedDate
        {
            get
            {
                if (m_alPurchasedParts.Count > 0)
                    return m_alPurchasedParts[0].ExpectedReceiveDate;
                else
                    return DateTime.MinValue;
            }
        }

        /// <summary>
        /// Reads the first part's flag (false when there are no parts) and writes the flag to every
        /// part.
        /// </summary>
        public bool HasOverwrittenExpectedDate
        {
            get { return (m_alPurchasedParts.Count > 0 && m_alPurchasedParts[0].HasOverwrittenExpectedDate); }
            set
            {
                foreach (PurchasedPart pp in m_alPurchasedParts)
                    pp.HasOverwrittenExpectedDate = value;
            }
        }

        public bool Reintegrate
        {
            get { return m_Reintegrate; }
            set { m_Reintegrate = value; }
        }

        public bool UpdateWorkOrderLink
        {
            get { return m_UpdateWorkOrderLink; }
            set { m_UpdateWorkOrderLink = value; }
        }

        public bool ToBeDeleted
        {
            get { return m_ToBeDeleted; }
            set { m_ToBeDeleted = value; }
        }

        public bool IsNew
        {
            get { return m_IsNew; }
            set { m_IsNew = value; }
        }

        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }

        public double Weight
        {
            get { return m_fWeight; }
            set { m_fWeight = value; }
        }

        public double Volume
        {
            get { return m_fVolume; }
            set { m_fVolume = value; }
        }

        public string Category
        {
            get { return m_sCategory; }
            set { m_sCategory = value; }
        }

        public string Class
        {
            get { return m_sClass; }
            set { m_sClass = value; }
        }

        public string Group
        {
            get { return m_sGroup; }
            set { m_sGroup = value; }
        }

        public string ItemMasterExtraField1
        {
            get { return m_sExtraField1; }
            set { m_sExtraField1 = value; }
        }

        public string ItemMasterExtraField2
        {
            get { return m_sExtraField2; }
            set { m_sExtraField2 = value; }
        }

        public string VendorPartExtraField1
        {
            get { return m_sVendorPartExtraField1; }
            set { m_sVendorPartExtraField1 = value; }
        }

        public string VendorPartExtraField2
        {
            get { return m_sVendorPartExtraField2; }
            set { m_sVendorPartExtraField2 = value; }
        }

        public bool ExceedsMaxCost
        {
            get { return m_ExceedsMaxCost; }
            set { m_ExceedsMaxCost = value; }
        }

        public Dictionary<string, string> PartInstructions
        {
            get { return m_dcPartInstructionValues; }
            set { m_dcPartInstructionValues = value; }
        }

        /// <summary>
        /// Base cost + Credit(Discount) Per Unit
        /// </summary>
        public decimal NetCost
        {
            // Base cost per purchase unit plus this unit's share of the group Discount. The
            // discount is added as stored, so a negative Discount lowers the result.
            get
            {
                // The guard keeps the division from running with a zero discount, a zero or
                // negative quantity, or a zero or negative conversion factor. In those cases
                // BaseCost comes back unchanged.
                if (m_dDiscount != decimal.Zero && Quantity > 0 && m_fConversionFactor > 0)
                {
                    // Discount is divided by Quantity × ConversionFactor and then multiplied back
                    // by ConversionFactor, which works out to BaseCost + Discount / Quantity.
                    // Example: BaseCost 10, Discount −20, Quantity 4, ConversionFactor 2 gives −20
                    // / 8 = −2.5, and −2.5 × 2 = −5, so NetCost is 5.
                    decimal _dDiscountedUnit = m_dDiscount / Convert.ToDecimal(Quantity * m_fConversionFactor);
                    return (Convert.ToDecimal(m_fBaseCost) + (_dDiscountedUnit * Convert.ToDecimal(m_fConversionFactor)));
                }
                else
                {
                    return Convert.ToDecimal(m_fBaseCost);
                }
            }
        }

        /// <summary>
        /// Landed Cost Per Unit
        /// </summary>
        public decimal LandedCost
        {
            get { return m_dLandedCost; }
            set { m_dLandedCost = value; }
        }

        public decimal Discount
        {
            get { return m_dDiscount; }
            set { m_dDiscount = value; }
        }

        /// <summary>
        /// Joins the current-culture default ToString of the number with the purchase UoM, for
        /// example 12.5 and "BOX" giving "12.5 BOX". The two properties below follow the same
        /// pattern.
        /// </summary>
        public string QuantityWithUoM
        {
            get { return Quantity.ToString() + " " + m_sPurchaseUoM; }
        }

        public string QuantityReceivedWithUoM
        {
            get { return QuantityReceived.ToString() + " " + m_sPurchaseUoM; }
        }

        public string PreviousQuantityReceivedWithUoM
        {
            get { return PreviousQuantityReceived.ToString() + " " + m_sPurchaseUoM; }
        }


        public int ItemGroupID
        {
            get { return m_iItemGroupID; }
            set { m_iItemGroupID = value; }
        }

        public string Rack { get; set; }

        public string Slot { get; set; }

        public string PreviousPurchaseUoM
        {
            get { return m_sPreviousPurchaseUoM; }
            set { m_sPreviousPurchaseUoM = value; }
        }

        public double PreviousConversionFactor
        {
            get { return m_dPreviousConversionFactor; }
            set { m_dPreviousConversionFactor = value; }
        }
        /// <summary>
        /// The BOM override is used whenever it is anything but NotSet; otherwise the vendor part
        /// location method is used, which may itself be NotSet.
        /// </summary>
        public PurchaseOrderGroupingMethod PurchaseOrderGroupingMethodToUse
        {
            get
            {
                if (this.m_ePurchaseOrderGroupingMethodBOMOverride != PurchaseOrderGroupingMethod.NotSet)
                    return this.m_ePurchaseOrderGroupingMethodBOMOverride;
                else
                    return this.m_ePurchaseOrderGroupingMethodOnVendorPartLocation;

            }
        }
        /// <summary>
        /// Write-only: the stored value can only be read through PurchaseOrderGroupingMethodToUse
        /// or from inside the class.
        /// </summary>
        public PurchaseOrderGroupingMethod PurchaseOrderGroupingMethodBOMOverride
        {
            set { this.m_ePurchaseOrderGroupingMethodBOMOverride = value; }
        }
        public PurchaseOrderGroupingMethod PurchaseOrderGroupingMethodOnVendorPartLocation
        {
            set { this.m_ePurchaseOrderGroupingMethodOnVendorPartLocation = value; }
        }


        public string LineItemMasterLineNumber
        {
            get { return m_sLineItemMasterNumber;  }
            set { m_sLineItemMasterNumber = value;  }
        }

        /// <summary>
        /// Builds a text key in the form "&lt;method description&gt; - &lt;grouping
        /// value&gt;|PartCode|Description", followed by "|Cancelled" when the group status is
        /// Cancelled. Example: PartNumber grouping with PartCode "A1" and Description "Bolt" gives
        /// the method's description followed by " - A1|A1|Bolt". Stock purchase orders all get the
        /// same fixed key.
        /// </summary>
        public string GroupingKey
        {
            get
            {
                // Stock orders return before the grouping method is looked at, so no part, status
                // or description data enters their key.
                if (Type == PurchaseOrderType.Stock) return "N/A (STOCK)";
                PurchaseOrderGroupingMethod _eToUse = PurchaseOrderGroupingMethodToUse;
                string _sReturn = LandedCostLib.GetEnumDescription(_eToUse);
                switch (_eToUse)
                {
                    // NotSet falls through to WorkOrderGroup and is keyed by the group's own
                    // WorkOrderNumber. Methods not listed in this switch add no " - value" part at
                    // all.
                    case PurchaseOrderGroupingMethod.NotSet:
                    case PurchaseOrderGroupingMethod.WorkOrderGroup:
                        _sReturn += " - " + this.WorkOrderNumber;
                        break;
                    case PurchaseOrderGroupingMethod.PartNumber:
                        _sReturn += " - " + this.PartCode;
                        break;
                    case PurchaseOrderGroupingMethod.SalesOrder:
                        _sReturn += " - " + this.SalesOrderNumber;
                        break;
                    case PurchaseOrderGroupingMethod.LineItemMaster:
                        _sReturn += " - " + this.LineItemMasterID.ToString();
                        break;
                    case PurchaseOrderGroupingMethod.LineItem:
                        _sReturn += " - " + this.LineItemID.ToString();
                        break;
                    // These three methods take their value from the first part only and use
                    // "UNKNOWN" when the list is null or empty. WorkOrderSpecific reads the part's
                    // work order number, not the group's own WorkOrderNumber.
                    case PurchaseOrderGroupingMethod.PartSequenceNumber:
                        string _sPSN = "UNKNOWN";
                        if (this.PurchasedParts != null && this.PurchasedParts.Count > 0)
                        {
                            _sPSN = this.PurchasedParts[0].PartSequenceNumber;
                        }
                        _sReturn += " - " + _sPSN;
                        break;
                    case PurchaseOrderGroupingMethod.WorkOrderSpecific:
                        string _sWorkOrder = "UNKNOWN";
                        if (this.PurchasedParts != null && this.PurchasedParts.Count > 0)
                        {
                            _sWorkOrder = this.PurchasedParts[0].WorkOrderNumber;
                        }
                        _sReturn += " - " + _sWorkOrder;
                        break;
                    case PurchaseOrderGroupingMethod.AssemblySequenceNumber:
                        string _sASN = "UNKNOWN";
                        if (this.PurchasedParts != null && this.PurchasedParts.Count > 0)
                        {
                            _sASN = this.PurchasedParts[0].AssemblySequenceNumber.ToString();
                        }
                        _sReturn += " - " + _sASN;
                        break;
                }
                // PartCode and Description are always appended, so groups that share a grouping
                // value but differ in part or description still get different keys.
                _sReturn += "|" + PartCode + "|" + Description;
                // Status is recomputed from the parts here. A cancelled group gets a key of its
                // own, so it does not merge with an active group for the same part.
                if (Status == PurchasedPartStatusEnum.Cancelled)
                    _sReturn += "|" + Status.ToString();
                return _sReturn;
            }
        }
        #endregion

        /// <summary>
        /// Passing true marks every part Cancelled. Passing false picks a replacement status from
        /// how much was received before, rescaled by PreviousQuantityReceived into current purchase
        /// units.
        /// </summary>
        public void UpdateCanceledStatus(bool isCancellation)
        {
            if (isCancellation) //set Cancelled status
            {
                this.Status = PurchasedPartStatusEnum.Cancelled;
            }
            else //unset Cancelled status by setting to Ordered/PartiallyReceived/Received
            {
                // With nothing previously received the group becomes Ordered. The exception is an
                // unsaved group (ID 0) whose parts currently report none of the five known
                // statuses, which stays None. Otherwise a received amount below Quantity gives
                // PartiallyReceived, and anything at or above it gives Received. Example: Quantity
                // 10 with 4 previously received gives PartiallyReceived.
                if (this.PreviousQuantityReceived == 0.0)
                {
                    if (PurchasedPartsGroupID == 0 && Status == PurchasedPartStatusEnum.None)
                        this.Status = PurchasedPartStatusEnum.None;
                    else
                        this.Status = PurchasedPartStatusEnum.Ordered;
                }
                else if (this.PreviousQuantityReceived < Quantity)
                    this.Status = PurchasedPartStatusEnum.PartiallyReceived;
                else
                    this.Status = PurchasedPartStatusEnum.Received;
            }
        }


        /// <summary>
        /// Check if landed cost applies
        /// </summary>
        public bool LandedCostApplies(LandedCost landedCost, bool forStockPurchaseOrder)
        {
            // Starts as applying and lets each filter in turn veto it. The loop exits on the first
            // veto, so an empty filter list means the landed cost applies.
            bool _bLandedCostApplies = true;

            foreach (LandedCostFilter lcf in landedCost.Filters)
            {
                //1. Item Filters First
                if (lcf.FilterType == LandedCostFilterType.Item)
                {
                    // Item filters compare the filter value with the group's Category, Class or
                    // Group ignoring case via ToLower. Item filter types not listed leave the
                    // result unchanged.
                    switch (lcf.ItemFilterType)
                    {
                        case LandedCostItemFilterType.Category:
                            if (lcf.ItemFilterValue.ToLower() != m_sCategory.ToLower()) { _bLandedCostApplies = false; }
                            break;
                        case LandedCostItemFilterType.Class:
                            if (lcf.ItemFilterValue.ToLower() != m_sClass.ToLower()) { _bLandedCostApplies = false; }
                            break;
                        case LandedCostItemFilterType.Group:
                            if (lcf.ItemFilterValue.ToLower() != m_sGroup.ToLower()) { _bLandedCostApplies = false; }
                            break;
                    }
                }
                else if (lcf.FilterType == LandedCostFilterType.Range)
                {
                    //2. Ranged filters last (others more specific)
                    double _fTemp = 0.0;
                    decimal _dCost = 0.0m, _dWeight = 0.0m, _dQty = 0.0m, _dVol = 0.0m, _dExtra = 0.0m;
                    // Each range case computes a value for the whole group and rejects it when it
                    // is above RangeMax or below RangeMin. A null bound sets no limit on that
                    // side, and the bounds themselves count as inside the range.
                    switch (lcf.RangeFilterMethod)
                    {
                        // Adds the group's LandedCost, as stored, to NetCost × Quantity. Example:
                        // LandedCost 3, NetCost 5, Quantity 4 gives 23, which fails a RangeMax of
                        // 20.
                        case LandedCostRangeFilterMethod.BaseAndLandedCost:
                            _dCost = m_dLandedCost + (this.NetCost * Convert.ToDecimal(Quantity));
                            if ((lcf.RangeMax < _dCost && lcf.RangeMax != null) || (lcf.RangeMin > _dCost && lcf.RangeMin != null))
                                _bLandedCostApplies = false;
                            break;
                        // Uses NetCost, so any group Discount is already applied. Example: NetCost
                        // 5 and Quantity 4 give 20.
                        case LandedCostRangeFilterMethod.BaseCost:
                            _dCost = (this.NetCost * Convert.ToDecimal(Quantity));
                            if ((lcf.RangeMax < _dCost && lcf.RangeMax != null) || (lcf.RangeMin > _dCost && lcf.RangeMin != null))
                                _bLandedCostApplies = false;
                            break;
                        case LandedCostRangeFilterMethod.Quantity:
                            _dQty = Convert.ToDecimal(Quantity);
                            if ((lcf.RangeMax < _dQty && lcf.RangeMax != null) || (lcf.RangeMin > _dQty && lcf.RangeMin != null))
                                _bLandedCostApplies = false;
                            break;
                        // Volume and Weight are multiplied by Quantity × ConversionFactor, not by
                        // Quantity alone. Example: Weight 0.5, Quantity 4, ConversionFactor 3
                        // gives 6.
                        case LandedCostRangeFilterMethod.Volume:
                            _dVol = Convert.ToDecimal(m_fVolume * Quantity * m_fConversionFactor);
                            if ((lcf.RangeMax < _dVol && lcf.RangeMax != null) || (lcf.RangeMin > _dVol && lcf.RangeMin != null))
                                _bLandedCostApplies = false;
                            break;
                        case LandedCostRangeFilterMethod.Weight:
                            _dWeight = Convert.ToDecimal(m_fWeight * Quantity * m_fConversionFactor);
                            if ((lcf.RangeMax < _dWeight && lcf.RangeMax != null) || (lcf.RangeMin > _dWeight && lcf.RangeMin != null))
                                _bLandedCostApplies = false;
                            break;
                        // Only checked for non-stock orders and when the landed cost names an
                        // instruction. A missing or empty instruction value makes this filter pass
                        // rather than fail.
                        case LandedCostRangeFilterMethod.PartInstruction:
                            if (!forStockPurchaseOrder && landedCost.PartInstructionForRateType != string.Empty)
                            {
                                decimal _dPartInstVal = 0.0m;
                                string _sPartInstVal = string.Empty;
                                this.m_dcPartInstructionValues.TryGetValue(landedCost.PartInstructionForRateType, out _sPartInstVal);
                                if (!string.IsNullOrEmpty(_sPartInstVal))
                                {
                                    // A value that does not parse leaves zero, so the filter then
                                    // tests 0 against the range. A parsed value is scaled by
                                    // Quantity × ConversionFactor. Example: "2.5" with Quantity 4
                                    // and ConversionFactor 3 gives 30.
                                    decimal.TryParse(_sPartInstVal, out _dPartInstVal);
                                    _dPartInstVal = (_dPartInstVal * Convert.ToDecimal(this.Quantity * this.m_fConversionFactor));
                                    if ((lcf.RangeMax < _dPartInstVal && lcf.RangeMax != null) || (lcf.RangeMin > _dPartInstVal && lcf.RangeMin != null))
                                        _bLandedCostApplies = false;
                                }
                            }
                            break;
                        // The item master extra fields are used only when they parse as numbers,
                        // scaled like weight. Unparseable text skips the filter instead of failing
                        // it.
                        case LandedCostRangeFilterMethod.ExtraField1:
                            if (double.TryParse(this.m_sExtraField1, out _fTemp))
                            {
                                _dExtra = Convert.ToDecimal((_fTemp * Quantity * m_fConversionFactor));
                                if ((lcf.RangeMax < _dExtra && lcf.RangeMax != null) || (lcf.RangeMin > _dExtra && lcf.RangeMin != null))
                                    _bLandedCostApplies = false;
                            }
                            break;
                        case LandedCostRangeFilterMethod.ExtraField2:
                            if (double.TryParse(this.m_sExtraField2, out _fTemp))
                            {
                                _dExtra = Convert.ToDecimal((_fTemp * Quantity * m_fConversionFactor));
                                if ((lcf.RangeMax < _dExtra && lcf.RangeMax != null) || (lcf.RangeMin > _dExtra && lcf.RangeMin != null))
                                    _bLandedCostApplies = false;
                            }
                            break;
                    }
                }
                else //General and Part Filters
                {
                    // For general and part filters, a null group filter rejects when inclusive and
                    // passes when exclusive. With a filter group, inclusive requires
                    // PurchaseLib.PurchasedPartGroupsAreIdentical to match, and exclusive requires
                    // it not to match. The inclusive call passes !forStockPurchaseOrder as the
                    // last argument, while the exclusive call passes forStockPurchaseOrder
                    // unchanged.
                    if (lcf.PPGFilter == null)
                    {
                        if (lcf.PPGFilterInclusive) _bLandedCostApplies = false; //should be null if not
                        else _bLandedCostApplies = true;
                    }
                    else if (lcf.PPGFilterInclusive)
                        _bLandedCostApplies = PurchaseLib.PurchasedPartGroupsAreIdentical(lcf.PPGFilter, this, !forStockPurchaseOrder);
                    else
                       _bLandedCostApplies = !PurchaseLib.PurchasedPartGroupsAreIdentical(lcf.PPGFilter, this, forStockPurchaseOrder);
                }
                // Stopping at the first veto matters because the general filter branch can assign
                // true. Without the break, a later filter could overwrite an earlier rejection.
                if (!_bLandedCostApplies) break;
            }
            return _bLandedCostApplies;
        }


        /// <summary>
        /// Check if discount applies
        /// </summary>
        public bool DiscountApplies(VendorDiscount Discount, bool forStockPurchaseOrder)
        {

            // Works like LandedCostApplies, with one extra gate first. If the discount lists
            // related item master IDs, a group whose ItemMasterID is not among them is rejected
            // before any filter runs. An empty list skips that check.
            bool _bDiscountApplies = true;

            // if any related items defined for this VendorDiscount, check to see if this group is included in the defined list for the specified vendor.
            if (Discount.RelatedItemMasterIDs.Count > 0 && !Discount.RelatedItemMasterIDs.Contains(ItemMasterID))
            {
                return false;
            }


            // Filters are checked in list order and the loop stops at the first rejection. An
            // empty filter list means the discount applies.
            foreach (VendorDiscountFilter discountFilter in Discount.Filters)
            {
                //1. Item Filters First
                if (discountFilter.FilterType == VendorDiscountFilterType.Item)
                {
                    // Case-insensitive match on Category, Class or Group, the same as the landed
                    // cost item filters.
                    switch (discountFilter.ItemFilterType)
                    {
                        case VendorDiscountItemFilterType.Category:
                            if (discountFilter.ItemFilterValue.ToLower() != m_sCategory.ToLower()) { _bDiscountApplies = false; }
                            break;
                        case VendorDiscountItemFilterType.Class:
                            if (discountFilter.ItemFilterValue.ToLower() != m_sClass.ToLower()) { _bDiscountApplies = false; }
                            break;
                        case VendorDiscountItemFilterType.Group:
                            if (discountFilter.ItemFilterValue.ToLower() != m_sGroup.ToLower()) { _bDiscountApplies = false; }
                            break;
                    }
                }
                else if (discountFilter.FilterType == VendorDiscountFilterType.Range)
                {
                    //2. Ranged filters last (others more specific)
                    decimal _dCost = 0.0m, _dWeight = 0.0m, _dQty = 0.0m, _dVol = 0.0m;
                    switch (discountFilter.RangeFilterMethod)
                    {
                        // Unlike the landed cost version, the cost ranges here use the raw
                        // BaseCost rather than NetCost. Here LandedCost is added per unit before
                        // multiplying by Quantity. Example: BaseCost 10, LandedCost 3, Quantity 4
                        // gives 52.
                        case VendorDiscountRangeFilterMethod.BaseAndLandedCost:
                            _dCost = ((Convert.ToDecimal(m_fBaseCost) + m_dLandedCost) * Convert.ToDecimal(Quantity));
                            if ((discountFilter.RangeMax < _dCost && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dCost && discountFilter.RangeMin != null))
                                _bDiscountApplies = false;
                            break;
                        // BaseCost × Quantity, computed in double and then converted to decimal.
                        // Example: BaseCost 10 and Quantity 4 give 40.
                        case VendorDiscountRangeFilterMethod.BaseCost:
                            _dCost = Convert.ToDecimal(m_fBaseCost * Quantity);
                            if ((discountFilter.RangeMax < _dCost && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dCost && discountFilter.RangeMin != null))
                                _bDiscountApplies = false;
                            break;
                        case VendorDiscountRangeFilterMethod.Quantity:
                            _dQty = Convert.ToDecimal(Quantity);
                            if ((discountFilter.RangeMax < _dQty && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dQty && discountFilter.RangeMin != null))
                                _bDiscountApplies = false;
                            break;
                        case VendorDiscountRangeFilterMethod.Volume:
                            _dVol = Convert.ToDecimal(m_fVolume * Quantity * m_fConversionFactor);
                            if ((discountFilter.RangeMax < _dVol && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dVol && discountFilter.RangeMin != null))
                                _bDiscountApplies = false;
                            break;
                        case VendorDiscountRangeFilterMethod.Weight:
                            _dWeight = Convert.ToDecimal(m_fWeight * Quantity * m_fConversionFactor);
                            if ((discountFilter.RangeMax < _dWeight && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dWeight && discountFilter.RangeMin != null))
                                _bDiscountApplies = false;
                            break;
                        // Same rule as the landed cost part instruction filter: skipped on stock
                        // orders or when no instruction is named. A missing value passes, and an
                        // unparseable value is tested as zero after scaling by Quantity ×
                        // ConversionFactor. Range methods not listed here, such as the extra
                        // fields, leave the result unchanged.
                        case VendorDiscountRangeFilterMethod.PartInstruction:
                            if (!forStockPurchaseOrder && Discount.PartInstructionForRateType != string.Empty)
                            {
                                decimal _dPartInstVal = 0.0m;
                                string _sPartInstVal = string.Empty;
                                this.m_dcPartInstructionValues.TryGetValue(Discount.PartInstructionForRateType, out _sPartInstVal);
                                if (!string.IsNullOrEmpty(_sPartInstVal))
                                {
                                    decimal.TryParse(_sPartInstVal, out _dPartInstVal);
                                    _dPartInstVal = (_dPartInstVal * Convert.ToDecimal(this.Quantity * this.m_fConversionFactor));
                                    if ((discountFilter.RangeMax < _dPartInstVal && discountFilter.RangeMax != null) || (discountFilter.RangeMin > _dPartInstVal && discountFilter.RangeMin != null))
                                        _bDiscountApplies = false;
                                }
                            }
                            break;
                    }
                }
                else //General and Part Filters
                {
                    // A null group filter rejects when inclusive and passes when exclusive.
                    // Otherwise the result depends on PurchaseLib.PurchasedPartGroupsAreIdentical,
                    // and both branches pass forStockPurchaseOrder unchanged.
                    if (discountFilter.PurchasedPartsGroupFilter == null)
                    {
                        if (discountFilter.PurchasedPartsGroupFilterInclusive) _bDiscountApplies = false; //should be null if not
                        else _bDiscountApplies = true;
                    }
                    else if (discountFilter.PurchasedPartsGroupFilterInclusive)
                        _bDiscountApplies = PurchaseLib.PurchasedPartGroupsAreIdentical(discountFilter.PurchasedPartsGroupFilter, this, forStockPurchaseOrder);
                    else
                        _bDiscountApplies = !PurchaseLib.PurchasedPartGroupsAreIdentical(discountFilter.PurchasedPartsGroupFilter, this, forStockPurchaseOrder);
                }
                // The break keeps a later general filter's true from overwriting an earlier
                // rejection.
                if (!_bDiscountApplies) break;
            }
            return _bDiscountApplies;
        }
    }
}
