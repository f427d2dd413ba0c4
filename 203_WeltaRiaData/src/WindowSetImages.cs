using System;
using System.Drawing;
using System.IO;

namespace WeltaRia.Data
{
	/// <summary>
	/// Summary description for WindowSetImages.
	/// </summary>
	public class WindowSetImages : MarshalByRefObject, IProductTreeImage, IInfoLinkEntity
	{
        /// <summary>
        /// Defaults to true, so the number beside the graphic may show the width unless a caller
        /// turns this off.
        /// </summary>
        public WindowSetImages()
        {
            CanDisplayNumberWide = true;
        }

        /// <summary>
        /// Returning null gives this remoted object an unlimited lease, so it is not collected by
        /// remoting while a proxy still refers to it.
        /// </summary>
        public override Object InitializeLifetimeService()
        {
            return null;
        }

		public int WindowSetID { get; set; }

        public int Order { get; set; }

        public Stream Image { get; set; }

        public string Name { get; set; }

        public int BrandID { get; set; }

        /// <summary>
        /// TRUE means that the number that appears next to the graphic
        /// could be displaying the image's width, depending on the
        /// graphicscount string.
        /// FALSE means the number that appears next to the graphic could never
        /// display the image's width, even if it may have the same value
        /// as the width.
        /// </summary>
        public bool CanDisplayNumberWide { get; set; }

		#region IProductTreeImage Members
		/// <summary>
		/// Returns the same Stream as Image, not a copy; reading it moves the shared position.
		/// </summary>
		public Stream ImageStream
		{ 
			get
			{
                return this.Image;
			}
		}

		/// <summary>
		/// Both paths are always null because the image comes from the stream instead.
		/// </summary>
		public string ImageBasePath
		{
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
            get { return this.Name; }
        }

        public ProductTreeImageType Type
		{
			get { return ProductTreeImageType.WindowSet;}
        }

	    /// <summary>
	    /// Initialised to empty strings, so the Defined checks start false.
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
