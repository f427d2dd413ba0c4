/*
 * Plain list of GroupData, used as GroupData's serialization input and output.
 */
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
  public class GroupDataList : List<GroupData>
  {
    public GroupDataList()
      : base()
    {
    }
  }
}
