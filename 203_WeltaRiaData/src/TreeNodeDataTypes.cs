namespace WeltaRia.Data
{
	using System;
	
	/// <summary>Enumeration TreeNodeDataTypes</summary>
	public enum TreeNodeDataTypes
	{
	/// <summary>Tree</summary>
	Tree = 0,
		
	/// <summary>Windowset</summary>
	WindowSet = 1,
	
	///<summary>FavoriteProduct</summary>
	[Obsolete] FavoriteProduct = 2,
	
	///<summary>Brand</summary>
	Brand = 3,
	    // Members the business logic names (appended).
	    Closed = 4,
	    // 165's name for a tree node that is not a brand's.
	    Normal = Tree,
	    // 165's name for a brand's node: a folder of the brand's product lines, with the brand's image and no windowsets.
	    Folder = Brand,
	    // Named by 059's window and door configurator (appended).
	    nomenclature = 5,
	    window = WindowSet
	}
}
