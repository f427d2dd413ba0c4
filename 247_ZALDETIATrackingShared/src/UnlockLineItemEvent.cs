/*
 * Declares a handler signature that receives a list of LineItem objects.
 */
using System.Collections.Generic;
using ZALDETIA.TrackingShared;

namespace ZALDETIA.TrackingShared
{
	public delegate void UnlockLineItemEvent (List<LineItem> lineitems);
}
