/*
 * Carries the header XML, client ID, quote status and copy flag into UpdateQuoteHeader.
 */
using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.IASIQuoteHeader
{
  public class IASIQuoteHeaderParams
  {
    public string QuoteHeaderXML { get; set; }
    public Guid ClientID { get; set; }
    public QuoteStatus QuoteStatus { get; set; }
    public bool ForCopy { get; set; }
  }
}
