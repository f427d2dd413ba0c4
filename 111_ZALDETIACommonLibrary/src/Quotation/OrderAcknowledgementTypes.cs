namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum OrderAcknowledgementTypes
	{
        None,
        ShortEmail,
        LongEmail,
        FaxLongForm,
        FaxShortForm,
        EDI
	}
}
