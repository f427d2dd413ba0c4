using System;
using System.Collections;
using System.Drawing;

namespace WeltaRia.Data
{
	/// <summary>
	/// Represents a FavoriteProduct and its children on the tree.
	/// </summary>
	[Serializable]
    [Obsolete]
    public class FavoriteProductNode : TreeNode
    {
	    private int favoriteID;
	    private ArrayList children;

	    /// <summary>
	    /// Children stays null until assigned.
	    /// </summary>
	    public FavoriteProductNode()
		{
			this.nodeType = TreeNodeType.FavoriteProduct;
		}

		/// <summary>
		/// Gets or Sets the parent of the favorite.
		/// </summary>
		/// <value>Returns the parent of the favorite.</value>
        public new TreeNode Parent
		{
			get{return base.Parent;}
			set{base.Parent = value;}
		}

		/// <summary>
		/// Gets or Sets the NodeType of the favorite.
		/// </summary>
		/// <value>Returns the NodeType of the favorite.</value>
        public new TreeNodeType NodeType
		{
			get{return base.NodeType;}
			set{base.NodeType = value;}
		}

		/// <summary>
		/// Gets or Sets the displayname of the favorite.
		/// </summary>
		/// <value>Returns the displayname of the favorite.</value>
        public new string DisplayName
		{
			get{return base.DisplayName;}
			set{base.DisplayName = value;}
		}

		/// <summary>
		/// Gets or Sets the treeicon of the favorite.
		/// </summary>
		/// <value>Returns the treeicon of the favorite.</value>
        public new Bitmap TreeIcon
		{
			get{return base.TreeIcon;}
			set{base.TreeIcon = value;}
		}

		/// <summary>
		/// Gets or Sets the children of the favorite.
		/// </summary>
		/// <value>Returns the children of the favorite.</value>
        public ArrayList Children
		{
			get{return this.children;}
			set{this.children = value;}
		}

		/// <summary>
		/// Gets or Sets the unique identifier of the favorite.
		/// </summary>
		/// <value>Returns the unique identifier of the favorite.</value>
		public int FavoriteID
		{
			get{return this.favoriteID;}
			set{this.favoriteID = value;}
		}

	}
}
