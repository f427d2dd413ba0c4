using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
	/// <summary>
	/// Represents a Window Set TreeNode.
	/// </summary>
	[System.Serializable]
	public class WindowSetTreeNode: TreeNode, ProductGroupInterface
	{
		/// <summary>
		/// Defaults to the enum's zero value until set.
		/// </summary>
		private FilteringTypes m_eFilterType;

		/// <summary>
		/// Null means no product group is active for this window set.
		/// </summary>
		private clsProductGroup m_oActiveProductGroup = null;

		public WindowSetTreeNode()
		{
			// Sets the internal field directly, bypassing the public NodeType setter.
			this.nodeType = TreeNodeType.Windowset;
		}

		internal int windowsetID;

		/// <summary>
		/// Gets or Sets the order of the treenode.
		/// </summary>
		/// <value>Returns the order of the tree node.</value>
		public new int Order
		{
			get{return base.Order;}
			set{base.Order = value;}
		}

		/// <summary>
		/// Gets or Sets the parent of the treenode.
		/// </summary>
		/// <value>Returns the parent of the tree node.</value>
		public new TreeNode Parent
		{
			get{return base.Parent;}
			set{base.Parent = value;}
		}
		
		/// <summary>
		/// Gets or Sets the NodeType of the treenode.
		/// </summary>
		/// <value>Returns the NodeType of the tree node.</value>
		public new TreeNodeType NodeType
		{
			get{return base.NodeType;}
			set{base.NodeType = value;}
		}

		/// <summary>
		/// Gets or Sets the displayname of the treenode.
		/// </summary>
		/// <value>Returns the displayname of the tree node.</value>
		public new string DisplayName
		{
			get{return base.DisplayName;}
			set{base.DisplayName = value;}
		}

		/// <summary>
		/// Gets or Sets the treeicon of the treenode.
		/// </summary>
		/// <value>Returns the treeicon of the tree node.</value>
		public new System.Drawing.Bitmap TreeIcon
		{
			get{return base.TreeIcon;}
			set{base.TreeIcon = value;}
		}

		/// <summary>
		/// Gets or Sets the unique identifier for the window set.
		/// </summary>
		/// <value>Returns the unique identifier for the window set.</value>
		public int WindowSetID
		{
			get{return this.windowsetID;}
			set{this.windowsetID = value;}
		}


		#region ProductGroupInterface Members

		/// <summary>
		/// Gets or Sets the filter type for this WindowSet.
		/// </summary>
		public FilteringTypes FilterType
		{
			get
			{
				return this.m_eFilterType;
			}
			set
			{
				this.m_eFilterType = value;
			}
		}

		/// <summary>
		/// Gets/Sets the current active product group for this window set.
		/// </summary>
		public clsProductGroup ActiveProductGroup
		{
			get
			{
				return this.m_oActiveProductGroup;
			}
			set
			{
				this.m_oActiveProductGroup = value;
			}
		}
		#endregion
	}
}
