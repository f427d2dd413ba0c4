/*
 * Quote-level parameter object that adds a read-write flag for the result of a delete, set from
 * the constructor argument.
 */
using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterQuoteDeleteData : BaseQuoteProgrammingPointParams
    {
        public AfterQuoteDeleteData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, Boolean deleteSuccessful)
            : base(appObject, quote)
        {
            DeleteSuccessful = deleteSuccessful;
        }

        public bool DeleteSuccessful { get; set; }
    }
}
