using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Says how the detail string stored with a history entry is to be read.
	/// </summary>
	public enum HistoryDetailHandling : int
	{
		None = 0,			// No special handling
		ClientID,			// string ClientID value
		DateTime,			// string DateTime value
		ShippingMethodID,	// string ShippingMethodID value
		ShippingZoneID,		// string ShippingZoneID value
		TwoStepCompanyID,	// string TwoStepCompanyID value
		LineItemID,			// string LineItemID value
		/// <summary>
		/// An example value in this format is 2020-01-31 13:45:00.000Z.
		/// </summary>
		NewDateFormat,		// string DateTime value in the UTC Standard (yyyy-MM-dd HH:mm:ss.fffZ)
		Date,
		Ignore,
		Standard = None,
		ValueSetWithNewItem = 10,
	}
}
