namespace WeltaRia.Data
{
	/// <summary>Enumeration  <see cref="SimpleBin.Price"/> roundFirst parameters</summary>
	public enum RoundFirst
	{
	/// <summary>Round height first.</summary>
	Height = 0,
	/// <summary>Round width first.</summary>
	Width = 1,
	
	/// <summary>
	/// Round height first, with Round All.
	/// </summary>
	HeightRoundAll = 2,
	/// <summary>
	///	Round width first, with Round All.
	///	</summary>
	WidthRoundAll = 3,

	/// <summary>Applies the rounding logic from a return of RoundHeight and RoundWidth, respectively.</summary>
	InterpolateAll = 4,

	/// <summary>No rounding is requested before the lookup.</summary>
	None = 5,
	NeitherRoundFirst = None
	}
}
