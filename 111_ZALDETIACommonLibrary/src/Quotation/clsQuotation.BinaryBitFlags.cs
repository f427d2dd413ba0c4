/*
 * Converts the quotation's true/false state into a keyed FENMEROBitContainerCollection for binary
 * serialization, and restores that state from such a collection. GetBinarySerializationBitFlags
 * copies each flag member into a new collection under a literal string key, plus the value of the
 * m_bIsEffectiveDateOverridden field. ReadBinarySerializationBitFlags reads the same keys and
 * assigns each value back to its member. The only link between the two methods is the key strings,
 * so every key written must be read back with exactly the same spelling.
 */
using System.Xml.Serialization;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using System.ComponentModel;
using WeltaRia.WebCommon;
using System.Security.Cryptography;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation : WELLERIABinarySerialization
    {
        #region Binary Serialization

        /// <summary>
        /// Gets a collection of bit flags to be serialized
        /// </summary>
        /// <returns></returns>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            // A new collection is built on every call, so it holds the values as they are at that
            // moment and keeps no state between calls.
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            // Keys are literal strings, not nameof, so renaming a member leaves its key unchanged.
            // Changing a key here needs the same change in ReadBinarySerializationBitFlags, or
            // that flag will no longer pair up with its writer.
            flags["CreditInternal"] = CreditInternal;
            flags["CreditPriorYear"] = CreditPriorYear;
            flags["DepositReceived"] = DepositReceived;
            flags["DepositRequired"] = DepositRequired;
            flags["ForceQuoteVerification"] = ForceQuoteVerification;
            flags["Forecast"] = Forecast;
            flags["FreightTaxablePreference"] = FreightTaxablePreference;
            flags["Hold"] = Hold;
            flags["RemoveOrderHolds"] = RemoveOrderHolds;
            flags["IsInvoiced"] = IsInvoiced;
            flags["LaborTaxablePreference"] = LaborTaxablePreference;
            flags["ManagedAccessoriesDirty"] = ManagedAccessoriesDirty;
            flags["PackedForExport"] = PackedForExport;
            flags["PartialDataOnly"] = PartialDataOnly;
            flags["PrefinishDefaulted"] = PrefinishDefaulted;
            flags["PrefinishSelected"] = PrefinishSelected;
            flags["PriceProtection"] = PriceProtection;
            flags["QuoteHeaderExpandableBitField"] = QuoteHeaderExpandableBitField;
            flags["ReadOnly"] = ReadOnly;
            flags["ReturnQuote"] = ReturnQuote;
            flags["Rush"] = Rush;
            flags["SendOrderAcknowledgement"] = SendOrderAcknowledgement;
            flags["ShipFullOrder"] = ShipFullOrder;
            flags["SkipCreditHold"] = SkipCreditHold;
            flags["SpecialOrderApproval"] = SpecialOrderApproval;
            flags["SpecialOrderEngineerOnOrder"] = SpecialOrderEngineerOnOrder;
            flags["SpecialOrderProcessComplete"] = SpecialOrderProcessComplete;
            flags["SpecialOrderQuantityReapproval"] = SpecialOrderQuantityReapproval;
            flags["SpecialOrderQuote"] = SpecialOrderQuote;
            flags["SpecialOrderQuoteSoft"] = SpecialOrderQuoteSoft;
            flags["SpecialOrderUserRequestedReview"] = SpecialOrderUserRequestedReview;
            flags["StartedAsPO"] = StartedAsPO;
            flags["TotalDealerHOverRide"] = TotalDealerHOverRide;
            flags["TotalDealerMiscOverRide"] = TotalDealerMiscOverRide;
            flags["TotalDealerSHOverRide"] = TotalDealerSHOverRide;
            flags["TotalDealerTax1OverRide"] = TotalDealerTax1OverRide;
            flags["TotalDealerTax2OverRide"] = TotalDealerTax2OverRide;
            flags["WasBooked"] = WasBooked;
            flags["QuoteHeaderFieldsChanged"] = QuoteHeaderFieldsChanged;
            flags["AllLinesPastLRD"] = AllLinesPastLRD;
            flags["IsAlternateQuote"] = IsAlternateQuote;
            flags["ForceReorderFromVendor"] = ForceReorderFromVendor;
            flags["ExtendedInstallWarranty"] = ExtendedInstallWarranty;
            // The writer and the reader each list the same 44 member keys, plus the effective-date
            // key. A new flag needs an entry in both methods under an identical key.
            flags["QuoteShell"] = QuoteShell;

            // SCR #69251/9810
            // DOH! Have to save this off; it cannot be recalculated.
            flags["QuoteEffectiveDateOverridden"] = m_bIsEffectiveDateOverridden;

            // The method keeps no reference to the returned collection, so the caller owns it.
            return flags;
        }

        /// <summary>
        /// Reads bit flags that were serialized
        /// </summary>
        /// <param name="flags"></param>
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            // Most flags are restored into the same member that GetBinarySerializationBitFlags
            // read from. Each lookup expects its key to be present in flags, and what a missing
            // key yields depends on the collection.
            CreditInternal = flags["CreditInternal"];
            CreditPriorYear = flags["CreditPriorYear"];
            DepositReceived = flags["DepositReceived"];
            DepositRequired = flags["DepositRequired"];
            ForceQuoteVerification = flags["ForceQuoteVerification"];
            Forecast = flags["Forecast"];
            // The value goes into bFreightTaxablePreference, not into FreightTaxablePreference,
            // the member the writer read it from. Keep this pairing in mind when changing either
            // side.
            bFreightTaxablePreference = flags["FreightTaxablePreference"];
            Hold = flags["Hold"];
            RemoveOrderHolds = flags["RemoveOrderHolds"];
            IsInvoiced = flags["IsInvoiced"];
            // As with the freight flag, the value goes into bLaborTaxablePreference, not into
            // LaborTaxablePreference, the member that was written.
            bLaborTaxablePreference = flags["LaborTaxablePreference"];
            ManagedAccessoriesDirty = flags["ManagedAccessoriesDirty"];
            PackedForExport = flags["PackedForExport"];
            PartialDataOnly = flags["PartialDataOnly"];
            PrefinishDefaulted = flags["PrefinishDefaulted"];
            PrefinishSelected = flags["PrefinishSelected"];
            PriceProtection = flags["PriceProtection"];
            QuoteHeaderExpandableBitField = flags["QuoteHeaderExpandableBitField"];
            ReadOnly = flags["ReadOnly"];
            ReturnQuote = flags["ReturnQuote"];
            Rush = flags["Rush"];
            SendOrderAcknowledgement = flags["SendOrderAcknowledgement"];
            ShipFullOrder = flags["ShipFullOrder"];
            SkipCreditHold = flags["SkipCreditHold"];
            SpecialOrderApproval = flags["SpecialOrderApproval"];
            SpecialOrderEngineerOnOrder = flags["SpecialOrderEngineerOnOrder"];
            SpecialOrderProcessComplete = flags["SpecialOrderProcessComplete"];
            SpecialOrderQuantityReapproval = flags["SpecialOrderQuantityReapproval"];
            SpecialOrderQuote = flags["SpecialOrderQuote"];
            SpecialOrderQuoteSoft = flags["SpecialOrderQuoteSoft"];
            SpecialOrderUserRequestedReview = flags["SpecialOrderUserRequestedReview"];
            StartedAsPO = flags["StartedAsPO"];
            TotalDealerHOverRide = flags["TotalDealerHOverRide"];
            TotalDealerMiscOverRide = flags["TotalDealerMiscOverRide"];
            TotalDealerSHOverRide = flags["TotalDealerSHOverRide"];
            TotalDealerTax1OverRide = flags["TotalDealerTax1OverRide"];
            TotalDealerTax2OverRide = flags["TotalDealerTax2OverRide"];
            WasBooked = flags["WasBooked"];
            QuoteHeaderFieldsChanged = flags["QuoteHeaderFieldsChanged"];
            AllLinesPastLRD = flags["AllLinesPastLRD"];
            IsAlternateQuote = flags["IsAlternateQuote"];
            ForceReorderFromVendor = flags["ForceReorderFromVendor"];
            ExtendedInstallWarranty = flags["ExtendedInstallWarranty"];
            // This is the last member-keyed flag. The effective-date flag after it is written
            // straight to the m_bIsEffectiveDateOverridden field, mirroring how the writer read
            // it.
            QuoteShell = flags["QuoteShell"];

            // SCR #69251
            m_bIsEffectiveDateOverridden = flags["QuoteEffectiveDateOverridden"];
        }

        #endregion
    }
}
