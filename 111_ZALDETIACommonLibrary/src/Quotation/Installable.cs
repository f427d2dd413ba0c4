namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Whether a line can be installed, or is itself an install line.
	/// </summary>
	public enum Installable
	{
		NotInstallable,
		Installable,
		IsInstallaLine,
		InstallableAlternate,
		NotSet,
		Subcontract,
		Service,
		Both,
		Part,
		// Named by 152's helpers (ZALDETIA.HelperClasses).
		Installation = 9,
		SERVICE_ADDER = 10,
		// Named by 233's global changes: the install line itself; install/ship and sell/install lines.
		InstallationItem = IsInstallaLine,
		InstallShip = 11,
		SellInstall = 12,
		ServiceAppointment = 13,
		// Named by 123 (BaseQuoteHeader).
		Install = 14,
		// Named by 009 (Form1).
		AsCredit = 15, SeparatePrice, SubItem,
		Yes,
		// Named by 194 (ResourceScheduling's service detail: install lines apart from installable ones).
		Choice = 19,
		Included = 20,
		InstallationLine = 21,
		UserOptional = 22,
		// Named by 070 (LineItemInfo: whether the line can take an install).
		Unavailable = 23,
		No = 24,
		Unknown = 25,
	}
}
