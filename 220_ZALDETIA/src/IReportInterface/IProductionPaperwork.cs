/*
 * Contract that returns a report object for a quote, report and schedule, plus its layout and
 * script references.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.IReportInterface {
   public interface IProductionPaperwork {
      object GetReport(
         Guid quoteID, 
         string reportID, 
         Int32 scheduleID, 
         out ActiveReportLayoutType LayoutType, 
         out List<ScriptReference> ScriptReferences );
   }
}
