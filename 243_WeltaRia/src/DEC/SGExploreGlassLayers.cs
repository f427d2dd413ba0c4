/*
 * Shows a stained-glass design as a tree and lets the user rename, add and regroup its glass
 * layers and pieces. Init builds the tree from an AStainedGlass: a "Glass" root tagged Guid.Empty,
 * one node per layer tagged with its LayerID, and one child per piece tagged with the piece ID.
 * The handlers edit the shared SGHelper.oSG model and the hot layer container list of
 * SGHelper.oRD, and find model objects by comparing node tags. Every edit marks the control dirty,
 * which enables Apply, and Apply raises GlassModified. Init must run before any button is used,
 * because the handlers read RootNode.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for SGExploreGlassLayers.
	/// </summary>
	public class SGExploreGlassLayers : System.Windows.Forms.UserControl
	{
		#region Class Variables

		/// <summary>
		/// Label editing is on, so users can rename nodes in place; every node built by Init or by
		/// adding a layer carries a Guid in its Tag, which the handlers cast without checking.
		/// </summary>
		private System.Windows.Forms.TreeView treeView1;
		/// <summary>
		/// Stays null until Init runs; new layer nodes are added under it and their count is used
		/// in default names.
		/// </summary>
		private System.Windows.Forms.TreeNode RootNode;
		/// <summary>
		/// Holds one bool per layer node, in node order; ApplyExpandList reads it by index, so it
		/// needs at least as many entries as there are layer nodes.
		/// </summary>
		private System.Collections.ArrayList alExpandList;
		/// <summary>
		/// Attached to each layer node, both in Init and when a new layer is added.
		/// </summary>
		private System.Windows.Forms.ContextMenu cmLayerNode;
		private System.Windows.Forms.Button btn_AddNewLayer;
		private System.Windows.Forms.Button btn_GroupSelected  ;
		private System.Windows.Forms.MenuItem mnuRename;
		private System.Windows.Forms.ToolTip ttExplore;
		private System.Windows.Forms.MenuItem mnuAddSelected;
		private System.Windows.Forms.Button btnApply;
		private System.Windows.Forms.ContextMenuStrip cmsRootNode;
		private System.Windows.Forms.ToolStripMenuItem addNewLayerToolStripMenuItem;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Changes only through SetDirty, together with the enabled state of the Apply button.
		/// </summary>
		private bool m_bDirty;


		#endregion

        #region Class Properties
		public delegate void OnGlassModified();

		/// <summary>
		/// Raised by the Apply button after the dirty flag has been cleared.
		/// </summary>
		public event OnGlassModified GlassModified;

        #endregion

        #region Constructors and Destructors

        public SGExploreGlassLayers()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}

			base.Dispose( disposing );
		}
		#endregion

        #region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SGExploreGlassLayers));
            this.treeView1 = new TreeView();
            this.cmLayerNode = new ContextMenu();
            this.mnuRename = new MenuItem();
            this.mnuAddSelected = new MenuItem();
            this.btn_AddNewLayer = new Button();
            this.btn_GroupSelected = new Button();
            this.ttExplore = new ToolTip(this.components);
            this.btnApply = new Button();
            this.cmsRootNode = new ContextMenuStrip(this.components);
            this.addNewLayerToolStripMenuItem = new ToolStripMenuItem();
            this.cmsRootNode.SuspendLayout();
            this.SuspendLayout();
            //
            // treeView1
            //
            resources.ApplyResources(this.treeView1, "treeView1");
            this.treeView1.BackColor = SystemColors.Control;
            this.treeView1.LabelEdit = true;
            this.treeView1.Name = "treeView1";
            this.treeView1.Nodes.AddRange(new TreeNode[] {
                        ((TreeNode)(resources.GetObject("treeView1.Nodes"))),
                        ((TreeNode)(resources.GetObject("treeView1.Nodes1"))),
                        ((TreeNode)(resources.GetObject("treeView1.Nodes2")))});
            this.treeView1.AfterLabelEdit += new NodeLabelEditEventHandler(this.treeView1_AfterLabelEdit);
            this.treeView1.AfterSelect += new TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeView1.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.treeView1_NodeMouseClick);
            this.treeView1.MouseDown += new MouseEventHandler(this.treeView1_OnMouseDown);
            //
            // cmLayerNode
            //
            this.cmLayerNode.MenuItems.AddRange(new MenuItem[] {
            this.mnuRename,
            this.mnuAddSelected});
            //
            // mnuRename
            //
            this.mnuRename.Index = 0;
            resources.ApplyResources(this.mnuRename, "mnuRename");
            this.mnuRename.Click += new EventHandler(this.mnuRename_Click);
            //
            // mnuAddSelected
            //
            this.mnuAddSelected.Index = 1;
            resources.ApplyResources(this.mnuAddSelected, "mnuAddSelected");
            this.mnuAddSelected.Click += new EventHandler(this.btn_GroupSelected_Click);
            //
            // btn_AddNewLayer
            //
            resources.ApplyResources(this.btn_AddNewLayer, "btn_AddNewLayer");
            this.btn_AddNewLayer.Name = "btn_AddNewLayer";
            this.btn_AddNewLayer.Click += new EventHandler(this.btn_AddNewLayer_Click);
            //
            // btn_GroupSelected
            //
            resources.ApplyResources(this.btn_GroupSelected, "btn_GroupSelected");
            this.btn_GroupSelected.Name = "btn_GroupSelected";
            this.btn_GroupSelected.Tag = "";
            this.ttExplore.SetToolTip(this.btn_GroupSelected, resources.GetString("btn_GroupSelected.ToolTip"));
            this.btn_GroupSelected.Click += new EventHandler(this.btn_GroupSelected_Click);
            //
            // btnApply
            //
            resources.ApplyResources(this.btnApply, "btnApply");
            this.btnApply.Name = "btnApply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            //
            // cmsRootNode
            //
            this.cmsRootNode.Items.AddRange(new ToolStripItem[] {
            this.addNewLayerToolStripMenuItem});
            this.cmsRootNode.Name = "cmsRootNode";
            this.cmsRootNode.ShowImageMargin = false;
            resources.ApplyResources(this.cmsRootNode, "cmsRootNode");
            //
            // addNewLayerToolStripMenuItem
            //
            this.addNewLayerToolStripMenuItem.Name = "addNewLayerToolStripMenuItem";
            resources.ApplyResources(this.addNewLayerToolStripMenuItem, "addNewLayerToolStripMenuItem");
            this.addNewLayerToolStripMenuItem.Click += new System.EventHandler(this.btn_AddNewLayer_Click);
            //
            // SGExploreGlassLayers
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.treeView1);
            this.Controls.Add(this.btn_GroupSelected);
            this.Controls.Add(this.btn_AddNewLayer);
            this.Name = "SGExploreGlassLayers";
            this.cmsRootNode.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

		public void Init(AStainedGlass oSG)
		{
			treeView1.Nodes.Clear();

			TreeNode tn = new TreeNode("Glass");
			RootNode = tn;
			// Only the root gets the strip that offers adding a new layer; layer nodes get
			// cmLayerNode instead.
			RootNode.ContextMenuStrip = this.cmsRootNode;

			foreach(WeltaRia.SGLayer oLayer in oSG.SGList)
			{
				TreeNode tnLayer = new TreeNode(oLayer.Name);
				tnLayer.Tag = oLayer.LayerID;
				tnLayer.ContextMenu = cmLayerNode;

				foreach(WeltaRia.SGPiece oPiece in oLayer.Pieces)
				{
					TreeNode tnPiece = new TreeNode(oPiece.Name);
					tnPiece.Tag = oPiece.ID;
					tnLayer.Nodes.Add(tnPiece);
				}

				tn.Nodes.Add(tnLayer);
			}
			tn.Expand(); 
			// Guid.Empty marks the root, and the rename handlers stop early when they see it.
			tn.Tag = System.Guid.Empty;
			treeView1.Nodes.Add(tn);
		}

		/// <summary>
		/// Applies a finished label edit to the model: the layer or piece whose ID matches the
		/// node's tag gets the new name.
		/// </summary>
		private void treeView1_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
		{
			Guid gID = (System.Guid) e.Node.Tag;
			if ( gID.Equals(System.Guid.Empty)) return;

			Cursor.Current = Cursors.WaitCursor;
			string sOldText = e.Node.Text;
			string sNewText = e.Label;

			// e.Label is null when the user ends the edit without changing the text; that case and
			// an empty label both keep the old text.
			if(sNewText == null || sNewText.Length<=0)
			{
				e.CancelEdit = true;
				return;
			}

			Guid gPrimeID = (System.Guid) e.Node.Tag;
			// Validation and the model both use this normalized form.
			sNewText = SGHelper.GetCorrectNameForm(sNewText);

			//Validating the new name--new name should have the keyword 'glass'
			System.Text.RegularExpressions.Regex expr = new System.Text.RegularExpressions.Regex("glass",System.Text.RegularExpressions.RegexOptions.IgnoreCase|System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
			// "glass" may appear anywhere and in any case, so "Blue Glass" and "Fiberglass" pass
			// while "Blue" is refused with a message.
			if (!expr.IsMatch(sNewText))
			{
				MessageBox.Show(WeltaRia.DEC.DECResources.Strings.GlassNameMustHaveAGlassKeyword);
				e.CancelEdit = true;
				return;
			}
			
			//Finding the container item whose name is being changed
			foreach ( WeltaRia.SGLayer oLayer in SGHelper.oSG.SGList)
			{
				gID = oLayer.LayerID;
				if ( gID.Equals(gPrimeID))
				{
					oLayer.Name = sNewText;
					oLayer.PC.sName = sNewText;
					break;
				}
				else
				{
					bool bFoundLayer = false;
					foreach(WeltaRia.SGPiece oPiece in oLayer.Pieces)
					{
						gID = oPiece.ID;
						if ( gID.Equals(gPrimeID))
						{
							oPiece.Name = sNewText;
							oPiece.LC.sLayerName = sNewText;
							bFoundLayer = true;
							break;
						}
					}
					if(bFoundLayer)
						break;
				}
			}
			SetDirty(true);
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Adds an empty layer to the model and the tree, opens its label for editing, and moves
		/// the currently hot layer containers into it.
		/// </summary>
		private void btn_AddNewLayer_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			//Creating a new layer with default name of 'New Glass Layer'
			string sName = "New Glass Layer " + RootNode.Nodes.Count.ToString();
			sName = SGHelper.GetCorrectNameForm(sName);
			DorroTo.RenderControl.Primes.PrimeContainer oPC = new DorroTo.RenderControl.Primes.PrimeContainer();
			oPC.ID = System.Guid.NewGuid();
			oPC.sName = sName;

			// The container and the SGLayer wrapping it share oPC.ID, so lookups in
			// PrimeContainers and in SGList both find the new layer from the node tag.
			SGHelper.oSG.PrimeContainers.Add(oPC);
			SGHelper.oSG.SGList.Add (new WeltaRia.SGLayer(oPC));

			TreeNode tnLayer = new TreeNode(sName);
			tnLayer.Tag = oPC.ID;
			RootNode.Nodes.Add(tnLayer);
			treeView1.Refresh();
			// This raises AfterSelect, which returns at once for a layer ID and leaves the hot
			// list as it is for the grouping call below.
			treeView1.SelectedNode = tnLayer;

			//Changing the context menu of the new layer to glass layer context menu
			tnLayer.ContextMenu = cmLayerNode;

			//Putting node in edit mode.
			treeView1.SelectedNode.BeginEdit();
			SetDirty(true);
			// Reuses the grouping logic with the new node selected, so any hot pieces move into
			// the new layer and the hot list is then cleared.
			btn_GroupSelected_Click(sender, e);

			Cursor.Current = Cursors.Default;
		}
		
		/// <summary>
		/// When a piece node is selected, its layer container becomes the only hot one in the
		/// render display, which then redraws; layer nodes return without touching the hot list.
		/// </summary>
		private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
		{
			MenuToggle(e.Node);

			// check selected node
			Guid gID = (Guid) e.Node.Tag;
			foreach ( DorroTo.RenderControl.Primes.PrimeContainer oPC in SGHelper.oSG.PrimeContainers)
			{
				if ( oPC.ID.Equals(gID)) 
				{
					return;
				}
				// A piece is matched through any container's oLayers list by oLayerID, whichever
				// layer it belongs to.
				foreach ( DorroTo.RenderControl.Primes.LayerContainer oLC in oPC.oLayers)
				{
					if ( oLC.oLayerID.Equals(gID))
					{
						SGHelper.oRD.HotLCList.Clear();
						SGHelper.oRD.HotLCList.Add(oLC);
						SGHelper.oRD.SelectedImageID = gID;
						SGHelper.oRD.Refresh();
						return;
					}
				}
			}
		}

		//Toggle the state of the layer context menu item depending upon whether we are right clicking on layer nodes or piece node(s)
		private void MenuToggle(TreeNode tn)
		{
			if (tn == null) return;

			// Rename-to-layer-name is enabled only when the node has children, e.g. a layer with
			// pieces.
			mnuRename.Enabled = tn.Nodes.Count>0;
			// Adding selected pieces needs a non-root node and at least one hot container.
			mnuAddSelected.Enabled = !((Guid)tn.Tag).Equals(Guid.Empty) && (SGHelper.oRD.HotLCList.Count > 0);

			if (SGHelper.oRD.HotLCList.Count <= 0)
			{
				btn_GroupSelected.Enabled = false;
				return;
			}

			bool bEnableMerge =false;

			//Scanning the layer list to determine if the node we are selecting is layer node or piece node
			foreach ( DorroTo.RenderControl.Primes.PrimeContainer oPC in SGHelper.oSG.PrimeContainers)
			{ 
				Guid gID = (Guid)tn.Tag;
				if ( oPC.ID.Equals(gID)) 
				{
					bEnableMerge = true;
					break;
				}
			}
			btn_GroupSelected.Enabled = bEnableMerge;
		}

		//Saving the expand state of all the nodes on explore tree inside the arraylist object
		private void SaveExpandList()
		{
			alExpandList = new ArrayList();
			foreach (TreeNode tnLayer in RootNode.Nodes)
			{
				alExpandList.Add (tnLayer.IsExpanded);
			}
		}

		//Bringing back the exapnd state of all nodes after rebuilding the explore tree
		private void ApplyExpandList()
		{
			for (int i=0; i<RootNode.Nodes.Count; ++i)
			{
				TreeNode tnLayer = RootNode.Nodes[i];
				if ((bool)alExpandList[i])
					tnLayer.Expand();
			}
			treeView1.Refresh();
		}

		/// <summary>
		/// Selecting on right-click makes the context menu, MenuToggle and AfterSelect work on the
		/// node under the pointer.
		/// </summary>
		private void treeView1_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
		{
			//On right mouse click, selecting the node
			if ( e.Button == MouseButtons.Right)
			{
				treeView1.SelectedNode = e.Node;
			}
		}

		private void treeView1_OnMouseDown(object o, MouseEventArgs e)
		{
			// Updates menu and button states from the current selection whenever the mouse is
			// pressed in the tree.
			MenuToggle(treeView1.SelectedNode);
		}

		/// <summary>
		/// Moves every hot layer container into the layer of the selected node, both in the render
		/// containers and in the SGLayer piece lists, and moves the matching tree nodes along with
		/// them.
		/// </summary>
		private void btn_GroupSelected_Click(object sender, System.EventArgs e)
		{					
			if ( treeView1.SelectedNode==null) return;

			Cursor.Current = Cursors.WaitCursor;
			DorroTo.RenderControl.Primes.PrimeContainer oPCSel = null;

			TreeNode tnLayer = (TreeNode)treeView1.SelectedNode;
			Guid gID = (Guid)tnLayer.Tag;
			foreach ( DorroTo.RenderControl.Primes.PrimeContainer oPC in SGHelper.oSG.PrimeContainers)
			{
				// When the selection is a piece or the root, oPCSel stays null and nothing moves,
				// but sorting, clearing the hot list and the dirty flag still happen.
				if ( oPC.ID.Equals(gID)) 
				{
					oPCSel = oPC;
					break;
				}
			}

            System.Text.RegularExpressions.Regex textlayer = new System.Text.RegularExpressions.Regex("text", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex backerlayer = new System.Text.RegularExpressions.Regex("backer", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex spacerlayer = new System.Text.RegularExpressions.Regex("spacer", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex boxlayer = new System.Text.RegularExpressions.Regex("box", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex channellayer = new System.Text.RegularExpressions.Regex("channel", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex camingLayer = new System.Text.RegularExpressions.Regex("caming", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);
            System.Text.RegularExpressions.Regex clusterLayer = new System.Text.RegularExpressions.Regex("cluster", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace);

			if (oPCSel != null)
			{
                ArrayList oDelList = new ArrayList();
                foreach (DorroTo.RenderControl.Primes.LayerContainer oLCSel in SGHelper.oRD.HotLCList)
                {
                    // Containers whose names contain any of these words, in any case, stay where
                    // they are; with a hot list of "Red Glass 1" and "Text 2", only the first is
                    // moved.
                    if (textlayer.IsMatch(oLCSel.sLayerName) || backerlayer.IsMatch(oLCSel.sLayerName) || spacerlayer.IsMatch(oLCSel.sLayerName) || channellayer.IsMatch(oLCSel.sLayerName) || boxlayer.IsMatch(oLCSel.sLayerName) || camingLayer.IsMatch(oLCSel.sLayerName) || clusterLayer.IsMatch(oLCSel.sLayerName))
                    {
                        continue;
                    }
                    oDelList.Add(oLCSel);
                    //Removing the layer container object(s) from the layer container array of other prime containers.
                    foreach (DorroTo.RenderControl.Primes.PrimeContainer oTmp in SGHelper.oSG.PrimeContainers)
                    {
                        for (int i = 0; i < oTmp.oLayers.Count; ++i)
                        {
                            if (((DorroTo.RenderControl.Primes.LayerContainer)oTmp.oLayers[i]).oLayerID.Equals(oLCSel.oLayerID))
                            {
                                oTmp.oLayers.RemoveAt(i);
                                break;
                            }
                        }
                    }
                }

				// add to the selected layer
				foreach(DorroTo.RenderControl.Primes.LayerContainer oLC in oDelList)
				{
					oPCSel.AddLayer(oLC);
				}

				//Moving the piece objects into the selected layer
				foreach ( WeltaRia.SGLayer oLayer in SGHelper.oSG.SGList)
				{	
					if ( oLayer.LayerID.Equals(oPCSel.ID))
					{
						foreach(DorroTo.RenderControl.Primes.LayerContainer oLC in oDelList)
						{
							{
								foreach ( WeltaRia.SGLayer oLayer2 in SGHelper.oSG.SGList)
								{
									// Takes the piece out of whichever SGLayer holds it; the
									// search stops at the first layer that returns one.
									WeltaRia.ASGPiece oPiece = oLayer2.RemovePiece(oLC.oLayerID);
									if ( oPiece != null ) 
									{
										//removing the piece node from layer node 
										TreeNode tnPiece = null;
										foreach ( TreeNode tn in RootNode.Nodes)
										{
											if ( (Guid)tn.Tag == oLayer2.LayerID)
											{
												foreach ( TreeNode tnTemp in tn.Nodes)
												{
													if ( (Guid)tnTemp.Tag == oPiece.ID)
													{
														tnPiece = tnTemp;
														break;
													}
												}
												// If the piece has no node under its old layer node,
												// the tree is left as it is, but the model still
												// moves the piece.
												if (tnPiece == null) break;
												tn.Nodes.Remove(tnPiece);
												tnLayer.Nodes.Add(tnPiece);
												mnuRename.Enabled = true;
												
												break;
											}
										}

										oLayer.AddPiece(oPiece);
										break;
									}
								}						
							}
						}
						break;
					}
				}
            }
			// Sorted after regrouping; the hot list is cleared, so the next grouping needs a fresh
			// selection.
			SGHelper.oSG.SortPrimeContainers();
			SGHelper.oRD.HotLCList.Clear();
			SetDirty(true);
			Cursor.Current = Cursors.Default;
		}

		//This method gives all the piece nodes under the selected layer node
		//the name of the selected layer node.
		private void mnuRename_Click(object sender, System.EventArgs e)
		{
			string sName = treeView1.SelectedNode.Text;
			Guid gID = (Guid)treeView1.SelectedNode.Tag;
			// The root is skipped.
			if (gID == Guid.Empty) return;	// root node

			WeltaRia.SGLayer oSGLayerCont = new WeltaRia.SGLayer();
			foreach ( WeltaRia.SGLayer oLayerCont in SGHelper.oSG.SGList)
			{	
				if ( oLayerCont.LayerID.Equals(gID))
				{
					oSGLayerCont = oLayerCont;
					break;
				}
			}

			// Every piece node under the selected layer gets the layer's text, both in the tree
			// and in the model; the loop stops at the first child tagged Guid.Empty.
			foreach ( TreeNode tnPiece in treeView1.SelectedNode.Nodes)
			{
				Guid gPieceID = (Guid)tnPiece.Tag;
				if (gPieceID == Guid.Empty) 
					break;
				foreach(WeltaRia.SGPiece oPiece in oSGLayerCont.Pieces)
				{
					if ( oPiece.ID.Equals(gPieceID))
					{
						oPiece.Name = sName;
						oPiece.LC.sLayerName = sName;
						tnPiece.Text = sName;
						break;
					}
				}
			}
			SetDirty(true);
		}

		/// <summary>
		/// The dirty flag and the Apply button's enabled state are set together, so Apply can be
		/// clicked only while there are unapplied edits.
		/// </summary>
		private void SetDirty(bool IsDirty)
		{
			m_bDirty = IsDirty;
			btnApply.Enabled = IsDirty;
		}

		private void btnApply_Click(object sender, System.EventArgs e)
		{
			SetDirty(false);
			// Subscribers are expected to push the edited model onward; the dirty flag is cleared
			// before they run.
			this.GlassModified();
		}

		private void treeView1_ItemDrag(object sender, ItemDragEventArgs e)
		{
		}

		private bool NodeContains(TreeNode Node1, TreeNode Node2)
		{
			return false;
		}

		private void treeView1_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
		}

		private void treeView1_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
		}
	}
}
