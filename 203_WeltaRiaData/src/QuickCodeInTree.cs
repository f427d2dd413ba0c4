using System;
using System.IO;

namespace WeltaRia.Data
{
	/// <summary>
	/// Represents a QuickCode that appears in the tree.
	/// </summary>
	public class QuickCodeInTree: IProductTreeImage, IInfoLinkEntity
	{
		public QuickCode QuickCode { get; set; }

		#region IProductTreeImage Members

		#region IInfoLinkEntity Members

		/// <summary>
		/// Always null: a quick code carries no image stream, so callers must fall back to the base
		/// and relative paths.
		/// </summary>
		public Stream ImageStream
		{ 
			get
			{
				return null;
			}
		}

		public string ImageBasePath { get; set; }

		public string ImageRelativePath { get; set; }

	    public string DisplayName { get; set; }

	    /// <summary>
	    /// Fixed type lets code that only sees IProductTreeImage tell quick codes apart from window
	    /// sets and favourites.
	    /// </summary>
	    public ProductTreeImageType Type
		{
			get { return ProductTreeImageType.QuickCode;}
		}

		/// <summary>
		/// Info link fields start as empty strings, so the Defined checks below return false until
		/// a value is set.
		/// </summary>
		string _InfoLinkUrl = "";
		public string InfoLinkURL
		{
			get {return _InfoLinkUrl;}
			set {_InfoLinkUrl = value;}
		} // InfoLinkURL

		string _InfoLinkIconURL = "";
		public string InfoLinkIconURL
		{
			get { return _InfoLinkIconURL;}
			set { _InfoLinkIconURL = value;}
		} // InfoLinkIconURL

		string _InfoLinkToolTipMessage = "";
		public string InfoLinkToolTipMessage
		{
			get { return _InfoLinkToolTipMessage;}
			set { _InfoLinkToolTipMessage = value;}
		} // InfoLinkToolTipMessage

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
		#endregion
	}

}
