// DiscountInfoComparer, used by UserManagementDataAccessGeneral, which sorts a client's discounts with it before
// returning them: the discounts in the order of their names.
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.UserManagement
{
  public class DiscountInfoComparer : IComparer
  {
    public int Compare(object x, object y)
    {
      return string.Compare(((DiscountInfo)x).Name, ((DiscountInfo)y).Name, StringComparison.CurrentCultureIgnoreCase);
    }
  }
}
