/*
 * Declares a handler signature whose only argument is a list of LineItem objects.
 */
using System.Collections.Generic;
using ZALDETIA.TrackingShared;

namespace ZALDETIA.TrackingShared
{
	public delegate void LaunchAttributesFormEvent ( List<LineItem> alLineItems);
}
