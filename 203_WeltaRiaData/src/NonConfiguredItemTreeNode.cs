using System;

namespace WeltaRia.Data
{
	/// <summary>
	/// Represents a nonconfigured item on the tree.
	/// </summary>
	[Serializable]
	[Obsolete]
	public class NonConfiguredItemTreeNode: TreeNode
	{
		public NonConfiguredItemTreeNode()
		{
			// The type is fixed here so code switching on NodeType treats this node as a
			// nonconfigured part.
			this.nodeType = TreeNodeType.NonConfiguredPart;
		}

		private Guid partID;

        /// <summary>
        /// Gets or Sets the partid of the nonconfigured part.
        /// </summary>
        /// <value>Returns the partid of the nonconfigured part.</value>
        public Guid PartID
		{
			get{return this.partID;}
			set{this.partID = value;}
		}
	}
}
