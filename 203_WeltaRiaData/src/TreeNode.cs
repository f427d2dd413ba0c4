using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Drawing;

namespace WeltaRia.Data
{
    /// <summary>
    /// Summary description for TreeNode.
    /// </summary>
    [Serializable]
    public abstract class TreeNode : MarshalByRefObject
    {
        #region fields
        private string displayName;
        private TreeNode parent;
        private int id;
        private Bitmap treeIcon;
        /// <summary>
        /// Internal so subclasses in this assembly can set the type in their constructors without
        /// the public setter.
        /// </summary>
        internal TreeNodeType nodeType;

        private int order;

        private int m_iBrandID;

        /// <summary>
        /// A list of siblings. Used for deriving multiple 
        /// children on merge.
        /// </summary>
        private List<TreeNode> m_lSiblings;
        #endregion

        /// <summary>
        /// Defines an InfoLink that can appear at the end of a question in the tree.
        /// </summary>
        public InfoLinkDefaults QuestionInfoLink { get; set; }

        /// <summary>
        /// Defines an InfoLink that can appear at the end of an answer in the tree.
        /// </summary>
        public InfoLinkDefaults AnswerInfoLink { get; set; }

        /// <summary>
        /// A marketing text for this tree node.
        /// </summary>
        public string QuestionMarketingText
        {
            get
            {
                if (this.QuestionInfoLink != null)
                {
                    return this.QuestionInfoLink.InfoLinkToolTipMessage;
                }

                return null;
            }
        }

        /// <summary>
        /// The siblings list and both info links are created here so merge code can add siblings
        /// and read links without null checks.
        /// </summary>
        public TreeNode()
        {
            DisplayName = "";
            this.id = 0;
            this.order = 0;
            this.m_iBrandID = 0;
            this.m_lSiblings = new List<TreeNode>();

            // Initialize the info links for this tree node.
            this.QuestionInfoLink = new InfoLinkDefaults();
            this.AnswerInfoLink = new InfoLinkDefaults();
        }

        /// <summary>
        /// Null lease keeps the remoted node alive for as long as the process runs.
        /// </summary>
        public override Object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Stays Guid.Empty until AssignUniqueIdentifiers runs, so lookups by UUID before then
        /// match only empty-guid queries.
        /// </summary>
        public Guid UniqueID { get; set; }

        public string DisplayName
        {
            get { return displayName; }
            set { displayName = value; }
        }

        public TreeNode Parent
        {
            get { return parent; }
            set { parent = value; }
        }

        public Bitmap TreeIcon
        {
            get { return treeIcon; }
            set { treeIcon = value; }
        }

        public TreeNodeType NodeType
        {
            get { return nodeType; }
            set { nodeType = value; }
        }

        public int Order
        {
            get { return order; }
            set { order = value; }
        }

        public int ID
        {
            get { return id; }
            set { id = value; }
        }

        public int BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        public List<TreeNode> Siblings
        {
            get { return m_lSiblings; }
            set { m_lSiblings = value; }
        }

        /// <summary>
        /// Used for debugging.
        /// </summary>
        public bool HasBeenFiltered { get; set; }

        /// <summary>
        /// Returns the corresponding tree type for this tree node.
        /// </summary>
        /// <returns></returns>
        public InTreeTypes GetInTreeType()
        {
            // Defaults to the enum's zero value for node types not listed in the switch, such as
            // Brand or FavoriteProduct.
            var oInTreeType = new InTreeTypes();

            switch (this.NodeType)
            {
                case TreeNodeType.Windowset:
                    oInTreeType = InTreeTypes.WindowSet;
                    break;

                // Normal and guided-selection nodes both map to Question.
                case TreeNodeType.Normal:
                case TreeNodeType.GuidedProductSelection:
                    oInTreeType = InTreeTypes.Question;
                    break;

                case TreeNodeType.SeriesFamily:
                    oInTreeType = InTreeTypes.SeriesFamily;
                    break;
            }

            return oInTreeType;
        }

    }
}
