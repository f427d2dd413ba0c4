using System;
using System.Windows;
using System.Windows.Controls;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    internal class ContextMenuHelper
    {
        /// <summary>
        /// (ZALDETIA) Reference to the CombinedProductSelectionAndDECConfiguration.
        /// </summary>
        CombinedProductSelectionAndDECConfiguration m_oConfiguration = null;

        /// <summary>
        /// (ZALDETIA) Constructor.
        /// </summary>
        public ContextMenuHelper(CombinedProductSelectionAndDECConfiguration configuration)
        {          
            m_oConfiguration = configuration;            
        }

        public void AddContextMenu(FrameworkElement element, RoutedEventHandler handler, string headerText)
        {
            if (m_oConfiguration != null 
                && element != null)
            {                
                ContextMenu context;

                MenuItem oMenuItem = new MenuItem();

                // DEC Task #492.
                if (element.ContextMenu != null)
                {
                    // DEC task #492 - always add to a shared menu.

                    context = element.ContextMenu; 

                    // Don't add in multiple cases.
                    foreach (MenuItem oItem in context.Items)
                    {
                        if ((string)oItem.Header == headerText)
                            return;
                    }
                }
                else
                {
                    context = new ContextMenu();
                }                

                oMenuItem.Header = headerText;
                oMenuItem.Click += new RoutedEventHandler(handler);
                context.Items.Add(oMenuItem);

                // DEC Task #492 - only create when first time here.
                if (element.ContextMenu == null)
                {
                    element.ContextMenu = context;
                }
            }
        }
    }

    #region Helper Classes

    /// <summary>
    /// (ZALDETIA) Declares the result of the prod node image overlay.
    /// </summary>
    internal class ProdNodeImageOverlayResult : IOperationResult
    {
        #region Properties

        public bool Success
        {
            get;
            private set; // Use constructor!
        }

        public string Message
        {
            get;
            private set; // Use constructor!
        }

        public string ImageFileLocation
        {
            get;
            set;
        }

        #endregion

        #region Constructor(s)

        public ProdNodeImageOverlayResult(bool success, string message)
        {
            this.Success = success;
            this.Message = message;
        }

        public ProdNodeImageOverlayResult (bool success, string message, string imageFileLocation)
        {
            this.Success = success;
            this.Message = message;
            this.ImageFileLocation = imageFileLocation;
        }

        #endregion // Constructor(s)
    }

    internal class BaseImageOverlaySearchCriteria : IImageOverlaySearchCriteria
    {
        #region Properties

        public int BrandId
        {
            get;
            private set;
        }

        public int TreeNodeId
        {
            get;
            private set;
        }

        public InTreeTypes NodeType
        {
            get;
            private set;
        }

        #endregion // Properties

        #region Constructor(s)

        public BaseImageOverlaySearchCriteria(int brandId, int treeNodeId, InTreeTypes nodeType)
        {
            this.BrandId = brandId;
            this.TreeNodeId = treeNodeId;
            this.NodeType = nodeType;
        }

        #endregion // Constructor(s)
    }
    internal class WindowSetSearcher : IImageOverlaySearcher
    {
        #region Methods
        
        public IImageOverlaySearchCriteria GetImageOverlaySearchData(AnswerControlWPF answerControl)
        {
            if (answerControl == null)
            {
                throw new ArgumentNullException("answerControl");
            }

            if (answerControl.AnswerTag == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag cannot be null.");                
            }
            if (answerControl.AnswerTag.ProductTreeImage == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag.ProductTreeImage cannot be null."); 
            }

            WindowSetImages windowSetImages = answerControl.AnswerTag.ProductTreeImage as WindowSetImages;

            if (windowSetImages != null)
            {
                return new BaseImageOverlaySearchCriteria(windowSetImages.BrandID, windowSetImages.WindowSetID, InTreeTypes.WinSet);
            }

            return null;
        }

        #endregion
    }

    internal class TreeNodeSearcher : IImageOverlaySearcher
    {
        #region Methods
        
        public IImageOverlaySearchCriteria GetImageOverlaySearchData(AnswerControlWPF answerControl)
        {
            if (answerControl == null)
            {
                throw new ArgumentNullException("answerControl");
            }

            if (answerControl.AnswerTag == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag cannot be null.");
            }

            if (answerControl.AnswerTag.TreeNode == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag.TreeNode cannot be null.");
            }

            return new BaseImageOverlaySearchCriteria(answerControl.AnswerTag.TreeNode.BrandID, answerControl.AnswerTag.TreeNode.ID , InTreeTypes.Prod);
        }

        #endregion
    }

    internal class BrandNodeSearcher : IImageOverlaySearcher
    {
        #region Methods

        public IImageOverlaySearchCriteria GetImageOverlaySearchData(AnswerControlWPF answerControl)
        {
            if (answerControl == null)
            {
                throw new ArgumentNullException("answerControl");
            }

            if (answerControl.AnswerTag == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag cannot be null.");                
            }

            if (answerControl.AnswerTag.TreeNode == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag.TreeNode cannot be null.");                 
            }

            if (answerControl.Question == null)
            {
                throw new Exception("AnswerControlWPF.Question cannot be null.");
            }

            int treeNodeId = -1;
            if (answerControl.Question.TreeNode != null
                && answerControl.Question.TreeNode.NodeType == TreeNodeType.Dimension
                && answerControl.AnswerTag.TreeNode.NodeType == TreeNodeType.SeriesFamily)
            {
                treeNodeId = answerControl.Question.TreeNode.ID;
            }

            return new BaseImageOverlaySearchCriteria(answerControl.AnswerTag.TreeNode.BrandID, treeNodeId, InTreeTypes.Brand);
        }

        #endregion
    }
     
    internal class SeriesFamilyNodeSearcher : IImageOverlaySearcher
    {
        #region Methods

        public IImageOverlaySearchCriteria GetImageOverlaySearchData(AnswerControlWPF answerControl)
        {
            if (answerControl == null)
            {
                throw new ArgumentNullException("answerControl");
            }

            if (answerControl.AnswerTag == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag cannot be null.");
            }
            if (answerControl.AnswerTag.TreeNode == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag.TreeNode cannot be null.");
            }
            
            NormalTreeNode oNode = answerControl.AnswerTag.TreeNode as NormalTreeNode;
            if (oNode == null)
            {
                throw new Exception("AnswerControlWPF.AnswerTag.TreeNode must be a NormalTreeNode");
            }

            if (!(oNode.Tag is GpsSeriesFamilyNodeData))
            {
                throw new Exception("AnswerControlWPF.AnswerTag.TreeNode.Tag must contain the series family ID");
            }
            int seriesFamilyId = ((GpsSeriesFamilyNodeData)oNode.Tag).SeriesFamilyID;            

            return new BaseImageOverlaySearchCriteria(((TreeNode)oNode).BrandID, seriesFamilyId, InTreeTypes.ProdGpsSearch);
        }

        #endregion
    }

    #endregion
}
