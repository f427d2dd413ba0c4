/*
 * Keeps QuoteDiscountInstallChargeTotal records in a dictionary keyed by charge ID, creating or
 * updating one record per Charge through AddRecord. The base dictionary handles binary
 * serialization and is given only a version number and the element type.
 */
using System;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteDiscountInstallChargeTotalList : WELLERIABinarySerializationDictionary<Int32, QuoteDiscountInstallChargeTotal>
    {
        private const int m_iBinarySerializeVersion = 1;

        #region Public Methods
        /// <summary>
        /// A repeated ChargeID overwrites both discounts on the existing record instead of adding
        /// to them, and that record keeps its original LineItemID. Example: adding charge 7 with a
        /// customer discount of 10 and then of 4 leaves 4.
        /// </summary>
        public void AddRecord(Charge rec, Guid lineItemID)
        {
            if (ContainsKey(rec.ChargeID))
                {
                QuoteDiscountInstallChargeTotal setrec = this[rec.ChargeID];
                setrec.CustomerPriceDiscount = rec.CustomerExtendedPriceQuoteDiscount;
                setrec.DealerPriceDiscount = rec.DealerExtendedPriceQuoteDiscount;
                return;
                }

            QuoteDiscountInstallChargeTotal newrec = new QuoteDiscountInstallChargeTotal(lineItemID, rec.ChargeID);
            newrec.CustomerPriceDiscount = rec.CustomerExtendedPriceQuoteDiscount;
            newrec.DealerPriceDiscount = rec.DealerExtendedPriceQuoteDiscount;
            Add(rec.ChargeID, newrec);

        }
        #endregion

        #region Binary Serialization Overrided Methods

        protected override Int16 BinarySerializeVersion => m_iBinarySerializeVersion;
        protected override Type ChildObjectType => typeof(QuoteDiscountInstallChargeTotal);
        #endregion
    }
}
