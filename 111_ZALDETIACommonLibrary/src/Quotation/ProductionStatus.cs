namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum ProductionStatus
	{
		None,
		InProduction,
		Produced,
		Dupontized = Produced + 1,
		// Named by 026 (Tracking: unlocking a line sends it back to materials planning).
		SCHEDULED,
		MATERIALSPLANNING,
		// Named by 009 (Form1).
		NA = 6, Released, ResearchRequired
	}
}
