namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum ProductionStatus
	{
		None,
		InProduction,
		Produced,
		Unlocked = None,
		Locked = InProduction,
		Dupontized = Produced + 1
	}
}
