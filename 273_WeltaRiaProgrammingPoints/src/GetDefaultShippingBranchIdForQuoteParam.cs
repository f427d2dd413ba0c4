/*
 * Carries the quote and a ShippingBranchId, which stays Guid.Empty until something sets it.
 */
using System;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
namespace WeltaRia.ProgrammingPoints
{
	public class GetDefaultShippingBranchIdForQuoteParam : BaseQuoteProgrammingPointParams
	{
        public GetDefaultShippingBranchIdForQuoteParam(clsQuotation quote, clsApplicationObject appObject) : base(appObject, quote) { }
        public Guid ShippingBranchId { get; set; }
	}
}
