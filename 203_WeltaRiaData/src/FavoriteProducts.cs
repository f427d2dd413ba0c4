/*
 * Holds a favorite product's id, name, unit XML, brand and icon stream, and exposes them through
 * the tree-image and info-link contracts so the item can be shown in a product tree. The image
 * members forward to the stored icon and name, report no paths, and tag the item as a favorite
 * product. Each info-link string starts empty, and each Defined check is true only when its string
 * is neither null nor empty.
 */
using System;
using System.IO;

namespace WeltaRia.Data
{
	/// <summary>
	/// Summary description for FavoriteProducts.
	/// </summary>
    [Obsolete]
    public class FavoriteProducts: MarshalByRefObject, IProductTreeImage, IInfoLinkEntity
    {
		#region fields
        private int favoriteProductID;
        private Stream productIcon;
        private string sProductName;        
        private string sUnitXML;
        private int m_iBrandID;
		#endregion

		#region properties
		public int FavoriteProductID
		{
			get { return favoriteProductID;}
			set { favoriteProductID = value;}
        }

        public string UnitXML
		{
			get { return sUnitXML;}
			set { sUnitXML = value;}
        }

		public Stream ProductIcon
		{
			get { return productIcon;}
			set { productIcon = value;}
        }

		public string ProductName
		{
			get { return sProductName;}
			set { sProductName = value;}
		}

		public int BrandID
		{
			get { return m_iBrandID; }
			set { m_iBrandID = value; }
		}

		#endregion


		#region IImage Members
		public Stream ImageStream
		{ 
			get
			{
                // Returns the same Stream object held in ProductIcon, so reading through either
                // property moves one shared stream position.
                return this.ProductIcon;
			}
		}

		public string ImageBasePath
		{
			// Both path members return null, so the picture for this item comes only from
			// ImageStream.
			get { return null; }
        }

		public string ImageRelativePath
		{
			get 
            {
			    return null;
			}
        }

	    public string DisplayName
		{
            get { return this.ProductName; }
		}

        public ProductTreeImageType Type
		{
			get { return ProductTreeImageType.FavoriteProduct;}
        }

	    /// <summary>
	    /// Starts as an empty string rather than null, so InfoLinkDefined is false until a URL is
	    /// assigned.
	    /// </summary>
	    public string InfoLinkURL { get; set; } = "";

        public string InfoLinkIconURL { get; set; } = "";

        public string InfoLinkToolTipMessage { get; set; } = "";

        /// <summary>
        /// Determines if InfoLinkURL has a valid length.
        /// </summary>
        /// <returns></returns>
        public bool InfoLinkDefined()
		{
			return !String.IsNullOrEmpty(this.InfoLinkURL);
		}

        /// <summary>
        /// Determines if the InfoLinkIconURL has a valid length.
        /// </summary>
        /// <returns></returns>
        public bool InfoLinkIconDefined()
		{
            return !String.IsNullOrEmpty(this.InfoLinkIconURL);
		}

        /// <summary>
        /// Determines if InfoLinkToolTipMessage has a valid length.
        /// </summary>
        /// <returns></returns>
		public bool InfoLinkToolTipMessageDefined()
		{
			return !String.IsNullOrEmpty(this.InfoLinkToolTipMessage);
		}
		#endregion

	}
}
