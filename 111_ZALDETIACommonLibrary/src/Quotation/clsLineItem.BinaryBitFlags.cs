/*
 * Copies the line item's boolean state out of a named flag collection, one lookup per flag, onto
 * the matching property or private field. Each lookup uses a fixed string key, so every flag read
 * here has to be stored under that same key by whatever fills the collection. No value is combined
 * or derived along the way.
 */
using WeltaRia.WebCommon;
using System.Runtime.Caching;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        #region ParadigmWeb implementation
        
        /// <summary>
        /// The key strings work as the stored format. Renaming a property leaves its key alone, but
        /// editing a key makes it read a different entry from the one that was written. Property
        /// assignments run their setters in the order listed, so a setter that depends on another
        /// flag only sees values assigned above it.
        /// </summary>
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {

            this.ApplyDiscToOverriddenDealerPrice = flags["ApplyDiscToOverriddenDealerPrice"];
            this.Backordered = flags["Backordered"];
            this.CalculatePrice = flags["CalculatePrice"];
            this.CanHaveServiceCharge = flags["CanHaveServiceCharge"];
            this.Commissionable = flags["Commissionable"];
            this.CreatedByInternalUser = flags["CreatedByInternalUser"];
            this.CustomerListPriceLocked = flags["CustomerListPriceLocked"];
            this.CustomerPriceLocked = flags["CustomerPriceLocked"];
            this.DealerPriceLocked = flags["DealerPriceLocked"];
            this.DealerQuotePriceLocked = flags["DealerQuotePriceLocked"];
            this.Deleted = flags["Deleted"];
            this.Discountable = flags["Discountable"];
            this.FreightTaxable = flags["FreightTaxable"];
            this.HasHadPrimesLoaded = flags["HasHadPrimesLoaded"];
            this.IsManagedAccessory = flags["IsManagedAccessory"];
            this.IsPKGenerated = flags["IsPKGenerated"];
            this.LaborTaxable = flags["LaborTaxable"];
            this.LockOutServiceFlag = flags["LockOutServiceFlag"];
            this.MarginPreferencesSet = flags["MarginPreferencesSet"];
            this.MarkupPctSetByConfigurator = flags["MarkupPctSetByConfigurator"];
            this.NeedsCustomColor = flags["NeedsCustomColor"];
            this.OverrideCustomerPrice = flags["OverrideCustomerPrice"];
            this.OverrideDealerDiscount = flags["OverrideDealerDiscount"];
            this.OverrideDealerPrice = flags["OverrideDealerPrice"];
            this.PackageSeparate = flags["PackageSeparate"];
            this.PreFinished = flags["PreFinished"];
            this.QuantityCanHaveDecimal = flags["QuantityCanHaveDecimal"];
            this.RushOrder = flags["RushOrder"];
            this.SendToManufacturing = flags["SendToManufacturing"];
            this.ShowInPOView = flags["ShowInPOView"];
            this.SpecialOrderApproval = flags["SpecialOrderApproval"];
            this.SpecialOrderCanCopy = flags["SpecialOrderCanCopy"];
            this.SpecialOrderOpened = flags["SpecialOrderOpened"];
            this.SpecialOrderProcessComplete = flags["SpecialOrderProcessComplete"];
            this.SpecialOrderQuantityReapproval = flags["SpecialOrderQuantityReapproval"];
            this.SpecialOrderUnit = flags["SpecialOrderUnit"];
            this.SpecialUnitDrawingSet = flags["SpecialUnitDrawingSet"];
            this.SpecialUnitPricingSet = flags["SpecialUnitPricingSet"];
            this.Tax3Frozen = flags["Tax3Frozen"];
            this.Tax4Frozen = flags["Tax4Frozen"];
            this.CustomerIsTaxable = flags["CustomerIsTaxable"];
            this.UpdateLine = flags["UpdateLine"];
            this.ZeroPrice = flags["ZeroPrice"];
            this.ManufacturerPricingLocked = flags["ManufacturerPricingLocked"];
            // These two go straight into private fields rather than through properties, so no
            // setter logic runs for them. The second key, OnceSpecialOrderApproved, orders its
            // words differently from the field name and must stay exactly as written to match its
            // entry.
            this.m_bSpecialOrderApprovalSaved = flags["SpecialOrderApprovalSaved"];
            this.m_bOnceApprovedSpecialOrder = flags["OnceSpecialOrderApproved"];
            // The dealer and customer taxable values each have a separate locked flag that is read
            // on its own. Nothing here checks a locked flag against its value.
            this.DealerIsTaxable = flags["DealerIsTaxable"];
            this.DealerTaxableLocked = flags["DealerTaxableLocked"];
            this.CustomerTaxableLocked = flags["CustomerTaxableLocked"];
            this.ManufacturingNotRequired = flags["ManufacturingNotRequired"];
            this.HasPKCustomSetupCharge = flags["HasPKCustomSetupCharge"];
            this.IsDoor = flags["IsDoor"];
            this.IsScreen = flags["IsScreen"];
            this.UseLinealFeet = flags["UseLinealFeet"];
            this.ProductCodeLocked = flags["ProductCodeLocked"];
            this.HiddenLine = flags["HiddenLine"];
            this.IndependentCustomerPrice = flags["IndependentCustomerPrice"];
            this.Invoiceable = flags["Invoiceable"];
            this.PrintSuppressFlag = flags["PrintSuppressFlag"];
            // The PK-prefixed flags, such as PKPreFinished and PKExtendedInstallWarranty, are
            // separate entries from PreFinished and ExtendedInstallWarranty and are read
            // independently of them.
            this.PKPreFinished = flags["PKPreFinished"];
            this.PricingComplete = flags["PricingComplete"];
            this.ExtendedInstallWarranty = flags["ExtendedInstallWarranty"];
            this.PKExtendedInstallWarranty = flags["PKExtendedInstallWarranty"];
            this.IsRemake = flags["IsRemake"];
            // The special-order category flags are plain independent booleans, so several can be
            // true at once. Nothing here checks them against SpecialOrderUnit or
            // SpecialOrderApproval.
            this.SpecialOrderGlass = flags["SpecialOrderGlass"];
            this.SpecialOrderWoodType = flags["SpecialOrderWoodType"];
            this.SpecialOrderSize = flags["SpecialOrderSize"];
            this.SpecialOrderGrilles = flags["SpecialOrderGrilles"];
            this.SpecialOrderAccessory = flags["SpecialOrderAccessory"];
            this.SpecialOrderOther = flags["SpecialOrderOther"];
        }
        #endregion
    }
}
