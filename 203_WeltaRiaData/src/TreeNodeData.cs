using System;
using System.Collections.Generic;
using System.Drawing;

namespace WeltaRia.Data
{
    /// <summary>
    ///     Summary description for TreeNodeData.
    /// </summary>
    public class TreeNodeData
    {
        #region private fields

        private int m_iID;
        private TreeNodeDataTypes m_eType;
        private int m_iBrandID;

        // A list of siblings of this tree node.
        private List<TreeNodeData> m_lSiblings = new List<TreeNodeData>();

        #endregion private fields

        /// <summary>
        /// Gets or sets DAK ID.
        /// </summary>
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        /// <summary>
        /// Gets or sets DAK Type.
        /// </summary>
        public TreeNodeDataTypes TreeNodeDataType
        {
            get { return m_eType; }
            set { m_eType = value; }
        }

        /// <summary>
        /// Gets or sets Brand ID.
        /// </summary>
        public int BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        /// <summary>
        /// Gets or sets the list of Siblings.
        /// </summary>
        public List<TreeNodeData> Siblings
        {
            get { return m_lSiblings; }
            set { m_lSiblings = value; }
        }

        public string ImageRelativePath { get; set; }

        public Bitmap TreeIcon { get; set; }

        /// <summary>
        /// Adds the list of tree node siblings. Required
        /// because TreeNode does not derive from TreeNodeData.
        /// </summary>
        /// <param name="lSiblings">Tree Node sibling list.</param>
        /// <param name="eType">Type to set.</param>
        public void AddSiblings(List<TreeNode> lSiblings, TreeNodeDataTypes eType)
        {
            if (lSiblings != null)
            {
                // Recreates the list if a caller had set Siblings to null.
                if (m_lSiblings == null)
                {
                    m_lSiblings = new List<TreeNodeData>();
                }

                foreach (TreeNode oSibling in lSiblings)
                {
                    TreeNodeData oTND = new TreeNodeData();
                    oTND.TreeNodeDataType = eType;
                    oTND.ID = oSibling.ID;
                    oTND.BrandID = oSibling.BrandID;

                    m_lSiblings.Add(oTND);
                }
            }
        }
    }
}
