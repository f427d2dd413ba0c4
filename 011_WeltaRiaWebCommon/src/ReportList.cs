/*
 * Plain list of Report, used as Report's XML serialization input and output.
 */
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
  public class ReportList : List<Report>
  {
    public ReportList()
      : base()
    {
    }

  }
}
