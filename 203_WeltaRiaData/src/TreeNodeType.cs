namespace WeltaRia.Data
{
	using System;
	
	/// <summary>Enumeration TreeNodeType</summary>
	public enum TreeNodeType
	{
	/// <summary>Windowset</summary>
	Windowset = 0,
	
	///<summary>A non configured (but preconfigured) part</summary>
	NonConfiguredPart = 1,

	///<summary>Normal</summary>
	Normal = 2,

	/// <summary>FavoriteProduct</summary>
	[Obsolete] FavoriteProduct = 3,

	///<summary>A part tree</summary>
	PartTreeNode = 4,

	///<summary>Brand</summary>
	Brand = 5,

	/// <summary>Select Brands</summary>
	SelectBrands = 6,

	/// <summary>Product Category</summary>
	ProductCategory = 7,

	/// <summary>My Favorites</summary>
	MyFavorites = 8,

	/// <summary>Guided Product Selection</summary>
	GuidedProductSelection = 9,

	/// <summary>Series Family</summary>
	SeriesFamily = 10,
	WindowSet = Windowset
	}

}
