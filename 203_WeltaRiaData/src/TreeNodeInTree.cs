using System.Windows.Controls;
using System.Windows;
using System.IO;
using WeltaRia.Data;

namespace WeltaRia.Data
{
    //It implements IProductTreeImage but not with the image Url
    public class TreeNodeInTree : IProductTreeImage, IInfoLinkEntity
    {
        /// <summary>
        /// Associates this data object with its WPF tree item; nothing in this class sets or reads
        /// it.
        /// </summary>
        public TreeViewItem TreeNode { get; set; }

        #region IProductTreeImage Members

        /// <summary>
        /// Always returns null, so callers must locate the image through ImageBasePath and
        /// ImageRelativePath instead of a stream.
        /// </summary>
        public System.IO.Stream ImageStream
        {
            get { return null; }
        }

        public string ImageBasePath { get; set; }

        public string ImageRelativePath { get; set; }

        public string DisplayName { get; set; }

        public ProductTreeImageType Type { get; set; }
        #endregion

        #region IInfoLinkEntity Members
        /// <summary>
        /// Starts as an empty string rather than null, so reads return "" until assigned; null can
        /// still be set later.
        /// </summary>
        private string _InfoLinkUrl = "";
        public string InfoLinkURL
        {
            get { return _InfoLinkUrl; }
            set { _InfoLinkUrl = value; }
        }

        private string _InfoLinkIconURL = "";
        public string InfoLinkIconURL
        {
            get { return _InfoLinkIconURL; }
            set { _InfoLinkIconURL = value; }
        }

        private string _InfoLinkToolTipMessage = "";
        public string InfoLinkToolTipMessage
        {
            get { return _InfoLinkToolTipMessage; }
            set { _InfoLinkToolTipMessage = value; }
        }


        /// <summary>
        /// Returns true if the definition of this entity define an InfoLink
        /// </summary>
        public bool InfoLinkDefined()
        {
            // Treats both null and "" as undefined, so an assigned null reports no InfoLink.
            return (!string.IsNullOrEmpty(this.InfoLinkURL));
        }

        /// <summary>
        /// Returns true if the definition of this entity define an InfoLink Icon
        /// </summary>
        public bool InfoLinkIconDefined()
        {
            return (!string.IsNullOrEmpty(this.InfoLinkIconURL));
        }

        /// <summary>
        /// Returns true if the definition of this entity define a Tooltip message
        /// </summary>
        public bool InfoLinkToolTipMessageDefined()
        {
            return (!string.IsNullOrEmpty(this.InfoLinkToolTipMessage));
        }
        #endregion

    }
}
