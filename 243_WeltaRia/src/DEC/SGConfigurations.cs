/*
 * Dialog for browsing a tree of saved configurations held behind IDataAccess, saving the current
 * configuration held in SGHelper.oSG into a selected node, or picking a saved entry to load. The
 * tree is rebuilt from the data source by RefreshNode. A node's path is the texts from the
 * "DATABASE" root down to that node, joined with backslashes, and these paths are what the data
 * calls receive. Rename and delete act on the data source: a rename writes the subtree under the
 * new name and then deletes the old one. Selecting a node loads its picture on a background thread
 * and hands the result back to the UI thread. FunctionTo, read when the form loads, hides the save
 * or load controls, and callers read SelectedEntry and SelectedEntryPath after the dialog closes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.Data;
using TreeNode = System.Windows.Forms.TreeNode;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for SGConfigurations.
	/// </summary>
	public class SGConfigurations : System.Windows.Forms.Form
	{
		#region Constructors

		/// <summary>
		/// The help provider wires the form's help button to a fixed topic. DA is kept in oDA for
		/// every tree and data operation. The mode defaults to Both, so all save and load controls
		/// stay visible unless FunctionTo is set before the form loads.
		/// </summary>
		public SGConfigurations( IDataAccess DA )
		{
			InitializeComponent();

			this.hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword( this, HELP_FILE_TOPIC );
			this.hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
			this.hpHelpProvider.SetShowHelp( this, true );
			
			oDA = DA;

			eFunction = Function.Both;
		}

		#endregion Constructors


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SGConfigurations));
			this.treeView1 = new System.Windows.Forms.TreeView();
			this.btnSave = new System.Windows.Forms.Button();
			this.btnLoad = new System.Windows.Forms.Button();
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.statusBar1 = new System.Windows.Forms.StatusBar();
			this.btnClose = new System.Windows.Forms.Button();
			this.ctxmnuFolder = new System.Windows.Forms.ContextMenu();
			this.mnuNewFolder = new System.Windows.Forms.MenuItem();
			this.mnuDeleteFolder = new System.Windows.Forms.MenuItem();
			this.mnuRenameFolder = new System.Windows.Forms.MenuItem();
			this.ctxmnuItem = new System.Windows.Forms.ContextMenu();
			this.mnuDeleteItem = new System.Windows.Forms.MenuItem();
			this.ctxmnuTree = new System.Windows.Forms.ContextMenu();
			this.mnuRefresh = new System.Windows.Forms.MenuItem();
			this.label1 = new System.Windows.Forms.Label();
			this.pictureBox1 = new System.Windows.Forms.PictureBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// treeView1
			// 
			resources.ApplyResources(this.treeView1, "treeView1");
			this.treeView1.LabelEdit = true;
			this.treeView1.Name = "treeView1";
			this.treeView1.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView1_AfterLabelEdit);
			this.treeView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
			this.treeView1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseDown);
			this.treeView1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseUp);
			// 
			// btnSave
			// 
			resources.ApplyResources(this.btnSave, "btnSave");
			this.btnSave.Name = "btnSave";
			this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
			// 
			// btnLoad
			// 
			resources.ApplyResources(this.btnLoad, "btnLoad");
			this.btnLoad.Name = "btnLoad";
			this.btnLoad.Click += new System.EventHandler(this.btnLoad_Click);
			// 
			// textBox1
			// 
			resources.ApplyResources(this.textBox1, "textBox1");
			this.textBox1.Name = "textBox1";
			// 
			// statusBar1
			// 
			resources.ApplyResources(this.statusBar1, "statusBar1");
			this.statusBar1.Name = "statusBar1";
			// 
			// btnClose
			// 
			resources.ApplyResources(this.btnClose, "btnClose");
			this.btnClose.Name = "btnClose";
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// ctxmnuFolder
			// 
			this.ctxmnuFolder.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.mnuNewFolder,
																						 this.mnuDeleteFolder,
																						 this.mnuRenameFolder});
			// 
			// mnuNewFolder
			// 
			this.mnuNewFolder.Index = 0;
			resources.ApplyResources(this.mnuNewFolder, "mnuNewFolder");
			this.mnuNewFolder.Click += new System.EventHandler(this.mnuNewFolder_Click);
			// 
			// mnuDeleteFolder
			// 
			this.mnuDeleteFolder.Index = 1;
			resources.ApplyResources(this.mnuDeleteFolder, "mnuDeleteFolder");
			this.mnuDeleteFolder.Click += new System.EventHandler(this.mnuDeleteFolder_Click);
			// 
			// mnuRenameFolder
			// 
			this.mnuRenameFolder.Index = 2;
			resources.ApplyResources(this.mnuRenameFolder, "mnuRenameFolder");
			this.mnuRenameFolder.Click += new System.EventHandler(this.mnuRenameFolder_Click);
			// 
			// ctxmnuItem
			// 
			this.ctxmnuItem.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuDeleteItem});
			// 
			// mnuDeleteItem
			// 
			this.mnuDeleteItem.Index = 0;
			resources.ApplyResources(this.mnuDeleteItem, "mnuDeleteItem");
			this.mnuDeleteItem.Click += new System.EventHandler(this.mnuDeleteItem_Click);
			// 
			// ctxmnuTree
			// 
			this.ctxmnuTree.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.mnuRefresh});
			// 
			// mnuRefresh
			// 
			this.mnuRefresh.Index = 0;
			resources.ApplyResources(this.mnuRefresh, "mnuRefresh");
			this.mnuRefresh.Click += new System.EventHandler(this.mnuRefresh_Click);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// pictureBox1
			// 
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			this.pictureBox1.Click += new System.EventHandler(this.pictureBox1_Click);
			// 
			// SGConfigurations
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.statusBar1);
			this.Controls.Add(this.textBox1);
			this.Controls.Add(this.btnLoad);
			this.Controls.Add(this.btnSave);
			this.Controls.Add(this.pictureBox1);
			this.Controls.Add(this.treeView1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "SGConfigurations";
			this.Load += new System.EventHandler(this.SGConfigurations_Load);
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region Events

		/// <summary>
		/// The shared configuration, when present, is drawn once into oImg at the picture box's
		/// size. That same bitmap becomes the stored Picture when btnSave_Click saves. The mode
		/// check runs here rather than in the constructor, so FunctionTo only takes effect if it is
		/// set before the form is shown.
		/// </summary>
		private void SGConfigurations_Load(object sender, System.EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			if ( WeltaRia.DEC.SGHelper.oSG != null )
			{
				DorroTo.RenderControl.RenderDrawing oRD = new DorroTo.RenderControl.RenderDrawing();
				oRD.PrimeContainers = WeltaRia.DEC.SGHelper.oSG.PrimeContainers;

				oImg = new Bitmap( pictureBox1.Width, pictureBox1.Height );
				oRD.DrawOnMe( Graphics.FromImage(oImg), oImg.Width, oImg.Height, true, true );
				pictureBox1.Image = oImg;
			}

			if ( eFunction == SGConfigurations.Function.Save )
				btnLoad.Visible = false;
			else if ( eFunction == SGConfigurations.Function.Load )
			{
				btnSave.Visible = false;
				textBox1.Visible = false;
				label1.Visible = false;
			}

			RefreshTree();
			this.Cursor = Cursors.Default;

		}

		/// <summary>
		/// Right-clicking a node also selects it, so the context menu actions, which all work on
		/// SelectedNode, target the node under the mouse. The menu is picked by the node's Tag:
		/// folder nodes get the folder menu, other nodes get the item menu, and empty space gets
		/// the refresh menu.
		/// </summary>
		private void treeView1_MouseDown( object sender, System.Windows.Forms.MouseEventArgs e )
		{
				TreeNode oSelectedNode;

				oSelectedNode = treeView1.GetNodeAt( e.X, e.Y );

				if ( oSelectedNode != null )
				{
					treeView1.SelectedNode = oSelectedNode;

					if ( oSelectedNode.Tag != null && (string) oSelectedNode.Tag == "Folder" )
					{
						// A new subfolder is allowed only while path length + 1 < 190, that is,
						// for paths of at most 188 characters. This matches the limit AddNewFolder
						// enforces.
						mnuNewFolder.Enabled = GetPath(oSelectedNode).Length + SGConfigurations.PATH_SEPARATOR.Length < SGConfigurations.MAX_FOLDER_PATH_SIZE;
						treeView1.ContextMenu = ctxmnuFolder;
					}
					else
						treeView1.ContextMenu = ctxmnuItem;

				}
				else
					treeView1.ContextMenu = ctxmnuTree;
		}

		private void treeView1_MouseUp( object sender, System.Windows.Forms.MouseEventArgs e )
		{
		}

		/// <summary>
		/// The edit starts out cancelled, so the typed label is discarded unless the rename passes
		/// every check. On success the node is replaced through RenameSelectedNode, which writes
		/// the new name to the data source.
		/// </summary>
		private void treeView1_AfterLabelEdit( object sender, System.Windows.Forms.NodeLabelEditEventArgs e )
		{
			this.Cursor = Cursors.WaitCursor;
			TreeNode oSelectedNode = e.Node;
			e.CancelEdit = true;

			if ( e.Node != null && e.Node.Text.Equals("DATABASE") )
			{
				SetStatus( "Cannot rename root folder" );
				oSelectedNode = null;
			}

			if ( oSelectedNode != null && e.Label != null && e.Label.Length > 0 )
			{
				// Only a longer name can exceed a limit. The longest descendant path grows by
				// lenDiff, for example renaming "Old" to "Longer" adds 3. sType comes from
				// GetLongestPath, and it selects which limit applies: 190 for folders, 200
				// otherwise.
				int lenDiff = e.Label.Length - e.Node.Text.Length;
				bool bOverflow = lenDiff > 0;

				if ( bOverflow )
				{	
					string sType = string.Empty;
					int iMaxPathSize = GetLongestPath(oSelectedNode, ref sType).Length + lenDiff;

					if ( sType == "Folder" )
						bOverflow =  iMaxPathSize > MAX_FOLDER_PATH_SIZE;
					else
						bOverflow = iMaxPathSize > MAX_PATH_SIZE;
				}

				if ( bOverflow )
				{
					SetStatus("The new folder name entered exceeds the maximum length" );
				}
				else
				{
					RenameSelectedNode( oSelectedNode, e.Label );			

					e.CancelEdit = false;
				}
			}
				
			this.Cursor = Cursors.Default;
		}

		private void btnSave_Click( object sender, System.EventArgs e )
		{

			WeltaRia.SGDataNode oUpdatedData;
			TreeNode oSelectedNode = treeView1.SelectedNode;

			if ( WeltaRia.DEC.SGHelper.oSG == null )
			{
				this.SetStatus("StainedGlass is not ready.");
				return;
			}

			if ( oSelectedNode != null )
			{
                // The saved entry takes its name from the trimmed text box after
                // SGHelper.GetCorrectNameForm, and the name is stored on the shared object itself.
                // The selected node's path is used as the parent under which the entry is stored.
                WeltaRia.DEC.SGHelper.oSG.Name = WeltaRia.DEC.SGHelper.GetCorrectNameForm(textBox1.Text.Trim());

				string sPath = this.GetPath(oSelectedNode);
                // The reported limit is 200 minus (path length + 1). For example, a 150-character
                // path allows names of up to 49 characters.
                if ((sPath + SGConfigurations.PATH_SEPARATOR + WeltaRia.DEC.SGHelper.oSG.Name).Length > SGConfigurations.MAX_PATH_SIZE)
				{
					int maxNameLength = sPath.Length + SGConfigurations.PATH_SEPARATOR.Length;
					maxNameLength = SGConfigurations.MAX_PATH_SIZE - maxNameLength;
					System.Windows.Forms.MessageBox.Show(DECResources.Strings.TheConfigurationNameAtThisLevelIsLimitedTo + maxNameLength.ToString() + DECResources.Strings.Characters, DECResources.Strings.InvalidName);
					return;
				}

				oUpdatedData = new SGDataNode( WeltaRia.DEC.SGHelper.oSG.Name, WeltaRia.DEC.SGHelper.oSG.GetSerialization() );
				oUpdatedData.Picture = oImg;

				if ( oDA.AddSGData( sPath, oUpdatedData ) )
				{
					this.Cursor = Cursors.WaitCursor;

					// The new entry's full path is recorded before refreshing so that
					// SelectedEntryPath reports it. Only the selected node is reloaded, so the new
					// entry appears under it.
					sSelectedEntryPath = sPath + SGConfigurations.PATH_SEPARATOR + WeltaRia.DEC.SGHelper.oSG.Name;
					RefreshNode( oSelectedNode, false, false );

					this.SetStatus("Configuration is saved");

					this.Cursor = Cursors.Default;
				}
				else
					this.SetStatus("Saving failed");
			}
			else
			{
				this.SetStatus("Please select a folder");
			}

		}

		private void btnLoad_Click( object sender, System.EventArgs e )
		{

			TreeNode oSelectedNode = treeView1.SelectedNode;
			SGDataNode oSelectedData;

			if ( oSelectedNode != null )
			{
				this.Cursor = Cursors.WaitCursor;

				// The path is recorded even when the node holds no data. The dialog closes with OK
				// only when GetSGData returns a node whose DataExist is true; otherwise it stays
				// open with no message.
				sSelectedEntryPath = GetPath(oSelectedNode);
				oSelectedData = (SGDataNode)oDA.GetSGData( sSelectedEntryPath );

				if ( oSelectedData != null && oSelectedData.DataExist )
				{
					oSelectedEntry = oSelectedData;
					this.DialogResult = DialogResult.OK;
					this.Close();
				}

				this.Cursor = Cursors.Default;
			}
		}

		private void pictureBox1_Click( object sender, System.EventArgs e )
		{
		}

		private void btnClose_Click( object sender, System.EventArgs e )
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		#endregion Events

		#region Context Menu Events

		// Context Menu Clicks
		private void mnuNewFolder_Click( object sender, System.EventArgs e )
		{
			AddNewFolder();
		}

		private void mnuRefresh_Click( object sender, System.EventArgs e )
		{
			RefreshTree();
		}

		private void mnuDeleteFolder_Click( object sender, System.EventArgs e )
		{
			DeleteSelectedNode();
		}

		private void mnuRenameFolder_Click( object sender, System.EventArgs e )
		{
			// Starts in-place editing, which is then validated by treeView1_AfterLabelEdit.
			treeView1.SelectedNode.BeginEdit();
		}

		private void mnuDeleteItem_Click( object sender, System.EventArgs e )
		{
			DeleteSelectedNode();
		}

		private void treeView1_AfterSelect( object sender, System.Windows.Forms.TreeViewEventArgs e )
		{
			// Reloads the node's children whenever it is selected. The path is shown in the status
			// bar. A picture is fetched only in Load or Both mode.
			RefreshNode( e.Node, false, false );
			SetStatus( "Path: " + GetPath( e.Node ) );
			if ( eFunction != SGConfigurations.Function.Save )
				BeginGetSGPicture( GetPath( e.Node ) );
		}

		#endregion Context Menu Events

		#region Methods

		private void RefreshTree()
		{
			this.Cursor = Cursors.WaitCursor;
			// The tree is always rebuilt from a single "DATABASE" root, whose text is the first
			// segment of every path. The root's children are loaded, and the root is then
			// expanded.
			treeView1.Nodes.Clear();
			TreeNode oBranch = new TreeNode( "DATABASE" );
			treeView1.Nodes.Add( oBranch );
			RefreshNode( oBranch, false, true );
			treeView1.Refresh();
			this.Cursor = Cursors.Default;
		}

		/// <summary>
		/// Reloads a node's children from the data source. When not recursive, it fills two levels,
		/// and the grandchildren get no Tag. When recursive, it fills the whole subtree with tags,
		/// which DeleteNode and CopyChildren rely on. If no entry exists for the path, the node is
		/// left untouched. The cursor is restored in finally even on that early return.
		/// </summary>
		private void RefreshNode( TreeNode node, bool recursive, bool expand )
		{
			if ( node == null )
				return;

			Cursor oCurrentCursor = Cursor.Current;
			try
			{
				Cursor.Current = Cursors.WaitCursor;

				// get the node information from database
				SGDataNode oNodeData = (SGDataNode)oDA.GetSGEntries( GetPath( node ) );	// required for the node to exists in database

                if (oNodeData == null)
                    return;

				// updating the image of the folder node
				node.Nodes.Clear();

				// Nodes without stored data are treated as folders. The Tag "Folder" drives the
				// context menu choice, the delete prompt and the length limits.
				if ( !oNodeData.DataExist ) // node is a folder
				{
					node.ImageIndex = 1;
					node.Tag = "Folder";
				}

				// renew the node subdirectories
				foreach( string sBranch in oNodeData.Entries )
				{
					TreeNode oNewBranch = new TreeNode(sBranch);
					node.Nodes.Add( oNewBranch );

					if ( recursive )
						RefreshNode( oNewBranch, true, false );
					else
					{
						foreach ( string sItem in ((SGDataNode)oDA.GetSGEntries( GetPath(oNewBranch) )).Entries)
						{
							oNewBranch.Nodes.Add( new TreeNode(sItem) );
						}
					}
				}

				if ( expand )
					node.Expand();
			}
			finally
			{
				Cursor.Current = oCurrentCursor;
			}
		}

		/// <summary>
		/// Creates a string representing the path from root to the treenode selected
		/// </summary>
		/// <param name="node">The last child in the path</param>
		/// <returns>a string representing the path from root to the treenode selected</returns>
		private string GetPath( TreeNode node )
		{
			// Recursion up the parents. For example, child "B" under "A" under the root yields
			// "DATABASE\A\B".
			string sPath = node.Text;

			if ( node.Parent != null )
				sPath = GetPath( node.Parent ) + SGConfigurations.PATH_SEPARATOR + sPath;

			return sPath;
		}

		/// <summary>
		/// For the root it returns just its text. Otherwise it returns the longest full path found
		/// in the node's subtree, including the node's own path.
		/// </summary>
		private string GetLongestPath( TreeNode node, ref string sType )
		{
			string sPath = node.Text;

			if ( node.Parent != null )
				sPath = GetLongestPath(node, GetPath(node.Parent), ref sType );

			return sPath;
		}

		/// <summary>
		/// A depth-first search over the subtree. A child's path replaces the current best only
		/// when it is strictly longer. sType is overwritten at each node visited, so on return it
		/// holds the tag text of the last node visited.
		/// </summary>
		private string GetLongestPath( TreeNode node, string Path, ref string sType )
		{
			Path = Path + SGConfigurations.PATH_SEPARATOR + node.Text;
			string longestSoFar = string.Empty;
			string sPath = Path;

			sType = ( node.Tag == null ) ? string.Empty : node.Tag.ToString();

			foreach ( TreeNode childNode in node.Nodes )
			{
				longestSoFar = this.GetLongestPath(childNode, Path, ref sType );
				if ( longestSoFar.Length > sPath.Length )
					sPath = longestSoFar;
			}
		
			return sPath;
		}

		private void SetStatus( string status )
		{
			// A leading space is always added before the message.
			this.statusBar1.Text = " " + status;
		}

		private void AddNewFolder()
		{
			TreeNode oSelectedNode = treeView1.SelectedNode;

			if ( oSelectedNode != null )
			{
				this.Cursor = Cursors.WaitCursor;

				// The new folder is named "New Folder", and it is cut short if the full path would
				// pass 190. For example, with a 185-character path, path + "\" is 186, which is
				// allowed. Adding the 10-character name makes 196, so x is 6 and the name becomes
				// its first 4 characters.
				string sFolderName = "New Folder";
				string Path = GetPath(oSelectedNode);
				string sCombinedPath = Path + SGConfigurations.PATH_SEPARATOR;

				if ( sCombinedPath.Length >= SGConfigurations.MAX_FOLDER_PATH_SIZE )
				{
					SetStatus( "No additional subfolders are allowed" );
				}
				else
				{
					sCombinedPath += sFolderName;
					
					if ( sCombinedPath.Length > SGConfigurations.MAX_FOLDER_PATH_SIZE )
					{
						int x = sCombinedPath.Length - SGConfigurations.MAX_FOLDER_PATH_SIZE;
						string sTruncatedString = sFolderName.Substring( 0, ( sFolderName.Length - x ) );
						sFolderName = sTruncatedString;
					}

					WeltaRia.SGDataNode oNewData = new WeltaRia.SGDataNode( sFolderName, "" );
					// The folder is written as a data node with an empty serialization. The
					// selected node is reloaded and expanded so the folder shows.
					oDA.AddSGData( Path, oNewData );
					RefreshNode( oSelectedNode, false, true );
				}

				this.Cursor = Cursors.Default;
			}
			else
				SetStatus("Folder not selected");
		}

		private void DeleteSelectedNode()
		{
			TreeNode oSelectedNode = treeView1.SelectedNode;

			// The root cannot be removed. Clearing the local variable skips the rest of the
			// method.
			if ( oSelectedNode.Text.Equals( "DATABASE" ) )
			{
				SetStatus( "Cannot remove root folder" );
				oSelectedNode = null;
			}

			if( oSelectedNode != null )
			{
				bool bDelete = false;
				
				if( oSelectedNode.Tag != null && oSelectedNode.Tag.ToString() == "Folder" )
				{
					if (SGHelper.YesNoDialog("All saved configuration in folder " + oSelectedNode.Text + " will be deleted.\r\nContinue?", "Delete Confirmation"))
					{
						bDelete = true;
					}
				}
				else
				{
					if (SGHelper.YesNoDialog("Delete " + oSelectedNode.Text + "?", "Delete Confirmation"))
					{
						bDelete = true;
					}
				}
						

				if( bDelete )
				{
					this.Cursor = Cursors.WaitCursor;

					TreeNode oParentNode = oSelectedNode.Parent;

					// remove the current node configurations recursively deleting the folders
					RefreshNode( oSelectedNode, true, false );
					DeleteNode( oSelectedNode );

					RefreshNode( oParentNode, false, false );

					this.pictureBox1.Image = new Bitmap( pictureBox1.Width, pictureBox1.Height );
					this.oSelectedEntry = null;

					this.Cursor = Cursors.Default;
				}
			}
		}

		/// <summary>
		/// Recursively delete a node from the tree and the database
		/// </summary>
		/// <param name="TargetNode">Node being deleted</param>
		private void DeleteNode( TreeNode TargetNode )
		{
			// starting point is the node being deleted
			for ( int i = TargetNode.Nodes.Count - 1; i >= 0; i-- )
			{
				// Children are deleted first, iterating from the last index down, because each
				// call removes its node from the collection being iterated. Every node needs a
				// parent, since both the data call and the tree removal use TargetNode.Parent.
				DeleteNode( TargetNode.Nodes[i] );
			}

			// when all the subnodes are removed, remove the current node
			oDA.RemoveSGData( GetPath( TargetNode.Parent ), GetPath( TargetNode ) );
			TargetNode.Parent.Nodes.Remove( TargetNode );
		}

		/// <summary>
		/// Renames by copying. A sibling node is created with the new name, the old node's data is
		/// written under the parent with that name and its entries cleared, and its subtree is
		/// copied. The old node is then deleted and the parent reloaded. The copy must come before
		/// the delete, because DeleteNode removes the originals.
		/// </summary>
		private void RenameSelectedNode( TreeNode node, string NewName )
		{
			// renms node to a temporary name
			RefreshNode( node, true, false );
			TreeNode oNewNode = new TreeNode( NewName );
			oNewNode.Tag = node.Tag;
			node.Parent.Nodes.Add( oNewNode );

			this.Cursor = Cursors.WaitCursor;
			SGDataNode oNewData = (SGDataNode)oDA.GetSGData( GetPath( node ) );

			if ( oNewData != null )
			{
				// renames the current node by copying items to a new name
				oNewData.Name = NewName;
				oNewData.Entries.Clear();
				oDA.AddSGData( GetPath( node.Parent ), oNewData );

				CopyChildren( oNewNode, node );

				// delete the old node
				DeleteNode( node );

				RefreshNode( oNewNode.Parent, false, false );
			}

			this.Cursor = Cursors.Default;
		}

		/// <summary>
		/// Copies in pre-order: each child's data is written under the new parent's path before the
		/// child's own children are copied beneath it. Entries are cleared so that only node data
		/// is stored, and the structure is rebuilt through the recursion.
		/// </summary>
		private void CopyChildren( TreeNode ToNode, TreeNode FromNode )
		{
			// copies the children of the FromNode node to a new node named ToNode
			for( int i = 0; i < FromNode.Nodes.Count; i++ )
			{
				TreeNode oNewNode = new TreeNode( FromNode.Nodes[i].Text );
				oNewNode.Tag = FromNode.Nodes[i].Tag;
				ToNode.Nodes.Add( oNewNode );

				SGDataNode oSGData = (SGDataNode)oDA.GetSGData( GetPath( FromNode.Nodes[i] ) );
				oSGData.Entries.Clear();
				oDA.AddSGData( GetPath( ToNode ), oSGData );

				CopyChildren( oNewNode, FromNode.Nodes[i] );
			}
		}

		private void BeginGetSGPicture( string Path )
		{
			// Show the loading image.
			this.pictureBox1.Image = DEC.Properties.Resources.LoadingImageAnimation;
			// The tree stays disabled until the picture arrives, so a second selection cannot
			// start another fetch meanwhile. The delegate's BeginInvoke runs GetSGPicture on a
			// thread-pool thread. EndGetSGPicture then runs as the callback on that worker thread.
			this.treeView1.Enabled = false;

			// Retrieve the picture in the background.
			GetSGPictureDelegate oGetPicture = new GetSGPictureDelegate( this.GetSGPicture );
			oGetPicture.BeginInvoke( Path, new AsyncCallback( this.EndGetSGPicture ), oGetPicture );
		}

		private void EndGetSGPicture( IAsyncResult result )
		{
			GetSGPictureDelegate oGetPicture = result.AsyncState as GetSGPictureDelegate;
			// EndInvoke returns the image, or rethrows an exception raised by GetSGPicture. In
			// that case the tree is not re-enabled.
			this.UpdatePictureBoxImage( oGetPicture.EndInvoke( result ) );
			this.UpdateTreeViewEnabledState( true );
		}

		private System.Drawing.Image GetSGPicture( string Path )
		{
			System.Drawing.Image AsyncImage = this.oDA.GetSGPicture( Path );
			return AsyncImage;
		}

		/// <summary>
		/// When called from a worker thread, this posts itself to the control's UI thread with
		/// BeginInvoke and returns at once. The second call takes the else branch.
		/// </summary>
		private void UpdatePictureBoxImage(System.Drawing.Image SourceImage)
		{
			// Required to meet thread safety for the control. Otherwise
			// it will throw an InvalidOperationException.
			if (this.pictureBox1.InvokeRequired)
				this.pictureBox1.BeginInvoke(new UpdatePictureBoxImageDelegate(this.UpdatePictureBoxImage), SourceImage);
			else
			{
				this.pictureBox1.Image = SourceImage;
				this.pictureBox1.Refresh();
			}
		}

		private void UpdateTreeViewEnabledState(bool Enabled)
		{
			// Required to meet thread safety for the control. Otherwise
			// it will throw an InvalidOperationException.
			if (this.treeView1.InvokeRequired)
				this.treeView1.BeginInvoke(new UpdateTreeViewEnabledStateDelegate(this.UpdateTreeViewEnabledState), Enabled);
			else
			{
				// Re-enabling the tree also gives it focus again, after the disable in
				// BeginGetSGPicture.
				this.treeView1.Enabled = Enabled;
				// Restore the selection back to the TreeView control.
				this.treeView1.Select();
			}
		}

		#endregion Methods

		#region Data Members

		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";

		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		public enum Function { Save = 0, Load = 1, Both = 2 }
		/// <summary>
		/// Read in SGConfigurations_Load to hide controls and in treeView1_AfterSelect to skip
		/// picture loading in Save mode.
		/// </summary>
		private Function eFunction;

		public Function FunctionTo
		{
			get{ return eFunction; }
			set{ eFunction = value; }
		}

		private IDataAccess oDA;

		private System.Windows.Forms.TreeView treeView1;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.PictureBox pictureBox1;
		private System.Windows.Forms.Button btnSave;
		private System.Windows.Forms.Button btnLoad;
		private System.Windows.Forms.StatusBar statusBar1;

		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.ContextMenu ctxmnuFolder;
		private System.Windows.Forms.MenuItem mnuNewFolder;
		private System.Windows.Forms.ContextMenu ctxmnuItem;
		private System.Windows.Forms.ContextMenu ctxmnuTree;
		private System.Windows.Forms.MenuItem mnuDeleteFolder;
		private System.Windows.Forms.MenuItem mnuRenameFolder;
		private System.Windows.Forms.MenuItem mnuDeleteItem;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.MenuItem mnuRefresh;
		private System.Windows.Forms.TextBox textBox1;
		/// <summary>
		/// Rendered in SGConfigurations_Load and attached to every saved entry as its Picture. It
		/// stays null when no shared configuration existed at load time.
		/// </summary>
		private System.Drawing.Image oImg;

		/// <summary>
		/// Set by both save and load. It holds the new entry's path after a save, or the loaded
		/// node's path after a load.
		/// </summary>
		private string sSelectedEntryPath;

		/// <summary>
		/// Set only by a successful load and cleared by deletion, so it is null after a save.
		/// </summary>
		private SGDataNode oSelectedEntry;

		public SGDataNode SelectedEntry
		{
			get{ return oSelectedEntry; }
		}

		public string SelectedEntryPath
		{
			get{ return sSelectedEntryPath; }
		}

		/// <summary>
		/// Joins node texts into data-source paths. Folder paths are limited to 190 characters and
		/// full entry paths to 200. The limits are checked on right-click, on rename, on save and
		/// when adding folders.
		/// </summary>
		private const string PATH_SEPARATOR = "\\";
		private const int MAX_PATH_SIZE = 200;
		private const int MAX_FOLDER_PATH_SIZE = 190;

		private delegate System.Drawing.Image GetSGPictureDelegate( string Path );
		private delegate void UpdatePictureBoxImageDelegate( System.Drawing.Image SourceImage );
		private delegate void UpdateTreeViewEnabledStateDelegate( bool Enabled );

		#endregion Data Members
	}
}
