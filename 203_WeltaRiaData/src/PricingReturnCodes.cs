namespace WeltaRia.Data
{
	/// <summary><see cref="SimpleBin.Price"/> Return Code</summary>
	public enum PricingReturnCodes
	{
	/// <summary>No Round</summary>
	NoRound = 0,

	/// <summary>Round Width</summary>
	RoundWidth  = 1,

	/// <summary>Round Height</summary>
	RoundHeight = 2,

	/// <summary>Round All</summary>
	RoundAll = 3,

	/// <summary>No Round Height</summary>
	NoRoundHeight = 4,

	/// <summary>No Round Width</summary>
	NoRoundWidth = 5,

	/// <summary>No Round All</summary>
	NoRoundAll = 6,
	Error,
	ErrorAlreadyReported,
	ExactMatch,
	RoundExact,
	RoundUp,
	Nearest,
	Next,
	Previous,
	NoMatch,
	BestFit,
	AttrDimClosest1,
	AttrDimClosest2,
	AttrDimRoundUp1,
	DimAreaExactMatch,
	InvalidWidthHeight,
	NoDimPricingPointExtrapolation,
	NoDimPricingPointExtrapolation_DiagNotFound,
	PriceBookHoleOrNoInterpolationPoints,
	// A lookup result the PK libraries name, which has no code here (appended).
	Secondary = 25
	}
}
