namespace WeltaRia.Data
{
	using System;
	using System.IO;

	/// <summary> Defines ProductTreeImage implements by TreeNodeImageInfo class</summary>
	public interface IProductTreeImage : IInfoLinkEntity
	{
	/// <summary>
	/// Gets TreeNodeImageInfo Image Stream.
	/// </summary>
	Stream ImageStream
	{
		// The interface exposes only a getter and says nothing of who disposes the stream or
		// whether each read returns a new one.
		get;
	}

	/// <summary>
	/// Gets base path where ProductTreeImage is located
	/// </summary>
	string ImageBasePath
	{
		get;
	}

	/// <summary>
	/// Gets ProductTreeImage is relative path
	/// </summary>
	string ImageRelativePath
	{
		get;
	}

	/// <summary>
	/// Gets Image Display name
	/// </summary>
	string DisplayName
	{
		get;
	}

	/// <summary>
	/// Gets image type
	/// </summary>
	ProductTreeImageType Type
	{
		// ProductTreeImageType members have no explicit values, so removing or reordering any
		// member, including the obsolete FavoriteProduct, changes the numbers of the members after
		// it.
		get;
	}
	}

	/// <summary>
	/// all images type in product tree
	/// </summary>
	public enum ProductTreeImageType
	{
	/// <summary>
	/// Window Set Image
	/// </summary>
	WindowSet,
	
	/// <summary>
	/// favorite product with shim category
	/// </summary>
	[Obsolete] FavoriteProduct,

	/// <summary>
	/// normal product tree image
	/// </summary>
	TreeNode,

	/// <summary>
	/// part tree image
	/// </summary>
	PartTreeNode,
		
	/// <summary>
	/// Brand Image
	/// </summary>
	Brand,

	/// <summary>
	/// quickcode product image
	/// </summary>
	QuickCode,

	/// <summary>
	/// series family image
	/// </summary>
	SeriesFamily,
	    // Members the business logic names (appended).
	    Branch = 7,
	    BrandImage = 8,
	    CatalogGroupingTreeNodeImage = 9,
	    Category = 10,
	    GlobalProductSeries = 11,
	    Image = 12,
	    ModelPart = 13,
	    Nomenclature = 14,
	    ProductImage = 15,
	    Question = 16,
	    WebToken = 17,
	// Named by the configurator's screens (132).
	LegacyImageStreamBlob = 18
	}
}
