/*
 * Holds three plain data types for quote programming points. The first carries only the quote and
 * application object, the second also carries a setup charge fixed at construction, and the third
 * is a result holding an optional effective date.
 */
using System;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeQuoteEffectiveDateDisabledParams : BaseQuoteProgrammingPointParams
    {
        public BeforeQuoteEffectiveDateDisabledParams(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }
    }

    public class AfterSetupChargeParams : BaseQuoteProgrammingPointParams
    {
        public SetupCharge SetupCharge { get; private set; }

        public AfterSetupChargeParams(clsApplicationObject appObject, clsQuotation quote, SetupCharge setupCharge)
            : base(appObject, quote)
        {
            this.SetupCharge = setupCharge;
        }
    }

    public class BeforeQuoteEffectiveDateDisabledResults
    {
        /// <summary>
        /// Null means no date was supplied, and it stays null until a handler sets it.
        /// </summary>
        public DateTime? QuoteEffectiveDate { get; set; }
    }
}
