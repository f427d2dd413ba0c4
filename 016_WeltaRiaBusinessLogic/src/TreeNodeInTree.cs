using System;
using System.Collections.Concurrent;
using System.IO;
using System.Windows;
using System.Windows.Controls;

using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// This calls tracks the image information about system of systems tree nodes. This class implements the IProductTreeImage interface 
    /// so this information can be passed to the RenderControl Product Tree tool.
    /// </summary>
    public class TreeNodeInTree : IProductTreeImage, IInfoLinkEntity
    {
        /// <summary>
        /// Object to help clients verify the tree node having the problem is in fact a System of System tree
        /// To perform the actual verification, compare the NodeType attribital of the TreeViewItem with ConfiguratorBL.const_SysOfSys_TreeNodeType
        /// </summary>
        public TreeViewItem TreeNode { get; set; }

        #region IProductTreeImage Members

        /* If switching between different image types (e.g. stream or absolute file path), also search and 
         * modify the GetTreeNodeImageSource() method of RcCatalogAssemblyWorkspace (RenderControls) that grabs
         * the image */

        public System.IO.Stream ImageStream { get { return null; }  }
        /// <summary>
        /// ImageStream always returns null, so the image is found only through these base and
        /// relative paths.
        /// </summary>
        public string ImageBasePath { get; set; }
        public string ImageRelativePath { get; set; }

        #endregion

        #region IProductTreeEntity Members

        /// <summary>
        /// Text shown for this node in the product tree view.
        /// </summary>
        public string DisplayName { get; set; }
        /// <summary>
        /// Image type the tree tool uses when it picks how to draw this node's picture.
        /// </summary>
        public ProductTreeImageType Type { get; set; }

        #endregion

        #region IInfoLinkEntity Members

        /// <summary>
        /// Backing fields start as empty strings rather than null, so the Defined checks report
        /// false until a value is assigned.
        /// </summary>
        string _InfoLinkUrl = "";
        public string InfoLinkURL
        {
            get
            {
                return _InfoLinkUrl;
            }
            set
            {
                _InfoLinkUrl = value;
            }
        }

        /// <summary>
        /// Icon shown beside the info link; checked on its own, so an icon can be set without a
        /// link URL.
        /// </summary>
        string _InfoLinkIconURL = "";
        public string InfoLinkIconURL
        {
            get
            {
                return _InfoLinkIconURL;
            }
            set
            {
                _InfoLinkIconURL = value;
            }
        }

        /// <summary>
        /// Tooltip text for the info link, also checked on its own through
        /// InfoLinkToolTipMessageDefined.
        /// </summary>
        string _InfoLinkToolTipMessage = "";
        public string InfoLinkToolTipMessage
        {
            get
            {
                return _InfoLinkToolTipMessage;
            }
            set
            {
                _InfoLinkToolTipMessage = value;
            }
        }

        /// <summary>
        /// Returns true if the InfoLinkURL property has a defined (non-empty) value
        /// </summary>
        public bool InfoLinkDefined()
        {
            // Null and empty both count as undefined, since a setter can still store null.
            return !string.IsNullOrEmpty(InfoLinkURL);
        }

        /// <summary>
        /// Returns true if the InfoLinkIconURL property has a defined (non-empty) value
        /// </summary>
        public bool InfoLinkIconDefined()
        {
            return !string.IsNullOrEmpty(InfoLinkIconURL);
        }

        /// <summary>
        /// Returns true if the InfoLinkToolTipMessage property has a defined (non-empty) value
        /// </summary>
        public bool InfoLinkToolTipMessageDefined()
        {
            return !string.IsNullOrEmpty(InfoLinkToolTipMessage);
        }

        #endregion
    }
}
