namespace ZALDETIA.ApplicationObject
{
	/// <summary>
	/// Status icons for line items. Values are implicit ordinals, so inserting or reordering
	/// members changes the number of every member after it.
	/// </summary>
	public enum LineItemControlImages
	{
		NoNotes,
		HaveNotes,
		PreFinished,
		XPValueAddLineNotPresent,
		XPValueAddLinePresent,
		XPPA,
		XPBA,
		XPBF,
		HardError,
		SoftError,
		XPDontAllowCertify,
		XPDontAllowOrder,
		XPBackordered,
		XPNotBackordered,
		XPMfgStatusScheduled,
		XPMfgStatusInProduction,
		XPMfgStatusManufactured,
		XPMfgStatusShipped,
		XPMfgStatusInvoiced,
		XPMfgStatusCanceled,
		XPMfgStatusWaitingForParts,
		XPMfgStatusUnkown,
		XPOverride,
		XPMfgStatusBackordered,
		XPPriceUnLocked,
		XPPriceLocked,
		XPServiceOrder,
		XPMissingPK,
		XPInstallation,
		XPInstallationNo,
		XPHeldItems,
		XPHeldItemsNo,
		XPAttachment,
		XPNoAttachment,
		XPViewIcons,
		XPViewImage,
		XPSentToBackendSystem,
		XPNotSentToBackendSystem,
		XPExtendedWarranty,
		XPIsRemake,
		Assessment,
		// The name the master table images use for an item with no image of its own (GetLineItemImage gives null).
		PayToAddTreeViewItem,
		// Named by 232's line item rows (the image zoom icon, the repriced line and special unit drawing icons).
		ImageZoom = PayToAddTreeViewItem + 1,
		ImageZoomSkip,
		RepricedLineIcon,
		SpecialUnitDrawingSet
	}
}
