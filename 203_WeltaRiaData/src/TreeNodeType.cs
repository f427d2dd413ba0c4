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
	    // Members the business logic names (appended).
	    CatalogGroupingTreeNode = 11,
	    CatalogWindowSetTreeNode = 12,
	    Category = 13,
	    CategoryFolderNode = 14,
	    ConUnitNode = 15,
	    CustomCategory = 16,
	    Favorites = 17,
	    GpsSeriesFamily = 18,
	    GroupNode = 19,
	    GuidedProductSelectionGroupingTreeNode = 20,
	    GuidedSelectionGroup = 21,
	    HeaderGroup = 22,
	    Hierarchy = 23,
	    Nomenclature = 24,
	    NomenclatureGroup = 25,
	    PartNode = 26,
	    ProductCategorySelectionTab = 27,
	    ProductCategoryTreeNode = 28,
	    ProductGroupingTreeNode = 29,
	    ProductSelection = 30,
	    ProductSeriesCategory = 31,
	    RetailProductCategory = 32,
	    RootGroup = 33,
	    SeriesFamilyNode = 34,
	    Solution = 35,
	    VirtualRoot = 36,
	// Named by the configurator's screens (132).
	FilterMyFavorite = 37,
	    // Named by the configurator's image overlay searchers (132).
	    Dimension = 38,
	    // Named by the configurator's screens (132).
	    BranchQuestion = 39,
	    FinalSelection = 40,
	    ModelBrand = 41,
	    // A window's node, which 132's configurator tells from a windowset's (appended).
	    Window = 42
	}

}
