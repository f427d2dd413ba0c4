/*
 * Lets code set an invoice as printed and read its ID.
 */
using System;

namespace ZALDETIA.CommonLibrary.Invoicing
{
	public interface IPrintableInvoice
	{
		bool Printed { set; }
		DateTime LastUpdate {get;}
        Guid InvoiceID { get; }
	}
}
