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
	    // Named by 059's window and door configurator (appended).
	    nomenclature = 5
	}
}
