using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;

namespace WeltaRia
{
	public class ZALDETIAMultiSelectTreeView : TreeView
	{
		private ArrayList m_alSelectedNodes;
		private ProjectControlTree m_oPCT;
		private List<ZALDETIAProjectTreeNodeType> m_lSelectableNodeTypes;
		private TreeNode m_oFirstNode;
		private bool m_bCancelClickEvent;

		public ZALDETIAMultiSelectTreeView()
			: base()
		{
			m_alSelectedNodes = new ArrayList();
			m_lSelectableNodeTypes = new List<ZALDETIAProjectTreeNodeType>();
			m_bCancelClickEvent = false;
		}

        #region Properties

        public ArrayList SelectedNodes
        {
            get
            {
                return m_alSelectedNodes;
            }
            set
            {
                // Old nodes are unpainted before the list is cleared, otherwise they would keep
                // the highlight colours.
                UnPaintNodes(m_alSelectedNodes);
                m_alSelectedNodes.Clear();
                if (value != null)
                {
                    // Nodes are copied into the existing list rather than adopting the caller's
                    // list, so later edits to either list stay separate.
                    foreach (TreeNode o in value)
                    {
                        m_alSelectedNodes.Add(o);
                    }
                    PaintNodes(m_alSelectedNodes);
                }

            }
        }

		public List<ZALDETIAProjectTreeNodeType> SelectableNodeTypes
		{
			get { return m_lSelectableNodeTypes; }
			set { m_lSelectableNodeTypes = value; }
		}

		public ProjectControlTree ParentProjectControlTree
		{
			get { return m_oPCT; }
			set { m_oPCT = value; }
		}
        #endregion

        #region Paint Methods

        /// <summary>
        /// for use after selecting a multiselect node, if tree is focus lost then the tree reset the selected node's
        /// colors to dark blue, this method resets them so they appear selected on focus lost
        /// </summary>
        public void PaintSelectedNodes()
        {
			foreach(TreeNode node in m_alSelectedNodes)
			{
                node.BackColor = SystemColors.Highlight;
                node.ForeColor = SystemColors.HighlightText;
			}
        }


        #endregion

        #region Helper Methods


		/// <summary>
		/// Returns null unless both nodes climb to the same node, which keeps a Shift range within
		/// one group.
		/// </summary>
		private TreeNode GetSharedParent(TreeNode nodeOne, TreeNode nodeTwo)
		{
			TreeNode sharedParent = null;
			TreeNode outerParentOne = GetOuterParent(nodeOne);
			TreeNode outerParentTwo = GetOuterParent(nodeTwo);

			if (outerParentOne.Equals(outerParentTwo))
				sharedParent = outerParentOne;

			return sharedParent;
		}


		/// <summary>
		/// Climbs while the parent's Tag has the same node type as the child. Every ancestor
		/// reached must have a parent and a ProjectControlNodeStruct Tag, or the cast or the Parent
		/// lookup fails.
		/// </summary>
		private TreeNode GetOuterParent(TreeNode child)
		{
			TreeNode parent = child.Parent;
			ProjectControlNodeStruct struPNSParent = (ProjectControlNodeStruct)parent.Tag;
			ProjectControlNodeStruct struPNSChild = (ProjectControlNodeStruct)child.Tag;

			while (struPNSParent != null)
			{
				if (struPNSParent.eZALDETIANodeType != struPNSChild.eZALDETIANodeType)
					break;
				
				parent = parent.Parent;
				struPNSParent = (ProjectControlNodeStruct)parent.Tag;
			}

			return parent;
		}


		/// <summary>
		/// Adds the node and then all its descendants depth first, so the list follows the order
		/// the tree shows when expanded. The counter is passed by value and changes nothing the
		/// caller sees.
		/// </summary>
		private void AddNodeToList(TreeNode node, int counter, List<TreeNode> treeNodes)
		{
			//	set node index and counter then add node
			treeNodes.Add(node);
			counter++;
			//	go to child nodes
			foreach (TreeNode node_child in node.Nodes)
			{
				AddNodeToList(node_child, counter, treeNodes);
			}
		}
		#endregion

		#region TreeViewOverrides


		/// <summary>
		/// Fires before SelectedNode is changed, use to permit multiselect with ctrl(+shift?)
		/// </summary>
		/// <param name="e">TreeVewCancelEventArgs</param>
		protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
		{
			base.OnBeforeSelect(e);

			// is next node selected with ctrl
			bool controlDown = Control.ModifierKeys == Keys.Control;

			// is next node selected with shift
			bool shiftDown = Control.ModifierKeys == Keys.Shift;

			//	this condition is for deselecting selected nodes
			if (!m_bCancelClickEvent)
			{
				//	ctrl click on a selected node will deselect it
				//	there's a corner issue that we won't deal with
				//	at this point: deselecting when it's still needed
				//	to handle shift select after ctrl removes the first node from the list
				if (controlDown)
				{
					if (m_alSelectedNodes.Contains(e.Node))
					{
						// The last selected node is never removed by Ctrl-click, so at least one
						// node stays selected.
						if (m_alSelectedNodes.Count > 1)
						{
							UnpaintNode(e.Node);
							e.Cancel = true;
							m_alSelectedNodes.Remove(e.Node);
							SelectedNode = null;
							// The removed node becomes the anchor so a following Shift-click can
							// range from it.
							m_oFirstNode = e.Node;
						}
					}
				}
			}
			else
			{
				m_bCancelClickEvent = false;
				e.Cancel = true;
			}
		}


		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			//	get the node
			//	catch the null node event
			TreeNode node = GetNodeAt(e.X, e.Y);

			//	ignore the next selection event
			if (node == null)
			{
				// A click on empty space would otherwise let the tree move the selection on its
				// own.
				m_bCancelClickEvent = true;
				return;
			}

			#region handlers
				//	is next node selected with ctrl
			bool controlDown = Control.ModifierKeys == Keys.Control;

				//	is next node selected with shift
			bool shiftDown = Control.ModifierKeys == Keys.Shift;

			//	a plain left click, or a right click on an unselected node,
			//	resets the selection to the clicked node
			bool bNavigateNormally = false;
			if (!controlDown && !shiftDown && e.Button == MouseButtons.Left)
			{
				bNavigateNormally = true;
			}
			// A right-click inside the selection keeps it, so a context menu can act on all
			// selected nodes.
			if (e.Button == MouseButtons.Right && !m_alSelectedNodes.Contains(node))
			{
				bNavigateNormally = true;
			}
			if (bNavigateNormally)
			{
				//	deselect previous selections
				UnPaintNodes(m_alSelectedNodes);
				//	dump the old selections so new ones are correctly setup
				m_alSelectedNodes.Clear();

				//	setup selection graphics and storage
				PaintNode(node);
				m_alSelectedNodes.Add(node);

				//	save the selected node for future mouse clicks with shift held down
				m_oFirstNode = node;
				SelectedNode = node;
			}

			#endregion

			//	ctrl click a selected node and deselect it
			if (controlDown)
			{
				if (m_alSelectedNodes.Contains(node))
				{
					if (m_alSelectedNodes.Count > 1)
						if (e.Button == MouseButtons.Left)
						{
							UnpaintNode(node);
							m_bCancelClickEvent = true;
							m_alSelectedNodes.Remove(node);
							SelectedNode = null;
							// Setting this flag stops OnBeforeSelect from selecting the node again
							// after it has been removed.
							m_oFirstNode = node; // so we can permit a shift-ctrl+click rather than have to use two clicks
						}
				}
			}
		}


		/// <summary>
		/// fires after selectednode is changed, if ctrl is down then we have another selection to process
		/// </summary>
		/// <param name="e">TreeViewEventArgs</param>
		protected override void OnAfterSelect(TreeViewEventArgs e)
		{
			//	is next node selected with ctrl
			bool controlDown = Control.ModifierKeys == Keys.Control;

			//	is next node selected with shift
			bool shiftDown = Control.ModifierKeys == Keys.Shift;

			//	if neither control nor shift is down
			//	call the base and return
			if (!controlDown && !shiftDown)
			{
				base.OnAfterSelect(e);
				return;
			}

			//	placeholders for nodes to add (b)
			//	and nodes to remove (f)
			ArrayList b = new ArrayList();
			ArrayList f = new ArrayList();

			//	handling for inconsistent node types
			bool nodeError = false;

			//  test new node type
			if (!IsNodeTypeSelectable(e.Node))
				nodeError = true;

			//	test new node type vs old node type
			if (m_alSelectedNodes.Count > 0)
			{
				// A new node must match the type of the first selected node; a mismatch replaces
				// the selection rather than mixing types.
				if (!IsNodeTypeConsistent(e.Node, (TreeNode)m_alSelectedNodes[0]))
					nodeError = true;
			}

			if (!nodeError && controlDown)
			{
				//	reset the anchor node
				m_oFirstNode = e.Node;

				// Ctrl on a node that is already selected adds nothing, so no node goes into the
				// list twice.
				if (m_alSelectedNodes.Count == 0 || !m_alSelectedNodes.Contains(e.Node))
				{
					b.Add(e.Node);
					SelectedNode = e.Node;
				}
			}
			else if (!nodeError && shiftDown && m_oFirstNode != null) 
			{
				TreeNode sharedParent = GetSharedParent(m_oFirstNode, e.Node);

				if (sharedParent != null)
				{
					//	unselect all
					foreach (TreeNode node in m_alSelectedNodes)
					{
						f.Add(node);
					}

					//	gather all child nodes
					List<TreeNode> nodes = new List<TreeNode>();
					int depth = 0;

					// The shared parent's descendants are flattened in display order so the anchor
					// and the clicked node map to positions in one list.
					foreach (TreeNode node in sharedParent.Nodes)
					{
						//	maintaining the order of the preceeding and following items is the point of this hack
						depth = nodes.Count;
						AddNodeToList(node, depth, nodes);
					}

					int x = 0;
					int y = 0;
					ProjectControlNodeStruct struPNS = (ProjectControlNodeStruct)m_oFirstNode.Tag;
					Guid metaID = struPNS.ID;

					// If either node is absent from the list, its index stays 0 and the range
					// starts at the first node.
					for (int index = 0; index < nodes.Count; index++)
					{
						if (nodes[index].Equals(m_oFirstNode))
							x = index;
						if (nodes[index].Equals(e.Node))
							y = index;
					}

					int first = x;
					int last = y;

					//	validate switching from right to left
					if (first > last)
					{
						// Shift-clicking above the anchor swaps the ends, so the range is always
						// walked from top to bottom.
						first = y;
						last = x;
					}

					for (int index = first; index <= last; index++)
					{
						//	validate nodeTypes
						ProjectControlNodeStruct pNodeCurrent = (ProjectControlNodeStruct)nodes[index].Tag;
						
						// Only nodes of the anchor's type are taken from the range, so nested
						// nodes of other types are skipped.
						if (struPNS.eZALDETIANodeType == pNodeCurrent.eZALDETIANodeType)
							b.Add(nodes[index]);
					}
				}
				else
				{
					// Nodes in different groups cannot form a range, so the selection falls back
					// to the clicked node alone.
					nodeError = true;
				}
			}
			else if(!nodeError && shiftDown && m_oFirstNode == null)
			{
				b.Add(e.Node);
				m_oFirstNode = e.Node;
				SelectedNode = e.Node;
			}

			//	inconsistent type
			if (nodeError)
			{
				//	unselect previous
				foreach (TreeNode item in m_alSelectedNodes)
				{
					f.Add(item);
				}

				//	select next
				b.Add(e.Node);
				m_oFirstNode = e.Node;
				SelectedNode = e.Node;
			}

			//	f is nodes to remove from the selected list
			foreach (TreeNode item in f)
			{
				// Removals happen before additions, so a node that is in both lists ends up
				// selected and painted.
				m_alSelectedNodes.Remove(item);
			}

			UnPaintNodes(f);

			//	b is nodes to add to the selected list
			foreach (TreeNode item in b)
			{
				m_alSelectedNodes.Add(item);
			}
	
			PaintNodes(b);

			base.OnAfterSelect(e);
		}
		#endregion

		#region Validation Methods

		/// <summary>
		/// Tests whether the new tree node has the same type as the anchor node
		/// </summary>
		/// <param name="newNode"></param>
		/// <returns></returns>
		protected bool IsNodeTypeConsistent(TreeNode newNode)
		{
			// m_oFirstNode must be set before this is called, because its Tag is read without a
			// null check.
			if (newNode != null && ((ProjectControlNodeStruct)m_oFirstNode.Tag).eZALDETIANodeType == ((ProjectControlNodeStruct)newNode.Tag).eZALDETIANodeType)
				return true;

			return false;
		}


		/// <summary>
		/// Tests whether node types are the same
		/// </summary>
		/// <param name="prevNode">TreeNode that serves as the anchor for a shift update</param>
		/// <param name="nextNode">TreeNode that needs testing post selection</param>
		/// <returns>bool</returns>
		protected bool IsNodeTypeConsistent(TreeNode prevNode, TreeNode nextNode)
		{
			if (prevNode != null && nextNode != null && ((ProjectControlNodeStruct)prevNode.Tag).eZALDETIANodeType == ((ProjectControlNodeStruct)nextNode.Tag).eZALDETIANodeType)
				return true;

			return false;
		}


		/// <summary>
		/// Tests whether a node is of a selectable type
		/// </summary>
		/// <param name="testNode"></param>
		/// <returns></returns>
		protected bool IsNodeTypeSelectable(TreeNode testNode)
		{
			// An empty SelectableNodeTypes list makes every node fail this test, so Ctrl and Shift
			// then only reselect a single node.
			if (testNode != null && m_lSelectableNodeTypes.Contains(((ProjectControlNodeStruct)testNode.Tag).eZALDETIANodeType))
				return true;

			return false;
		}
		#endregion

		#region Paint Methods

		/// <summary>
		/// Draws selection color on nodes.
		/// </summary>
		/// <param name="paintNode">TreeNode to select</param>
		protected void PaintNode(TreeNode paintNode)
		{
			if (paintNode == null)
				return;

			ArrayList lNodes = new ArrayList();
			lNodes.Add(paintNode);
			PaintNodes(lNodes);
		}


		/// <summary>
		/// Draws selection color on a List of Nodes
		/// </summary>
		/// <param name="paintNodes">List of nodes to paint</param>
		protected void PaintNodes(ArrayList paintNodes)
		{
			if (paintNodes == null)
				return;

			foreach (TreeNode paintNode in paintNodes)
			{
				paintNode.BackColor = SystemColors.Highlight;
				paintNode.ForeColor = SystemColors.HighlightText;
			}
		}


		/// <summary>
		/// Removes selection color on nodes
		/// </summary>
		/// <param name="unpaintNode">TreeNode to deselect</param>
		protected void UnpaintNode(TreeNode unpaintNode)
		{
			if (unpaintNode == null)
				return;

			ArrayList paintNodes = new ArrayList();
			paintNodes.Add(unpaintNode);
			UnPaintNodes(paintNodes);
		}


		/// <summary>
		/// Removes selection color on a List of multiple selectable nodes
		/// </summary>
		/// <param name="unpaintNodes">List of nodes to display as unselected</param>
		protected void UnPaintNodes(ArrayList unpaintNodes)
		{
			if (unpaintNodes == null)
				return;

			foreach (TreeNode treeNode in unpaintNodes)
			{
				ProjectControlNodeStruct nodeStruct = (ProjectControlNodeStruct)treeNode.Tag;

				// treat quote name nodes as a special case by setting back ground to palish blue
				// when they are in the clipboard
				if (nodeStruct.eZALDETIANodeType == ZALDETIAProjectTreeNodeType.QuoteName)
				{
					// is it in the clipboard (blue) or are we setting it to none selected
					if (m_oPCT.SelectedQuotes.Contains(nodeStruct.ID))
					{
						treeNode.BackColor = Color.LightBlue;
						treeNode.ForeColor = Color.Black;
					}
					else
					{
						treeNode.BackColor = this.BackColor;
						treeNode.ForeColor = this.ForeColor;
					}
				}
				else
				{
					treeNode.BackColor = this.BackColor;
					treeNode.ForeColor = this.ForeColor;
				}
			}
		}
		#endregion
	}


	public class TreeNodeIndex
	{
		public TreeNodeIndex(TreeNode node, int index)
		{
			Node = node;
			Index = index;
		}

		public TreeNode Node { get; set; }

		public int Index { get; set; }
	}
}
