/*
 * Runs the modal room editor, which lets the user pick a wall from a room tree, fill its grid by
 * dragging product images onto a drawing control, adjust wall dimensions, and review limitations
 * before accepting or cancelling. The constructor wires the tree, draw, wall-property and
 * product-selection controls to handlers here, so most work happens in event callbacks that share
 * the active wall, per-wall caches of grid info and editor forms, and the room and per-wall
 * limitation lists. Limitations are calculated into those lists and then pushed to the limitation
 * panel and the wall tree icons. Rooms can also be exported to and imported from a zipped XML
 * file, and window size and splitter positions persist between sessions.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using WeltaRia.DEC;
using WeltaRia.UI;
using WeltaRia.BusinessLogic;
using TreeNodeInTree = WeltaRia.BusinessLogic.TreeNodeInTree;
using ZALDETIA.User;
using WeltaRia.DECGraphic;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary;
using WeltaRia.RoomConfigurator.RoomConfiguratorResources;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using DorroTo.LimitationControl;
using System.Xml;
using System.IO;

namespace WeltaRia.RoomConfigurator
{
	/// <summary>
	/// A WinForms dialog whose result is read by its caller: OK only after room validation passes,
	/// Cancel otherwise or after a failed import.
	/// </summary>
	public class FormRoomEditor : System.Windows.Forms.Form
	{
		/// <summary>
		/// Data access taken from the room in the constructor; used for product tree setup, product
		/// image lookups, the configurator image path and user security checks.
		/// </summary>
		private WeltaRia.Data.IAppDataAccess m_oIDA = null;
		/// <summary>
		/// Created in the constructor and pointed at the help file and topic below, so the help
		/// button and F1 open that topic.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		/// <summary>
		/// Key passed to both Zip.ZipData on export and Zip.UnZipData on import, so a file only
		/// imports with the same key it was exported with.
		/// </summary>
		private const string m_cPassword = "<zip-password>";

		/// <summary>
		/// Created in code rather than by the designer, because it is a WPF control that must be
		/// placed inside the ElementHost.
		/// </summary>
		private WeltaRia.UI.ProductTreeAndImagesControl productTreeAndImagesControl1;
		private ARoom m_oARoom = null;

		private ParadigmPlusAppConfig m_oAppConfig;
		private ApplicationPrefs m_oAppPrefs;

		/// <summary>
		/// Supplies the measurement type and fraction tolerance passed to the wall property control
		/// and to every editor form created here.
		/// </summary>
		private WeltaRia.BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters = null;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
		private ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster m_oLIM;
		/// <summary>
		/// The numeric token goes to the product tree and the graphic or classic editor; the string
		/// token goes to the combined UX configurator.
		/// </summary>
		private int m_iToken;
		private string m_sToken;
		/// <summary>
		/// Null when the room itself is selected in the tree; otherwise the wall whose grid is
		/// being edited, and the wall that product image lookups run against.
		/// </summary>
		private AWindowGroup m_oActiveWall = null;
		/// <summary>
		/// Per-wall limitation lists keyed by wall ID; replaced by whole-room recalculation and
		/// updated for one entry by single-wall recalculation.
		/// </summary>
		private System.Collections.Generic.Dictionary<System.Guid, System.Collections.ArrayList> m_dicWGLimitations = null;
		/// <summary>
		/// Limitations whose SourceInfo is null, which is how room-level limitations are told apart
		/// from wall limitations.
		/// </summary>
		private System.Collections.ArrayList m_roomLimitations = null;

		/// <summary>
		/// Cached editor per wall ID; values are either a WinForms Form (graphic or classic editor)
		/// or a WPF Window (UX configurator), hence the object type.
		/// </summary>
		private System.Collections.Generic.Dictionary<System.Guid, object> m_oDECForms;
		/// <summary>
		/// Designer size captured before a maximized size is applied, so the Load handler can put
		/// it back as the size for the normal window state.
		/// </summary>
		private Size m_oDefaultSize;
		private bool m_bInitiallyMaximized;

		/// <summary>
		/// One grid-info list per wall that has been selected at least once; ValidateRoom uses a
		/// missing key to find walls that were never drawn.
		/// </summary>
		private System.Collections.Generic.Dictionary<System.Guid, List<WindowSetGridInfo>> m_dicWSGIInfoCache;
		/// <summary>
		/// Window set next to the selected grid cell; 0 means no neighbor and values above 0 make
		/// image lookups filter by that neighbor, while -1 marks a reset.
		/// </summary>
		private int m_iNeighborWindowSetID = -1;
		private CustomLocation m_eCustomUnitInclusionLocation = CustomLocation.None;
		private bool m_bCustomUnitInclusionOpposite = false;
		/// <summary>
		/// Keeps the relative-width setup in the Shown handler from running more than once.
		/// </summary>
		private bool m_bShownOnce = false;

		private ConfiguratorAppObject m_oConfigApp;
		private clsApplicationConfiguration CenterpointAppConfig;
		private clsApplicationObject CenterpointAppObject;
		private AProgrammingPoints ProgrammingPoints;

		private bool m_bDebug = false;
		private clsUser m_oUser = null;
		private int m_iPKVersion;
		private bool m_bReadOnly = false;
		private ClientInfo m_oQuoteClient;
		private ConfiguratorVersionInfo VersionInfo { get; set; }

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel pnlFormButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.Label lblInformation;
		private System.Windows.Forms.Button btnImportExport;
		private System.Windows.Forms.ContextMenuStrip contextImportExport;
		private System.Windows.Forms.ToolStripMenuItem importFromFileToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem exportToFileToolStripMenuItem;
		private System.Windows.Forms.SplitContainer splitContainerFullForm;
		private System.Windows.Forms.GroupBox groupBoxLimitations;
		private DorroTo.LimitationControl.LimitationContainer limitationContainer;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.SplitContainer splitContainer2;
		private RoomTreeControl roomTreeControl1;
		private WallPropertyControl wallPropertyControl1;
		private System.Windows.Forms.SplitContainer splitContainer3;
		private DragDropDrawControl dragDropDrawControl1;
		private System.Windows.Forms.Integration.ElementHost productSelectionElementHost;

		/// <summary>
		/// Construction order matters: designer controls must exist before they are used, the
		/// hosted product control is created and wired before being placed in its host, and
		/// limitations are calculated before the panel and icons are filled, because
		/// SetLimitationsAndWallTreeIcons reads both limitation fields.
		/// </summary>
		public FormRoomEditor(ARoom oARoom, int iToken, string sToken, NumericDisplayParameters NumericDisplayParameters, ConfiguratorAppObject oConfigApp, ClientInfo quoteClient, clsApplicationConfiguration CenterpointAppConfig, clsQuotation Quote, clsLineItemMaster LIM, clsApplicationObject CenterpointApplicationObject, AProgrammingPoints ProgrammingPoints, System.Drawing.Icon FormIcon, bool Debug, clsUser User, int PKVersionNumber, bool IsReadOnly, ConfiguratorVersionInfo versionInfo)
		{
			// Required for Windows Form Designer support
			InitializeComponent();

			// labels/texts that are set in code
			groupBoxLimitations.Text = Strings.groupBoxLimitationsText;

			// Subscriptions are made before Initialize, so events raised during setup already
			// reach the handlers.
			productTreeAndImagesControl1 = new WeltaRia.UI.ProductTreeAndImagesControl();
			productTreeAndImagesControl1.TreeNodeChosen += new ProductTreeAndImagesControl.TreeNodeChosenHandler(productTreeAndImagesControl1_TreeNodeChosen);
			productTreeAndImagesControl1.Dragging += new ProductTreeAndImagesControl.ProductTreeImageDragging(productTreeAndImagesControl1_Dragging);
			productTreeAndImagesControl1.DisplayHeader = false;
			productTreeAndImagesControl1.EnableDrag = true;
			productTreeAndImagesControl1.TabIndex = 0;
			productTreeAndImagesControl1.HandleSelectedItem += new ProductTreeViewControl.OnSelectedItemHandler(productTreeAndImagesControl1_HandleSelectedItem);
			// A fixed tree width is set first; the Shown handler later turns tree and image widths
			// into relative ones once the form has its real size.
			this.productTreeAndImagesControl1.SetTreeWidth(253);
			this.productSelectionElementHost.Child = this.productTreeAndImagesControl1;

			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			//////////////////////////////
			//Initialize Primary Variables
			this.Text = oARoom.ParadigmPlusAppConfig.ApplicationName;
			m_oQuoteClient = quoteClient;
			m_oARoom = oARoom;
			m_oIDA = (WeltaRia.Data.IAppDataAccess)oARoom.DataAccess;
			m_oAppConfig = oARoom.ParadigmPlusAppConfig;
			m_iToken = iToken;
			m_sToken = sToken;
			m_oNumericDisplayParameters = NumericDisplayParameters;
			this.m_oConfigApp = oConfigApp;
			this.CenterpointAppConfig = CenterpointAppConfig;
			this.CenterpointAppObject = CenterpointApplicationObject;
			this.ProgrammingPoints = ProgrammingPoints;
			this.m_oQuote = Quote;
			this.m_oLIM = LIM;

			// window size, position, and splitter positions on screen
			this.m_oAppPrefs = new ApplicationPrefs(typeof(FormRoomEditor).Assembly.Location);
			this.m_oAppPrefs.Load();
			if (m_oAppPrefs.HasRoomConfiguratorSettings)
			{
				// Captured here, before the size is changed, so the Load handler can restore the
				// designer size under a maximized window.
				this.m_oDefaultSize = this.Size;
				this.m_bInitiallyMaximized = m_oAppPrefs.RoomConfiguratorMaximized;
				this.WindowState = this.m_bInitiallyMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
				// When maximized, the size is set to the full primary screen; otherwise the saved
				// size is used.
				this.Size = this.m_bInitiallyMaximized ? Screen.PrimaryScreen.Bounds.Size : this.m_oAppPrefs.RoomConfiguratorSize;
				// Each saved splitter position goes through SetSplitterDistance, so a value that
				// no longer fits the control is ignored and the designer value stays.
				SetSplitterDistance(this.splitContainerFullForm, this.m_oAppPrefs.RoomConfiguratorHSplitterPos);
				SetSplitterDistance(this.splitContainer2, this.m_oAppPrefs.RoomConfiguratorVTopSplitterPos);
				SetSplitterDistance(this.splitContainer3, this.m_oAppPrefs.RoomConfiguratorVBottomSplitterPos);
			}

			// hook up events for sub controls
			roomTreeControl1.SelectRoom += new RoomTreeControl.SelectRoomHandler(roomTreeControl1_SelectRoom);
			roomTreeControl1.SelectWall += new RoomTreeControl.SelectWallHandler(roomTreeControl1_SelectWall);
			// The draw control asks for an editor form by wall ID and asks for it to be discarded;
			// both go through the m_oDECForms cache.
			dragDropDrawControl1.GetDEC += new DragDropDrawControl.GetDECHandler(GetDEC);
			dragDropDrawControl1.DisposeDEC += new DragDropDrawControl.DisposeDECHandler(DisposeDEC);
			dragDropDrawControl1.GridSelectionChanged += new DragDropDrawControl.GridSelectionChangedHandler(dragDropDrawControl1_GridSelectionChanged);
			dragDropDrawControl1.AfterBuildWindowGroup += new DragDropDrawControl.AfterBuildWindowGroupHandler(dragDropDrawControl1_AfterBuildWindowGroup);
			// After each redraw the property control re-reads wall dimensions straight from the
			// draw control's event.
			dragDropDrawControl1.AfterRedraw += new DragDropDrawControl.AfterRedrawHandler(wallPropertyControl1.RefreshWallDimensions);
			dragDropDrawControl1.RefreshLimitations += new DragDropDrawControl.RefreshLimitationsHandler(dragDropDrawControl1_RefreshLimitations);
			dragDropDrawControl1.CalculateLimitations += new DragDropDrawControl.CalculateLimitationsHandler(this.dragDropDrawControl1_CalculateLimitations);

			// Panel and row changes are routed here so they can be refused while the active wall
			// already has grid content.
			wallPropertyControl1.PanelCountChanged += new WallPropertyControl.PanelCountChangedHandler(wallPropertyControl1_PanelCountChanged);
			wallPropertyControl1.RowCountChanged += new EventHandler<RowCountChangedEventArgs>(wallPropertyControl1_RowCountChanged);
			wallPropertyControl1.DimensionChanged += new WallPropertyControl.DimensionChangedHandler(wallPropertyControl1_DimensionChanged);
			wallPropertyControl1.RefreshLimitations += new WallPropertyControl.RefreshLimitationsHandler(wallPropertyControl1_RefreshLimitations);
			wallPropertyControl1.CalculateLimitations += new WallPropertyControl.CalculateLimitationsHandler(this.wallPropertyControl1_CalculateLimitations);

			// initialize sub controls
			productTreeAndImagesControl1.Initialize(m_oAppConfig, false);
			dragDropDrawControl1.Initialize(m_oAppConfig, m_oARoom);
			this.m_iNeighborWindowSetID = -1;
			this.m_eCustomUnitInclusionLocation = CustomLocation.None;
			this.m_bCustomUnitInclusionOpposite = false;
			// Both caches are sized to the wall count because they hold at most one entry per
			// wall.
			m_oDECForms = new Dictionary<Guid, object>(m_oARoom.Walls.Count);
			m_dicWSGIInfoCache = new Dictionary<Guid, List<WindowSetGridInfo>>(m_oARoom.Walls.Count);
			wallPropertyControl1.Initialize(m_oNumericDisplayParameters, m_oARoom);

			// The import/export button shows in debug mode or when there is no user object;
			// otherwise it is hidden for users holding the "HideConfiguratorOtherButton" right.
			bool bShow = true;
			if (!oARoom.DataAccess.DebugMode && oARoom.DataAccess.UserObject != null)
			{
				bShow = !oARoom.DataAccess.UserObject.ValidateSecurity("HideConfiguratorOtherButton");
			}
			this.btnImportExport.Visible = bShow;

			if (FormIcon != null)
			{
				this.Icon = FormIcon;
			}
			// These flags feed the editor forms built later in CreateGraphicOrClassicDEC and
			// CreateGraphicDecFormWrapper.
			this.Debug = Debug;
			this.User = User;
			this.PKVersion = PKVersionNumber;
			this.ReadOnly = IsReadOnly;
			this.roomTreeControl1.Initialize(m_oARoom);
			// Whole-room calculation with PK logic, with no wall given and RoomLevelOnly false, so
			// m_dicWGLimitations is assigned before the panel is filled.
			DoCalcLimitations(this.m_oARoom, null, true);
			this.SetLimitationsAndWallTreeIcons();

            this.VersionInfo = versionInfo;
        }

		/// <summary>
		/// SplitterDistance throws when the value does not fit the container's current size or
		/// panel minimums; the empty catch leaves the existing distance in place.
		/// </summary>
		private void SetSplitterDistance(SplitContainer SplitContainer, int SplitterDistance)
		{
			try
			{
				SplitContainer.SplitterDistance = SplitterDistance;
			}
			catch { }
		}

		/// <summary>
		/// Starts a drag whose data is the product ID as a string; the draw control's drag-enter
		/// handler accepts only strings that parse as an int.
		/// </summary>
		private void productTreeAndImagesControl1_Dragging(int DragID)
		{
			this.DoDragDrop(DragID.ToString(), System.Windows.Forms.DragDropEffects.All);
		}

		/// <summary>
		/// The chosen node's Tag holds its TreeNodeData, and the node is selected in the tree by
		/// ID, brand ID and node type together.
		/// </summary>
		private void productTreeAndImagesControl1_TreeNodeChosen(TreeNodeInTree ChosenTreeNode)
		{
			WeltaRia.Data.TreeNodeData tnd = (WeltaRia.Data.TreeNodeData)ChosenTreeNode.TreeNode.Tag;
			this.productTreeAndImagesControl1.ProductTreeViewControl.SelectTreeNode(tnd.ID, tnd.BrandID, tnd.TreeNodeDataType);
		}

        /// <summary>
        /// A WindowSetID of 0 loads the full product tree; any other value, including the -1 sent
        /// on a wall or room change, loads the custom tree for that neighbor, location and side.
        /// The values are stored for HandleSelectedItem, and the last selection is restored when
        /// the tree allows it; otherwise no node is selected.
        /// </summary>
        private void dragDropDrawControl1_GridSelectionChanged(int WindowSetID, CustomLocation CustomUnitInclusionLocation, bool Opposite)
		{
			Cursor.Current = Cursors.WaitCursor;
			this.productTreeAndImagesControl1.Clear();
			if (WindowSetID == 0)
			{
				this.productTreeAndImagesControl1.ProductTreeViewControl.Initialize(m_oIDA, m_oAppConfig, false, this.m_iToken, true);
			}
			else
			{
				this.productTreeAndImagesControl1.ProductTreeViewControl.InitializeCustom(this.m_oIDA, WindowSetID, this.m_oAppConfig, false, CustomUnitInclusionLocation, Opposite, m_iToken);
			}
			this.m_eCustomUnitInclusionLocation = CustomUnitInclusionLocation;
			this.m_bCustomUnitInclusionOpposite = Opposite;
			this.m_iNeighborWindowSetID = WindowSetID;
			if (!this.productTreeAndImagesControl1.ProductTreeViewControl.RestoreLastSelected())
			{
				this.productTreeAndImagesControl1.ProductTreeViewControl.SetNoTreeNodeAsSelected(true);
			}
			Cursor.Current = Cursors.Default;
		}

		/// <summary>
		/// Drops the cached editor of a rebuilt wall so the next GetDEC builds a fresh one for the
		/// changed window group.
		/// </summary>
		private void dragDropDrawControl1_AfterBuildWindowGroup(AWindowGroup oWG)
		{
			DisposeDEC(oWG.ID);
			wallPropertyControl1.RefreshWallDimensions();
		}

		private void wallPropertyControl1_DimensionChanged()
		{
			this.dragDropDrawControl1.Redraw();
		}

		/// <summary>
		/// Returns false to refuse the new count. Example: the active wall's grid list has 2
		/// entries and Panels is 3, so a request for 4 is refused; an empty or null list lets any
		/// count through and updates Panels.
		/// </summary>
		private bool wallPropertyControl1_PanelCountChanged(int iNewCount)
		{
			bool bOkay;
			if (this.dragDropDrawControl1.ActiveWindowSetGridInfoList != null && this.dragDropDrawControl1.ActiveWindowSetGridInfoList.Count > 0 && this.dragDropDrawControl1.Panels != iNewCount)
			{
				bOkay = false;
			}
			else
			{
				this.dragDropDrawControl1.Panels = iNewCount;
				bOkay = true;
			}
			return bOkay;
		}

		/// <summary>
		/// Same rule as the panel count, but the refusal goes back through e.Cancel instead of a
		/// return value.
		/// </summary>
		private void wallPropertyControl1_RowCountChanged(object sender, RowCountChangedEventArgs e)
		{
			if (this.dragDropDrawControl1.ActiveWindowSetGridInfoList != null && this.dragDropDrawControl1.ActiveWindowSetGridInfoList.Count > 0 && this.dragDropDrawControl1.Rows != e.NewRowCount)
			{
				e.Cancel = true;
				return;
			}
			this.dragDropDrawControl1.Rows = e.NewRowCount;
		}

		/// <summary>
		/// On first selection an empty grid-info list is cached for the wall; the same list object
		/// is handed to the draw control each later time the wall is selected.
		/// </summary>
		private void roomTreeControl1_SelectWall(AWindowGroup WG)
		{
			if (!m_dicWSGIInfoCache.ContainsKey(WG.ID))
			{
				m_dicWSGIInfoCache.Add(WG.ID, new List<WindowSetGridInfo>(WG.WindowSets.Count));
			}
			m_oActiveWall = WG;
			RoomElementChanged(true);
		}
		private void roomTreeControl1_SelectRoom(ARoom Room)
		{
			m_oActiveWall = null;
			RoomElementChanged(false);
		}

		/// <summary>
		/// Passing -1 resets the product tree to the custom path with no neighbor and sets
		/// m_iNeighborWindowSetID to -1, so image lookups then use the unfiltered overload. Drawing
		/// and product images are enabled only for a wall, and with no wall the draw and property
		/// controls get null.
		/// </summary>
		private void RoomElementChanged(bool bEnable)
		{
			dragDropDrawControl1_GridSelectionChanged(-1, CustomLocation.None, false);

			dragDropDrawControl1.Enabled = bEnable;
			this.productTreeAndImagesControl1.SetImagesVisible(bEnable);
			if (m_oActiveWall != null && m_dicWSGIInfoCache.ContainsKey(m_oActiveWall.ID))
			{
				this.dragDropDrawControl1.ActiveWindowSetGridInfoList = m_dicWSGIInfoCache[m_oActiveWall.ID];
			}
			else
			{
				this.dragDropDrawControl1.ActiveWindowSetGridInfoList = null;
			}
			dragDropDrawControl1.ActiveWindowGroup = m_oActiveWall;
			wallPropertyControl1.ActiveWindowGroup = m_oActiveWall;
			SetLimitationsAndWallTreeIcons();
		}

		/// <summary>
		/// Builds the image panel content: tree node tiles for the node's children, then product
		/// tiles for its ID. A null node shows the base level with no products; a negative ID
		/// yields an empty product list; a neighbor ID above 0 asks for images that fit next to
		/// that neighbor.
		/// </summary>
		private void productTreeAndImagesControl1_HandleSelectedItem(WeltaRia.Data.TreeNodeData oTreeNodeData, System.Windows.Controls.TreeViewItem TreeNode)
		{
			System.Collections.Generic.IEnumerable<IProductTreeImage> products = null;
			System.Collections.Generic.List<TreeNodeInTree> nodes = null;

			if (oTreeNodeData == null)
			{
				nodes = GetProductTreeNodeImages(this.productTreeAndImagesControl1.ProductTreeViewControl.BaseLevelTreeNodes());
				products = null; //<-- no products at top level of tree.
			}
			else
			{
				nodes = GetProductTreeNodeImages(TreeNode.Items);

				int iProductID = oTreeNodeData.ID;
				WindowSetImagesList productList = new WindowSetImagesList();
				if (iProductID >= 0)
				{
					if (this.m_iNeighborWindowSetID > 0)
					{
						productList = m_oIDA.GetWindowSetImages(iProductID, this.m_iNeighborWindowSetID, this.m_eCustomUnitInclusionLocation, this.m_bCustomUnitInclusionOpposite);
					}
					else
					{
						productList = m_oIDA.GetWindowSetImages(iProductID);
					}

					//Check logic products
					WindowSetImagesList oAlterList = m_oActiveWall.LibraryObject.ModifyWindowSetImagesList(productList, this.m_iNeighborWindowSetID);
					if (oAlterList != null)
						productList = oAlterList;
				}
				products = GetProductTreeImages(productList);
			}

			// displaying images and products
			this.productTreeAndImagesControl1.ShowImages(GetProductTreeImages(products, nodes), TreeNode);
		}

		private void dragDropDrawControl1_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
		}

		private void dragDropDrawControl1_DragLeave(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Copy is allowed only for string data that parses as an int, e.g. "42" gives Copy while
		/// "abc" or non-string data gives None.
		/// </summary>
		private void dragDropDrawControl1_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			e.Effect = DragDropEffects.None;
			int iSelectedImageContainerID;
			if (e.Data.GetDataPresent(DataFormats.StringFormat) && int.TryParse((string)e.Data.GetData(DataFormats.StringFormat), out iSelectedImageContainerID))
			{
				e.Effect = DragDropEffects.Copy;
			}
		}

		private void dragDropDrawControl1_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			int iSelectedImageContainerID;
			if (e.Effect == System.Windows.Forms.DragDropEffects.Copy)
			{
				if (int.TryParse((string)e.Data.GetData(DataFormats.StringFormat), out iSelectedImageContainerID))
				{
				}
			}
		}

		#region Events handling button presses for OK/Cancel/Show unit
		/// <summary>
		/// On success, soft stops are cleared from every wall before OK is set; on failure the
		/// message from ValidateRoom is shown and the dialog stays open.
		/// </summary>
		private void btnOk_Click(object sender, System.EventArgs e)
		{
			string sError;
			if (ValidateRoom(out sError))
			{
				foreach (AWindowGroup oWG in m_oARoom.Walls)
				{
					BusinessLogicDEC.ClearSoftStops(oWG); //Make sure there are no lingering soft stops that don't accociate with a passed one.
				}

				this.DialogResult = System.Windows.Forms.DialogResult.OK;
			}
			else
			{
				MessageBox.Show(this, sError, Strings.SaveRoom);
			}
		}

		/// <summary>
		/// Checks in order: every wall has at least one window set; the limitations dialog is not
		/// cancelled; non-information limitations are allowed only for users with
		/// "AllowHardLimitations"; no wall has a hard stop. The first failing check decides the
		/// result.
		/// </summary>
		private bool ValidateRoom(out string ErrorMessage)
		{
			bool bRoomValid = true;
			ErrorMessage = null;

			foreach (AWindowGroup oWG in m_oARoom.Walls)
			{
				// One empty wall is enough to fail the room, so the loop stops there.
				if (oWG.WindowSets.Count == 0)
				{
					bRoomValid = false;
					break;
				}

				// There are no grid display parameters when something in a window group was never selected, so redraw the window group to get them.
                if (!m_dicWSGIInfoCache.ContainsKey(oWG.ID))
                {
                    oWG.DrawEntireUnitDimensions = false;
                    oWG.DrawMe();
                }
			}

			if (bRoomValid == false)
			{
				ErrorMessage = Strings.BeforeYouCanSaveYouMustHaveEveryWallPopulatedWithProducts;
				return false;
			}

			ArrayList oLimitations;

			// Recalculated here from the room itself rather than read from the cached limitation
			// fields.
			oLimitations = m_oARoom.CalcAllLimitations();

			bool bValid, bDimensionHardStop = false;

			if (oLimitations.Count > 0)
			{
				bValid = true;
				AWindowGroup oActiveWG = m_oActiveWall;
				// The user sees every limitation and may cancel; cancelling returns false without
				// an error message.
				WeltaRia.DEC.LimitationsForm oError = new LimitationsForm(oLimitations, ref oActiveWG, false, this.m_oConfigApp.User, SpecialOrderStatus.None, false, false);
				DialogResult result = oError.ShowDialog();
				if (result == DialogResult.Cancel)
				{
					return false;
				}

				foreach (Limitations oLimit in oLimitations)
				{
					if (oLimit.LimitationLevel != LimitationLevels.Information)
					{
						bValid = false;
					}
				}

				// A null user is treated like a user without the right, so any limitation above
				// Information blocks saving.
				if (this.User == null || ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.User.SecurityXML, "AllowHardLimitations") == false)
				{
					if (bValid == false)
					{
						ErrorMessage = Strings.BeforeYouCanSaveYouMustAddressHardStopLimitationsOnEveryWall;
						return false;
					}
				}
			}

			// i is the wall's position in Walls and is used as the key into WallNames; e.g. a hard
			// stop on the third wall reports WallNames[2], or an empty name when that key is
			// missing.
			int i = 0;
			foreach (AWindowGroup oWG in m_oARoom.Walls)
			{
				if (BusinessLogicDEC.CheckForHardStop(oWG, true, out bDimensionHardStop))
				{
					ErrorMessage = string.Format(bDimensionHardStop ? Strings.WindowGroupDimensionHardStop : Strings.OtherHardStop, m_oARoom.WallNames.ContainsKey(i) ? m_oARoom.WallNames[i] : "");
					return false;
				}
				i++;
			}

			return bRoomValid;
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		}

		#endregion

		#region Events/functions relating to DEC

		/// <summary>
		/// Builds the editor for the wall with this ID and adds it to m_oDECForms, whose Add throws
		/// if the ID is already cached.
		/// </summary>
		private void CreateDEC(System.Guid WindowGroupID)
		{
			CreateDEC(WindowGroupID, null);
		}

		/// <summary>
		/// Returns null and caches nothing when no wall has the ID. The UX configurator is chosen
		/// when the app config always asks for it or the user holds
		/// "UseCombinedProductSelectionAndDEC"; otherwise a graphic or classic editor is built.
		/// </summary>
		private object CreateDEC(System.Guid WindowGroupID, Limitations Limitation)
		{
			object oDECForm = null;

			for (int i = 0; i < m_oARoom.Walls.Count; i++)
			{
				AWindowGroup oAWG = m_oARoom.Walls[i];
				if (oAWG.ID == WindowGroupID)
				{
					string sFormTitle = BusinessLogicDEC.GetDECFormTitle(oAWG.ParadigmPlusAppConfig, m_oQuoteClient);
					if (this.m_oAppConfig.AlwaysUseUXConfigurator || (m_oIDA.UserObject != null && m_oIDA.UserObject.ValidateSecurity("UseCombinedProductSelectionAndDEC")))
					{
						oDECForm = CreateUXConfigurator(oAWG, sFormTitle, Limitation);
						this.m_oDECForms.Add(oAWG.ID, oDECForm);
					}
					else
					{
						oDECForm = CreateGraphicOrClassicDEC(oAWG, sFormTitle, Limitation);
						m_oDECForms.Add(oAWG.ID, oDECForm);
					}
					break;
				}
			}
			return oDECForm;
		}

		private void GetDEC(Guid WindowGroupID)
		{
			GetDEC(WindowGroupID, null);
		}

		/// <summary>
		/// Reuses a cached editor when one exists, in which case the given limitation is not passed
		/// on; only a newly created editor receives it. The result, possibly null, is handed to the
		/// draw control.
		/// </summary>
		private void GetDEC(Guid WindowGroupID, Limitations Limitation)
		{
			object objDECForm;
			object oDECForm = null;
			if (this.m_oDECForms.TryGetValue(WindowGroupID, out objDECForm))
			{
				oDECForm = objDECForm;
			}
			else
			{
				oDECForm = CreateDEC(WindowGroupID, Limitation);
			}
			dragDropDrawControl1.DECForm = oDECForm;
		}

		/// <summary>
		/// Disposes only WinForms editors, then removes the entry either way so the next GetDEC
		/// creates a new one.
		/// </summary>
		void DisposeDEC(Guid WindowGroupID)
		{
			object objDECForm;
			if (this.m_oDECForms.TryGetValue(WindowGroupID, out objDECForm))
			{
                if (objDECForm is Form)
                {
                    ((System.Windows.Forms.Form)objDECForm).Dispose();
                }

                this.m_oDECForms.Remove(WindowGroupID);
			}
		}

		/// <summary>
		/// Shows the cached editor modally; WinForms forms get this form as owner, WPF windows are
		/// shown without one. Nothing happens if the wall has no cached editor.
		/// </summary>
		private void ShowDECForm(Guid WindowGroupID)
		{
			object objDECForm;
			if (this.m_oDECForms.TryGetValue(WindowGroupID, out objDECForm))
			{
				// note: if DEC you can use ShowDialog
				if (objDECForm is System.Windows.Forms.Form)
				{
					((System.Windows.Forms.Form)objDECForm).ShowDialog(this);
				}
				else
				{ // this is for WPF (the UX Configurator)
					((System.Windows.Window)objDECForm).ShowDialog();
				}
			}
		}
		#endregion

		#region Functions that faciliate launching DEC

		private object CreateUXConfigurator(AWindowGroup oAWG, string FormTitle)
		{
			return this.CreateUXConfigurator(oAWG, FormTitle, null);
		}

		private object CreateUXConfigurator(AWindowGroup oAWG, string FormTitle, Limitations oLimitation)
		{
			// Opens the combined configurator in line-edit context for one wall, with this form's
			// handle, tokens, quote, line item master and read-only flag.
			return new CombinedProductSelectionAndDEC(new CombinedProductSelectionAndDECConfiguration(null, this.m_oLIM, this.m_oConfigApp, this.m_oQuote, false, false, m_oIDA, null, this.m_sToken, this.Icon, FormTitle, this.m_oNumericDisplayParameters.DisplayMeasurementType, this.m_oNumericDisplayParameters.FractionTolerance, false, false, this.VersionInfo,
                false, -1, true, false, false, this.m_bReadOnly, this.CenterpointAppObject, ProgrammingPoints, null, null, this.CenterpointAppConfig, oAWG, new ConfigurationSessionPerformanceInfo(), this.Handle, null, false, null, null, null), ConfigurationSessionContexts.EditLine, null, oLimitation);
		}

		/// <summary>
		/// The app config's UseGraphicDec picks the graphic editor wrapper; otherwise the classic
		/// DECForm. Both get the computed title and this form's icon.
		/// </summary>
		private object CreateGraphicOrClassicDEC(AWindowGroup oAWG, string FormTitle, Limitations oLimitation)
		{
			System.Windows.Forms.Form form = m_oAppConfig.UseGraphicDec ? CreateGraphicDecFormWrapper(oAWG, false, false, SpecialOrderStatus.None, true, true, false, oLimitation) : new DECForm(oAWG, false, m_oNumericDisplayParameters, this.Icon, this.m_bDebug, false, this.m_oUser, SpecialOrderStatus.None, this.m_iPKVersion, this.m_bReadOnly, m_iToken, true, true, m_oConfigApp, false, new ConfigurationSessionPerformanceInfo(), oLimitation);
			form.Text = FormTitle;
			form.Icon = this.Icon;

			return form;
		}

		private object CreateGraphicOrClassicDEC(AWindowGroup oAWG, string FormTitle)
		{
			return CreateGraphicOrClassicDEC(oAWG, FormTitle, null);
		}

		/// <summary>
		/// Builds the graphic editor from a configuration carrying the wall, display parameters and
		/// the debug, user, PK version, read-only and token values set on this form.
		/// </summary>
		private System.Windows.Forms.Form CreateGraphicDecFormWrapper(AWindowGroup oWG, bool AddingStandard, bool AddingWindowsetStandard, SpecialOrderStatus status, bool Edit, bool DisableAddDelete, bool preLoad, Limitations oLimitation)
		{
			return new FormMain(new DecGraphicConfiguration(oWG, AddingStandard, m_oNumericDisplayParameters, Icon, m_bDebug, AddingWindowsetStandard, m_oUser, status, m_iPKVersion, m_bReadOnly, m_iToken, Edit, DisableAddDelete, preLoad, null, null, true, new ConfigurationSessionPerformanceInfo()), m_oConfigApp, null, oLimitation);
		}

		/// <summary>
		/// Deferred iterator; the list is enumerated only when the image control walks the result.
		/// </summary>
		private IEnumerable<IProductTreeImage> GetProductTreeImages(WeltaRia.Data.WindowSetImagesList WindowSets)
		{
			foreach (WindowSetImages wsi in WindowSets)
			{
				yield return wsi;
			}
		}

		/// <summary>
		/// Deferred as well, yielding tree nodes first, then products; a null argument contributes
		/// nothing.
		/// </summary>
		private IEnumerable<IProductTreeImage> GetProductTreeImages(IEnumerable<IProductTreeImage> Products, List<TreeNodeInTree> TreeNodesInTree)
		{
			if (TreeNodesInTree != null)
			{
				foreach (TreeNodeInTree node in TreeNodesInTree)
				{
					yield return node;
				}
			}
			if (Products != null)
			{
				foreach (IProductTreeImage wsi in Products)
				{
					yield return wsi;
				}
			}
		}

		/// <summary>
		/// Returns null, not an empty list, when the configuration turns node images off. Each
		/// child node's Tag must be a TreeNodeData, and nodes without an image path are still
		/// listed, just without image paths.
		/// </summary>
		private List<TreeNodeInTree> GetProductTreeNodeImages(System.Windows.Controls.ItemCollection TreeNodes)
		{
			List<TreeNodeInTree> retList = null;
			if (this.m_oAppConfig.DisplayImagesForProductTreeNodes)
			{
				retList = new List<TreeNodeInTree>();
				foreach (System.Windows.Controls.TreeViewItem node in TreeNodes)
				{
					WeltaRia.Data.TreeNodeData tnd = (WeltaRia.Data.TreeNodeData)node.Tag;
					TreeNodeInTree tnit = new TreeNodeInTree();
					tnit.DisplayName = node.Header.ToString();
					tnit.Type = ProductTreeImageType.TreeNode;
					tnit.TreeNode = node;
					string sImageRelativePath = tnd.ImageRelativePath;
					if (String.IsNullOrEmpty(sImageRelativePath) == false)
					{
						tnit.ImageBasePath = this.m_oIDA.ConfiguratorImagesPath;
						tnit.ImageRelativePath = sImageRelativePath;
					}
					retList.Add(tnit);
				}
			}
			return retList;
		}

		#endregion Functions that faciliate launching DEC

		#region Security flags

		// These are used by the code above
		public bool Debug
		{
			get
			{
				return m_bDebug;
			}
			set
			{
				m_bDebug = value;
			}
		}

		public clsUser User
		{
			get
			{
				return m_oUser;
			}
			set
			{
				m_oUser = value;
			}
		}

		public int PKVersion
		{
			get
			{
				return this.m_iPKVersion;
			}
			set
			{
				this.m_iPKVersion = value;
			}
		}

		public bool ReadOnly
		{
			get
			{
				return this.m_bReadOnly;
			}
			set { this.m_bReadOnly = value; }
		}

		#endregion Security flags

		#region Import/Export

		/// <summary>
		/// Opens the import/export menu at the button's top-left corner.
		/// </summary>
		private void btnImportExport_Click(object sender, EventArgs e)
		{
			contextImportExport.Show(btnImportExport, new System.Drawing.Point(0, 0));
		}

		/// <summary>
		/// Import steps: read the file, unzip it with the shared key, show the current and file PK
		/// versions, check for a room root element, then replace the room data. Errors before the
		/// room is touched leave it unchanged; errors after ClearAllData close the form with
		/// Cancel.
		/// </summary>
		private void importFromFileToolStripMenuItem_Click(object sender, EventArgs e)
		{
			OpenFileDialog oOpenFile = new OpenFileDialog();
			oOpenFile.InitialDirectory = ".";
			oOpenFile.Filter = "PPX files (*.PPX)|*.PPX";
			oOpenFile.FilterIndex = 1;
			oOpenFile.RestoreDirectory = true;
			oOpenFile.CheckFileExists = true;
			oOpenFile.CheckPathExists = true;

			if (oOpenFile.ShowDialog() == DialogResult.OK)
			{
				Cursor.Current = Cursors.WaitCursor;
				string roomXML;
				bool bValidRoomXML;
				try
				{
					roomXML = Zip.UnZipData(GetFile(oOpenFile.FileName), m_cPassword);
					string sPKVersion = Strings.CurrentPKVersion + this.m_iPKVersion.ToString() + Environment.NewLine;
					// The unit PK version is read from the unzipped XML and only shown to the
					// user; it does not block the import.
					sPKVersion = sPKVersion + Strings.UnitPKVersion + Room.GetUnitPKVersion(roomXML).ToString() + Environment.NewLine;
					MessageBox.Show(this, sPKVersion);
					bValidRoomXML = IsValidRoomXML(roomXML);
				}
				catch (Exception ex)
				{
					Cursor.Current = Cursors.Default;
					MessageBox.Show(this, ex.Message, Strings.ImportFailed, MessageBoxButtons.OK, MessageBoxIcon.Error);
					return;
				}
				if (bValidRoomXML)
				{
					try
					{
						// Existing data is cleared before the new XML is loaded, which is why a
						// load failure closes the dialog.
						this.m_oARoom.ClearAllData();
						this.m_oARoom.LoadSerialization(roomXML, false);
						UpdateTheWorld();
					}

					catch (Exception ex)
					{
						MessageBox.Show(this, ex.Message, Strings.ImportFailed, MessageBoxButtons.OK, MessageBoxIcon.Error);
						this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
						this.Close();
					}
				}
				else
				{
					MessageBox.Show(this, Strings.NoRoomDataFoundInPPXFile, Strings.ImportFailed);
				}
			}
		}

		/// <summary>
		/// Resets every per-wall state after the room was replaced: cached editors, active wall and
		/// grid-info cache, then rebuilds the tree and leaves the room selected.
		/// </summary>
		private void UpdateTheWorld()
		{
			m_oDECForms.Clear();
			m_oActiveWall = null;
			m_dicWSGIInfoCache.Clear();

			roomTreeControl1.Initialize(m_oARoom);
			RoomElementChanged(false);
		}

		/// <summary>
		/// A true result needs a root element named exactly "room". Malformed XML makes LoadXml
		/// throw, which the import handler catches and reports.
		/// </summary>
		private bool IsValidRoomXML(string UnitConfigurationXML)
		{
			bool bIsValid = false;
			XmlDocument doc = new XmlDocument();
			// With no resolver, external DTDs and entities referenced by the file are not fetched.
			doc.XmlResolver = null;
			doc.LoadXml(UnitConfigurationXML);
			if (doc.DocumentElement != null && doc.DocumentElement.Name == "room")
			{
				bIsValid = true;
			}
			return bIsValid;
		}

		/// <summary>
		/// Serializes the room with the current PK version, zips it with the shared key and writes
		/// it to the chosen file.
		/// </summary>
		private void exportToFileToolStripMenuItem_Click(object sender, EventArgs e)
		{
			SaveFileDialog oSaveFile = new SaveFileDialog();

			oSaveFile.InitialDirectory = ".";
			oSaveFile.Filter = "PPX files (*.PPX)|*.PPX";
			oSaveFile.FilterIndex = 1;
			oSaveFile.OverwritePrompt = true;
			oSaveFile.RestoreDirectory = true;

			oSaveFile.FileName = "export.PPX";

			if (oSaveFile.ShowDialog() == DialogResult.OK)
			{
				System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
				byte[] Save = Zip.ZipData(m_oARoom.GetSerialization(false, m_iPKVersion), m_cPassword);
				// OpenOrCreate keeps any old file content, so SetLength(0) truncates it before the
				// new bytes are written.
				FileStream fileobj = new FileStream(oSaveFile.FileName, FileMode.OpenOrCreate);

				fileobj.SetLength(0);

				BinaryWriter sw = new BinaryWriter(fileobj);
				sw.Write(Save);
				sw.Close();
				fileobj.Close();
				System.Windows.Forms.Cursor.Current = Cursors.Default;
			}
		}

		/// <summary>
		/// Reads the whole file into one array sized to the file length; Convert.ToInt32 throws for
		/// lengths above Int32.MaxValue.
		/// </summary>
		private byte[] GetFile(string FileAndPath)
		{
			byte[] AllBytesFile = null;

			FileStream FileToGet = new FileStream(FileAndPath, FileMode.Open);
			BinaryReader InFile = new BinaryReader(FileToGet);

			AllBytesFile = new byte[FileToGet.Length];
			InFile.Read(AllBytesFile, 0, Convert.ToInt32(FileToGet.Length));
			InFile.Close();
			FileToGet.Close();

			return AllBytesFile;
		}

		#endregion Import/Export

		#region Size and splitter persistence

		/// <summary>
		/// Reloads preferences before writing so every value other than the room configurator
		/// fields comes from the file's current contents, then stores size, the three splitter
		/// positions and the maximized state and marks the settings as present.
		/// </summary>
		private void FormRoomEditor_FormClosing(object sender, FormClosingEventArgs e)
		{
			this.m_oAppPrefs.Load();
			this.m_oAppPrefs.RoomConfiguratorSize = this.Size;
			this.m_oAppPrefs.RoomConfiguratorHSplitterPos = this.splitContainerFullForm.SplitterDistance;
			this.m_oAppPrefs.RoomConfiguratorVTopSplitterPos = this.splitContainer2.SplitterDistance;
			this.m_oAppPrefs.RoomConfiguratorVBottomSplitterPos = this.splitContainer3.SplitterDistance;
			this.m_oAppPrefs.RoomConfiguratorMaximized = this.WindowState == FormWindowState.Maximized;
			this.m_oAppPrefs.HasRoomConfiguratorSettings = true;
			this.m_oAppPrefs.Save();
		}

		/// <summary>
		/// The designer's fixed panels keep splitter positions steady while the form is sized
		/// during construction; after that all panels resize proportionally.
		/// </summary>
		private void FormRoomEditor_Load(object sender, EventArgs e)
		{
			// SplitterDistances change how the fixed panels should behave after this
			this.splitContainer2.FixedPanel = FixedPanel.None;
			this.splitContainerFullForm.FixedPanel = FixedPanel.None;
			this.splitContainer3.FixedPanel = FixedPanel.None;

			// Puts the designer size back while the window stays maximized, replacing the
			// full-screen size set in the constructor.
			if (this.m_bInitiallyMaximized)
			{
				this.Size = this.m_oDefaultSize;
			}
		}

		/// <summary>
		/// Runs only on the first Shown event, once the hosted control has its laid-out size.
		/// </summary>
		private void FormRoomEditor_Shown(object sender, EventArgs e)
		{
			if (this.m_bShownOnce == false)
			{
				this.m_bShownOnce = true;
				this.productTreeAndImagesControl1.SetTreeAndImagesWidthsAsRelative();
			}
		}
		#endregion Size and splitter persistence

		#region Limitations panel

		/// <summary>
		/// Refreshes the panel and icons from the cached limitation fields without recalculating.
		/// </summary>
		private void dragDropDrawControl1_RefreshLimitations()
		{
			SetLimitationsAndWallTreeIcons();
		}

		private void wallPropertyControl1_RefreshLimitations()
		{
			SetLimitationsAndWallTreeIcons();
		}

		private void wallPropertyControl1_CalculateLimitations(ARoom Room, AWindowGroup oWG, bool RunPKLogic)
		{
			DoCalcLimitations(Room, oWG, RunPKLogic);
		}

		private void dragDropDrawControl1_CalculateLimitations(ARoom Room, AWindowGroup oWG, bool RunPKLogic)
		{
			DoCalcLimitations(Room, oWG, RunPKLogic);
		}

		/// <summary>
		/// Shortcut that always includes wall-level limitations.
		/// </summary>
		internal void DoCalcLimitations(ARoom Room, AWindowGroup oWG, bool RunPKLogic)
		{
			DoCalcLimitations(Room, oWG, false, RunPKLogic);
		}

		/// <summary>
		/// With no wall, the whole room is calculated: null-source results become room limitations
		/// and wall-source ones are grouped by wall ID, replacing the whole wall dictionary unless
		/// RoomLevelOnly is set. With a wall, only that wall's entry is replaced and every result
		/// with a source counts as a wall limitation. In both cases m_roomLimitations is replaced.
		/// </summary>
		internal void DoCalcLimitations(ARoom Room, AWindowGroup oWG, bool RoomLevelOnly, bool RunPKLogic)
		{
			ArrayList arlRoomLimitations = new ArrayList();
			Dictionary<Guid, ArrayList> dicWGLimitationsLocal = new Dictionary<Guid, ArrayList>();

			if (oWG == null)
			{
				ArrayList arl = Room.CalcAllLimitations(null, RoomLevelOnly, RunPKLogic);
				foreach (Limitations lim in arl)
				{
					if (lim.SourceInfo == null)
					{
						arlRoomLimitations.Add(lim);
					}
					else if (!RoomLevelOnly && lim.SourceInfo is WallSourceInfo)
					{
						AWindowGroup wg = ((WallSourceInfo)lim.SourceInfo).SourceWall;
						if (!dicWGLimitationsLocal.ContainsKey(wg.ID))
						{
							ArrayList arlWGLimitationsLocal = new ArrayList();
							arlWGLimitationsLocal.Add(lim);
							dicWGLimitationsLocal.Add(wg.ID, arlWGLimitationsLocal);
						}
						else
						{
							dicWGLimitationsLocal[wg.ID].Add(lim);
						}
					}
				}
				if (!RoomLevelOnly)
				{
					m_dicWGLimitations = dicWGLimitationsLocal;
				}
			}
			else
			{
				ArrayList arl = Room.CalcAllLimitations(oWG, false, RunPKLogic);
				ArrayList arlWGLimitationsLocal = new ArrayList();
				foreach (Limitations lim in arl)
				{
					if (lim.SourceInfo == null)
					{
						arlRoomLimitations.Add(lim);
					}
					else
					{
						arlWGLimitationsLocal.Add(lim);
					}
				}
				// When no whole-room calculation has filled the dictionary yet, the single-wall
				// results are not stored.
				if (m_dicWGLimitations != null)
				{
					if (m_dicWGLimitations.ContainsKey(oWG.ID))
					{
						m_dicWGLimitations[oWG.ID] = arlWGLimitationsLocal;
					}
					else
					{
						m_dicWGLimitations.Add(oWG.ID, arlWGLimitationsLocal);
					}
				}
			}

			m_roomLimitations = arlRoomLimitations;
		}

		/// <summary>
		/// Converts Dictionary of WG limitations to an arraylist, and passes to the limitationContainer to eventually get displayed.
		/// Also, calculates which icons should be on the wall tree nodes.
		/// </summary>
		private void SetLimitationsAndWallTreeIcons()
		{
			ArrayList arlAllLimitations = new ArrayList();
			arlAllLimitations.AddRange(m_roomLimitations);
			foreach (Guid gWGId in m_dicWGLimitations.Keys)
			{
				arlAllLimitations.AddRange(m_dicWGLimitations[gWGId]);
			}
			limitationContainer.Initialize(arlAllLimitations, false);
			ArrayList arlWGWithIndicator = new ArrayList();
			foreach (Limitations oLimit in arlAllLimitations)
			{
				// Only HardStop, SoftStop and Override mark a wall in the tree; information-level
				// limitations are listed but add no icon.
				if (oLimit.LimitationLevel == LimitationLevels.HardStop
					|| oLimit.LimitationLevel == LimitationLevels.SoftStop
					|| oLimit.LimitationLevel == LimitationLevels.Override)
				{
					if (oLimit.SourceInfo is WallSourceInfo)
					{
						WallSourceInfo WSI = (WallSourceInfo)oLimit.SourceInfo;
						// Each wall is added at most once, however many limitations it has.
						if (!arlWGWithIndicator.Contains(WSI.SourceWall))
						{
							arlWGWithIndicator.Add(WSI.SourceWall);
						}
					}
				}
			}
			roomTreeControl1.RefreshWallTreeIcons(arlWGWithIndicator);
		}

		/// <summary>
		/// A limitation from a dimension that belongs to its wall selects that wall and dimension
		/// for direct editing. Any other wall limitation opens that wall's editor modally, then
		/// recalculates the whole room without PK logic, refreshes the panel and icons, and
		/// discards the editor.
		/// </summary>
		private void LimitationDoubleClick(object sender)
		{
			if (sender != null)
			{
				LimitationControl oSender = (LimitationControl)sender;
				Limitations oLimitation = oSender.LimitationObject;

				if (oLimitation.SourceInfo != null)
				{
					if (oLimitation.SourceInfo is WallSourceInfo)
					{
						AWindowGroup oWG = ((WallSourceInfo)oLimitation.SourceInfo).SourceWall;

						// determine if a Dimension of the WG is where the Limitation is coming from. If so, let user change dimensions within Configurator.
						if (oLimitation.LimitationSource == LimitationSources.WallDimension)
						{
							Dimension oDimension = (Dimension)oLimitation.ReferenceToSource;
							if (oWG.Dimensions.Contains(oDimension))
							{
								roomTreeControl1.SetSelectedWall(((WallSourceInfo)oLimitation.SourceInfo).SourceWall);
								wallPropertyControl1.SetSelectedDimension(oDimension);
								return;
							}
						}

						// otherwise, launch DEC so that it takes care of everything.
						GetDEC(oWG.ID, oLimitation);
						ShowDECForm(oWG.ID);
						Cursor.Current = Cursors.WaitCursor;
						DoCalcLimitations(m_oARoom, null, false, false);
						SetLimitationsAndWallTreeIcons();
						Cursor.Current = Cursors.Default;
						DisposeDEC(oWG.ID);
					}
				}
			}
		}

		#endregion

		/// <summary>
		/// Unhooks the room tree events before the designer components are disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				if (roomTreeControl1 != null)
				{
					roomTreeControl1.SelectRoom -= new RoomTreeControl.SelectRoomHandler(roomTreeControl1_SelectRoom);
					roomTreeControl1.SelectWall -= new RoomTreeControl.SelectWallHandler(roomTreeControl1_SelectWall);
				}
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Designer layout: an outer split with the editor above and limitations below, a left
		/// split of room tree and wall properties, and a right split of drawing control and product
		/// selection host. The drawing grid starts at 3 panels by 3 rows, and the Cancel button
		/// doubles as the Escape key target.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRoomEditor));
			this.pnlFormButtons = new System.Windows.Forms.Panel();
			this.btnImportExport = new System.Windows.Forms.Button();
			this.lblInformation = new System.Windows.Forms.Label();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			this.contextImportExport = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.importFromFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.exportToFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.splitContainerFullForm = new System.Windows.Forms.SplitContainer();
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.splitContainer2 = new System.Windows.Forms.SplitContainer();
			this.roomTreeControl1 = new RoomTreeControl();
			this.wallPropertyControl1 = new WallPropertyControl();
			this.splitContainer3 = new System.Windows.Forms.SplitContainer();
			this.dragDropDrawControl1 = new DragDropDrawControl();
			this.productSelectionElementHost = new System.Windows.Forms.Integration.ElementHost();
			this.groupBoxLimitations = new System.Windows.Forms.GroupBox();
			this.limitationContainer = new DorroTo.LimitationControl.LimitationContainer();
			this.pnlFormButtons.SuspendLayout();
			this.contextImportExport.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainerFullForm)).BeginInit();
			this.splitContainerFullForm.Panel1.SuspendLayout();
			this.splitContainerFullForm.Panel2.SuspendLayout();
			this.splitContainerFullForm.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
			this.splitContainer2.Panel1.SuspendLayout();
			this.splitContainer2.Panel2.SuspendLayout();
			this.splitContainer2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).BeginInit();
			this.splitContainer3.Panel1.SuspendLayout();
			this.splitContainer3.Panel2.SuspendLayout();
			this.splitContainer3.SuspendLayout();
			this.groupBoxLimitations.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlFormButtons
			// 
			this.pnlFormButtons.Controls.Add(this.btnImportExport);
			this.pnlFormButtons.Controls.Add(this.lblInformation);
			this.pnlFormButtons.Controls.Add(this.btnCancel);
			this.pnlFormButtons.Controls.Add(this.btnOk);
			resources.ApplyResources(this.pnlFormButtons, "pnlFormButtons");
			this.pnlFormButtons.Name = "pnlFormButtons";
			// 
			// btnImportExport
			// 
			resources.ApplyResources(this.btnImportExport, "btnImportExport");
			this.btnImportExport.Name = "btnImportExport";
			this.btnImportExport.UseVisualStyleBackColor = true;
			this.btnImportExport.Click += new System.EventHandler(this.btnImportExport_Click);
			// 
			// lblInformation
			// 
			resources.ApplyResources(this.lblInformation, "lblInformation");
			this.lblInformation.AutoEllipsis = true;
			this.lblInformation.Name = "lblInformation";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOk
			// 
			resources.ApplyResources(this.btnOk, "btnOk");
			this.btnOk.Name = "btnOk";
			this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// contextImportExport
			// 
			this.contextImportExport.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.importFromFileToolStripMenuItem,
			this.exportToFileToolStripMenuItem});
			this.contextImportExport.Name = "contextImportExport";
			this.contextImportExport.ShowImageMargin = false;
			resources.ApplyResources(this.contextImportExport, "contextImportExport");
			// 
			// importFromFileToolStripMenuItem
			// 
			this.importFromFileToolStripMenuItem.Name = "importFromFileToolStripMenuItem";
			resources.ApplyResources(this.importFromFileToolStripMenuItem, "importFromFileToolStripMenuItem");
			this.importFromFileToolStripMenuItem.Click += new System.EventHandler(this.importFromFileToolStripMenuItem_Click);
			// 
			// exportToFileToolStripMenuItem
			// 
			this.exportToFileToolStripMenuItem.Name = "exportToFileToolStripMenuItem";
			resources.ApplyResources(this.exportToFileToolStripMenuItem, "exportToFileToolStripMenuItem");
			this.exportToFileToolStripMenuItem.Click += new System.EventHandler(this.exportToFileToolStripMenuItem_Click);
			// 
			// splitContainerFullForm
			// 
			resources.ApplyResources(this.splitContainerFullForm, "splitContainerFullForm");
			this.splitContainerFullForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.splitContainerFullForm.Name = "splitContainerFullForm";
			this.splitContainerFullForm.Panel1.Controls.Add(this.splitContainer1);
			this.splitContainerFullForm.Panel2.Controls.Add(this.groupBoxLimitations);
			this.splitContainerFullForm.TabStop = false;
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
			this.splitContainer1.Name = "splitContainer1";
			this.splitContainer1.Panel1.Controls.Add(this.splitContainer2);
			this.splitContainer1.Panel2.Controls.Add(this.splitContainer3);
			this.splitContainer1.TabStop = false;
			// 
			// splitContainer2
			// 
			resources.ApplyResources(this.splitContainer2, "splitContainer2");
			this.splitContainer2.Name = "splitContainer2";
			this.splitContainer2.Panel1.Controls.Add(this.roomTreeControl1);
			this.splitContainer2.Panel2.Controls.Add(this.wallPropertyControl1);
			// 
			// roomTreeControl1
			// 
			resources.ApplyResources(this.roomTreeControl1, "roomTreeControl1");
			this.roomTreeControl1.Name = "roomTreeControl1";
			// 
			// wallPropertyControl1
			// 
			resources.ApplyResources(this.wallPropertyControl1, "wallPropertyControl1");
			this.wallPropertyControl1.Name = "wallPropertyControl1";
			// 
			// splitContainer3
			// 
			resources.ApplyResources(this.splitContainer3, "splitContainer3");
			this.splitContainer3.Name = "splitContainer3";
			this.splitContainer3.Panel1.Controls.Add(this.dragDropDrawControl1);
			this.splitContainer3.Panel2.Controls.Add(this.productSelectionElementHost);
			// 
			// dragDropDrawControl1
			// 
			this.dragDropDrawControl1.ActiveWindowGroup = null;
			this.dragDropDrawControl1.ActiveWindowSetGridInfoList = null;
			this.dragDropDrawControl1.AllowDrop = true;
			resources.ApplyResources(this.dragDropDrawControl1, "dragDropDrawControl1");
			this.dragDropDrawControl1.Name = "dragDropDrawControl1";
			this.dragDropDrawControl1.Panels = 3;
			this.dragDropDrawControl1.Rows = 3;
			// 
			// productSelectionElementHost
			// 
			resources.ApplyResources(this.productSelectionElementHost, "productSelectionElementHost");
			this.productSelectionElementHost.Name = "productSelectionElementHost";
			this.productSelectionElementHost.Child = null;
			// 
			// groupBoxLimitations
			// 
			this.groupBoxLimitations.Controls.Add(this.limitationContainer);
			resources.ApplyResources(this.groupBoxLimitations, "groupBoxLimitations");
			this.groupBoxLimitations.Name = "groupBoxLimitations";
			this.groupBoxLimitations.TabStop = false;
			// 
			// limitationContainer
			// 
			resources.ApplyResources(this.limitationContainer, "limitationContainer");
			this.limitationContainer.Name = "limitationContainer";
			this.limitationContainer.LimitationDoubleClick += new DorroTo.LimitationControl.LimitationEventHandler(this.LimitationDoubleClick);
			// 
			// FormRoomEditor
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.pnlFormButtons);
			this.Controls.Add(this.splitContainerFullForm);
			this.Name = "FormRoomEditor";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormRoomEditor_FormClosing);
			this.Load += new System.EventHandler(this.FormRoomEditor_Load);
			this.Shown += new System.EventHandler(this.FormRoomEditor_Shown);
			this.pnlFormButtons.ResumeLayout(false);
			this.contextImportExport.ResumeLayout(false);
			this.splitContainerFullForm.Panel1.ResumeLayout(false);
			this.splitContainerFullForm.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainerFullForm)).EndInit();
			this.splitContainerFullForm.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.splitContainer2.Panel1.ResumeLayout(false);
			this.splitContainer2.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
			this.splitContainer2.ResumeLayout(false);
			this.splitContainer3.Panel1.ResumeLayout(false);
			this.splitContainer3.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).EndInit();
			this.splitContainer3.ResumeLayout(false);
			this.groupBoxLimitations.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
