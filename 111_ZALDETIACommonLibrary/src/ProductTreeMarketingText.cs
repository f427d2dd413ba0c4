#region Using

using System;

#endregion Using

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Marketing text attached to a product tree node
    /// </summary>
    public class ProductTreeMarketingText
    {
        #region Constants

        private const int MaxDisplayOrder = 2;
        private const int MinDisplayOrder = 0;

        #endregion Constants

        #region Private Variables

        private int m_iDisplayOrder;

        #endregion Private Variables

        #region Public Properties

        /// <summary>
        /// Tree Nodes Primary Key
        /// </summary>
        /// <remarks>
        /// This is the tree node's primary key, not the key on the line in the data base.
        /// </remarks>
        public int TreeNodeID { get; private set; }

        /// <summary>
        /// Gets the Type of Node this is
        /// </summary>
        public InTreeTypes NodeType { get; private set; }

        /// <summary>
        /// Gets or Sets the Marketing Text Display Order number
        /// </summary>
        public int DisplayOrder
        {
            get
            {
                return m_iDisplayOrder;
            }
            set
            {
                PreConditionHelper.ArgumentIsOutOfRange(
                    value,
                    "Display Order cannot be less than 0 or greater than 2",
                    MinDisplayOrder,
                    MaxDisplayOrder
                    );
                m_iDisplayOrder = value;
            }
        }

        /// <summary>
        /// Gets the MarketingText string value
        /// </summary>
        public String Text { get; private set; }

        #endregion Public Properties

        #region Constructors

        public ProductTreeMarketingText(
            int treeNodeId,
            InTreeTypes nodeType,
            int displayOrder,
            String marketingText
            )
        {
            //validate
            PreConditionHelper.ArgumentIsOutOfRange(
                    treeNodeId,
                    "treeNodeId",
                    nodeType == InTreeTypes.RetailProductCategory ? -1 : 0,
                    null
                    );

            TreeNodeID = treeNodeId;
            NodeType = nodeType;
            DisplayOrder = displayOrder;
            Text = marketingText;
        }

        #endregion Constructors
    }
}
