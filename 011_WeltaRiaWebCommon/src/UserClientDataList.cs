/*
 * Plain list of UserClientData, the input and output of its XML methods.
 */
using System.Collections.Generic;


namespace WeltaRia.WebCommon
{
  public class UserClientDataList : List<UserClientData>
  {
    public UserClientDataList() : base() { }
  }
}
