/*
 * A typed list of per-quote archive or restore results, each holding the quote number, a status
 * text and any caught exception.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.QuoteManagement
{
   public class ArchiveRestoreReportList : List<ArchiveRestoreReport> 
    {
       public ArchiveRestoreReportList() : base()
       {
       }
    }

   public class ArchiveRestoreReport
   {
       public string QuoteNumber { get; set; }
       public string Status { get; set; }
       public Exception Exception { get; set; }
   }
}
