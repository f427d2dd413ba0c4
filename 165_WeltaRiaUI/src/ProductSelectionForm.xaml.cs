/*
 * Hosts a product-selection dialog where the user picks a windowset from a product tree, its
 * images or a quick code, and the choice is applied to a window group as a new line, a stacked
 * unit, a side-by-side unit or a replacement. Each public constructor sets up its own data access
 * and then calls SharedConstructorLogic, which wires the tree-and-image control's events, decides
 * whether quick codes appear and builds the ProductTreeInfo for that mode. Picks arrive in
 * productTreeAndImagesControl1_WindowsetChosen, which may ask layout questions and then hands off
 * to DoSideBySide, ChangeWindowset, the stacking dialogs or the plain add path, with
 * AddFormBusinessLogic making the group changes. Success stores NewWindowset and sets DialogResult
 * to true, while a parts request sets it to false and leaves switch data for the caller. The
 * static ChangeUnit and AddUnitStacking helpers pick the right constructor, show the dialog and
 * return NewWindowset.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;

using WForm = System.Windows.Forms;

namespace WeltaRia.UI
{
    public partial class ProductSelectionForm : WPFWindowWrapper
    {
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

		private ConfiguratorAppObject m_oConfigApp;
		private bool bChangeUnit;
		/// <summary>
		/// Single-brand data access cast from the group's DataAccess. The multi-brand constructor
		/// never sets it, and only the MultipleBrandNewLine branch of SharedConstructorLogic runs
		/// without it.
		/// </summary>
		private IAppDataAccess oIDA;
		private AWindowGroup oWG;
		private ParadigmPlusAppConfig AppConfig;
		private ProductTreeInfo TreeInfo;
		private bool fAddingStandard;
		private string m_sToken;
		private bool fAddingStackable;
		/// <summary>
		/// Unit the new windowset sits on. The stacking and change constructors set it before
		/// SharedConstructorLogic reads its WSID and TokenID, and the side-by-side constructor sets
		/// it to null.
		/// </summary>
		private AWindowset oLowerWS;
		/// <summary>
		/// Index in oWG.WindowSets of the unit being replaced, or -1 when nothing is replaced.
		/// WindowsetChosen sends any value above -1 to ChangeWindowset, but only after the
		/// side-by-side check has failed.
		/// </summary>
		private int iCurrentWS;
		private bool m_AddingSideBySide;
		private MullingSiteList m_lSites;
		private NumericDisplayParameters m_oNumericDisplayParameters;
		private AddFormBusinessLogic m_oAddFormBusinessLogic;
		private bool m_SwitchConfigurators;
		private string m_sQuickCodeForSwitch;
		private ConfiguratorTypes m_TypeForSwitch;
		/// <summary>
		/// Last node handled by productTreeAndImagesControl1_HandleSelectedItem. The root pass (a
		/// null node) leaves it unchanged.
		/// </summary>
		private TreeNodeData m_oSelectedNode = null;
		/// <summary>
		/// Stays -1 until a real node is handled. Because btnParts_Click requires a value above
		/// zero, the Parts button does nothing before then.
		/// </summary>
		private int m_iSelectedTreeID = -1;
		private bool m_bShownOnce = false;
		private bool m_bLoaded;
		private System.Windows.Size m_oDefaultSize;
		private bool m_bInitiallyMaximized;
		private ApplicationPrefs m_oAppPrefs;
		private MultiBrandDataAccess m_dctDataAccess;
		private bool m_bNewWGCreated = false;
		/// <summary>
		/// When true, a pick records only the windowset ID, image and display name and then closes.
		/// Nothing is added to the group, and layout questions are skipped.
		/// </summary>
		private bool m_bGatherWSIDOnly = false;
		private System.Drawing.Image m_oSelectedImage;
		private int m_iSelectedWSID = -1;
		private string m_sSelectedWindowsetDisplayName = "";
		/// <summary>
		/// Remembers whether PartsButtonVisible was ever set to true. HandleSelectedItem combines
		/// it with the node type, so the button is enabled only for non-brand nodes when parts are
		/// available.
		/// </summary>
		private bool m_bPartsEverAvailable = false;
		private System.Drawing.Icon FormIcon;

		public AWindowset NewWindowset
        {
            get;
            private set;
        }

        private QuickCodeUILogic QuickCodeUILogic { get; set; }

        public bool PreLoading { get; set; }
		//we need to know when the parts button should be visible for our special parts
		//alternative configurator - we will switch to the alternative configurator based 
		// on the clicking of the parts button
		public bool PartsButtonVisible
		{
			// Sets visibility, enablement and the image control's parts menu together, so all
			// three always agree. There is no getter, so callers cannot read the value back.
			set
			{
				m_bPartsEverAvailable = value;
				this.butParts.Visibility = value ? Visibility.Visible
												: Visibility.Collapsed;
				this.butParts.IsEnabled = value;
				ProductTreeAndImageControl.PartsMenuOptionVisible = value;
			}
		}
		
		#region Public members used by mainform

		// If the user chooses from a quick code, then this property makes
		// it possible to know right away..
	
		public bool SwitchConfigurator
		{
			// Set only by SwitchToPartsConfigurator. When it is true, DialogResult is false and
			// the caller should read QuickCodeForSwitch and TypeForSwitch rather than
			// NewWindowset.
			get {return m_SwitchConfigurators;}
		}

		public string QuickCodeForSwitch
		{
			// Holds "TREEID" plus the tree ID, optionally followed by "|WSID" plus the windowset
			// ID. It is built in SwitchToPartsConfigurator.
			get { return m_sQuickCodeForSwitch;}
		}

		public ConfiguratorTypes TypeForSwitch
		{
			get {return m_TypeForSwitch;}
		}
		
		public bool NewWindowGroupCreated
		{
			// Only ever switches from false to true: the quick code, plain add and custom paths
			// set it when a new group was made, and nothing clears it afterwards.
			get
			{
				// A dirty workaround for now.. If they click cancel, we really shouldn't
				// clear out the existing window set. The way this property is constructed
				// we don't know if they clicked Cancel or not.
				return m_bNewWGCreated;
			}
		}

		public AWindowGroup WindowGroup
		{
			// May point to a different group than the one passed in, because PerformQuickCode,
			// RunLogicForWindowSetAdd and the custom side-by-side form can replace oWG.
			get { return oWG; }
		}

		public TreeNodeData SelectedTreeNode
		{
			get { return m_oSelectedNode; }
		}

		public int SelectedWSID
		{
			get { return m_iSelectedWSID; }
		}

		public System.Drawing.Image SelectedImage
		{
			get { return m_oSelectedImage; }
		}

		public string SelectedDisplayName
		{
			get { return m_sSelectedWindowsetDisplayName; }
		}

		public bool TreeNodeIsSet { get; set; }

		public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceInfo { get; set; }
		#endregion

		#region Constructors

		public ProductSelectionForm()
		{
			InitializeComponent();
            //See OTS-9760, this was added because
            //it had a huge delay added to the switch configurator time through the extensibility toolkit
            //by adding it here, it was no longer there
            Arrange(new Rect(0, 0, 100, 100));
        }

        /// <summary>
        /// Constructor for a new line across several brands. It stores the supplied multi-brand
        /// data access before SharedConstructorLogic, because AddFormBusinessLogic and the tree
        /// initialisation both read m_dctDataAccess. Quick codes and parts are allowed.
        /// </summary>
        public ProductSelectionForm(
            MultiBrandDataAccess dctDataAccess,
			AWindowGroup oCurrentWG,
			string sToken,
			bool AddingStandard,
			bool CreateCustomMulledUnit,
			NumericDisplayParameters NumericDisplayParameters,
			ConfiguratorAppObject oConfigApp,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
		{
			InitializeComponent();
			m_dctDataAccess = dctDataAccess;
			SharedConstructorLogic(AddFormContext.MultipleBrandNewLine, null, true, oConfigApp, oCurrentWG, AddingStandard, false, -1, false, CreateCustomMulledUnit, NumericDisplayParameters, sToken, -1, true, FormIcon, ParentWindowHandle);
		}

        /// <summary>
        /// Constructor for a new line in one brand. It wraps the group's data access for
        /// multi-brand use and resolves the token name from TokenID. In debug mode the custom
        /// button is offered even when CreateCustomMulledUnit is false.
        /// </summary>
        public ProductSelectionForm(
			AWindowGroup oWG,
			bool fAddingStandard,
			bool CreateCustomMulledUnit,
			int TokenID,
			NumericDisplayParameters NumericDisplayParameters,
			ConfiguratorAppObject oConfigApp,
			bool ForWindowSetIDOnly,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
        {
			InitializeComponent();
			this.oIDA = (IAppDataAccess)oWG.DataAccess;
			m_dctDataAccess = new MultiBrandDataAccess(this.oIDA);
			// Must be set before SharedConstructorLogic, because the tree control's Initialize
			// call there reads m_bGatherWSIDOnly to decide about number-wide selection.
			m_bGatherWSIDOnly = ForWindowSetIDOnly;            
			SharedConstructorLogic(AddFormContext.SingleBrandNewLine, null, true, oConfigApp, oWG, fAddingStandard, false, -1, false, CreateCustomMulledUnit || oIDA.DebugMode, NumericDisplayParameters, oIDA.GetTokenNodeName(TokenID), TokenID, true, FormIcon, ParentWindowHandle);
        }

        /// <summary>
        /// Constructor for stacking a unit onto oLowerWS. The tree is filtered by the lower unit's
        /// WSID and the lower unit's TokenID is used. Quick codes, parts and the custom button are
        /// all off, and the preferences come from the caller instead of being loaded from disk.
        /// </summary>
        public ProductSelectionForm(
			AWindowGroup oWG,
			AWindowset oLowerWS,
			NumericDisplayParameters NumericDisplayParameters,
			int TokenID,
			ApplicationPrefs AppPrefs,
			ConfiguratorAppObject oConfigApp,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
		{
			InitializeComponent();
			this.oIDA = (IAppDataAccess)oWG.DataAccess;
			m_dctDataAccess = new MultiBrandDataAccess(this.oIDA);
			this.oLowerWS = oLowerWS;
			SharedConstructorLogic(AddFormContext.Stacking, AppPrefs, false, oConfigApp, oWG, false, true, -1, false, false, NumericDisplayParameters, oIDA.GetTokenNodeName(TokenID), oLowerWS.TokenID, false, FormIcon, ParentWindowHandle);
		}

        /// <summary>
        /// Constructor for adding or replacing a unit beside others. The tree is filtered by the
        /// inclusion filters of the selected mulling sites. A CurrentWS of zero or more means a
        /// replacement.
        /// </summary>
        public ProductSelectionForm(
			AWindowGroup oWG,
			MullingSiteList SelectedSites,
			int CurrentWS,
			NumericDisplayParameters NumericDisplayParameters,
			ApplicationPrefs AppPrefs,
			ConfiguratorAppObject oConfigApp,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
		{
			InitializeComponent();
			m_AddingSideBySide = true;
			m_lSites = SelectedSites;
			this.oIDA = (IAppDataAccess)oWG.DataAccess;
			m_dctDataAccess = new MultiBrandDataAccess(this.oIDA);

			// Uses the token of the first windowset whose TokenID is positive. For example, with
			// token IDs 0, 7 and 9 it picks 7; if none is positive, it uses 0.
			int nToken = 0;
			for (int i = 0; i < oWG.WindowSets.Count; i++)
			{
				if (oWG.WindowSets[i].TokenID > 0)
				{
					nToken = oWG.WindowSets[i].TokenID;
					break;
				}
			}

			this.oLowerWS = null;
			// AddingStackable is true whenever any mulling site was given, which later makes
			// DoSideBySide show the side-by-side stacking rules. ChangeUnit is derived from
			// CurrentWS being zero or more.
			SharedConstructorLogic(AddFormContext.AddingSideBySide, AppPrefs, false, oConfigApp, oWG, false, m_lSites.Count != 0, CurrentWS, CurrentWS >= 0, false, NumericDisplayParameters, oIDA.GetTokenNodeName(nToken), nToken, false, FormIcon, ParentWindowHandle);
		}

        /// <summary>
        /// Constructor for replacing the unit at CurrentWS. AddingStackable is CurrentWS &gt; 0, so
        /// any unit above the bottom one is swapped through the stacking path against oLowerWS. For
        /// CurrentWS 0 the tree is unfiltered.
        /// </summary>
        public ProductSelectionForm(
			AWindowGroup oWG,
			AWindowset oLowerWS,
			NumericDisplayParameters NumericDisplayParameters,
			int CurrentWS,
			bool CreateCustomMulledUnit,
			bool ChangeUnit,
			int TokenID,
			ApplicationPrefs AppPrefs,
			ConfiguratorAppObject oConfigApp,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
		{
			InitializeComponent();
			this.oIDA = (IAppDataAccess)oWG.DataAccess;
			m_dctDataAccess = new MultiBrandDataAccess(this.oIDA);
			this.oLowerWS = oLowerWS;
			SharedConstructorLogic(AddFormContext.ChangeWindowset, AppPrefs, false, oConfigApp, oWG, false, CurrentWS > 0, CurrentWS, ChangeUnit, false, NumericDisplayParameters, oIDA.GetTokenNodeName(TokenID), TokenID, false, FormIcon, ParentWindowHandle);
		}

		#endregion

		#region EventHandlers for Tree and Images

		/// <summary>
		/// Handles a picked windowset image. If the control did not pass an object, one is built
		/// from the image. Layout questions may be asked first, and then the mode picks one route
		/// in priority order: gather-ID-only, side-by-side, change (iCurrentWS &gt; -1), stacking,
		/// or plain add. Returning without setting DialogResult keeps the dialog open so the user
		/// can pick again.
		/// </summary>
		private void productTreeAndImagesControl1_WindowsetChosen(WindowSetImages ChosenImage, AWindowset oWS, Answer NumberWideAnswer)
		{
			// Start time used for the performance record. Each branch refreshes it once its
			// dialogs finish, so the stored answer time comes after any layout question or
			// stacking dialog.
			DateTime LayoutQuestionTime = DateTime.Now;
			int nWSID = ChosenImage.WindowSetID;
			if (null == oWS)
			{
				oWS = m_oAddFormBusinessLogic.RetrieveChosenWindowsetObject(ChosenImage, oWG, m_bGatherWSIDOnly, fAddingStackable);
			}

			UnitInformation oUI = null;
			//don't do constructor information if we are stacking with OptiVue
			//because the user has already picked them.
			if (!m_bGatherWSIDOnly && oWS.ShowLayoutQuestions)
			{
				//if adding side by side, or changing a side by side - by definition don't have any questions at this point..

				//only do layout questions when adding a standard from the first window..
				//or when adding a standard from a window that isn't part of a side by side set
				if (!((m_AddingSideBySide || iCurrentWS > -1 || fAddingStackable) && (oWS.VisibleLayoutQuestions(!fAddingStackable) <= 0)))
				{
					//don't tell it about standards if we don't want to show it..
					StandardList oSl;
					bool fAddingStaticStandard;
					bool fAddimgSideBySide;
					// In the special modes no standards are offered, and the side-by-side flag is
					// the opposite of stacking. A plain add instead loads the windowset's visible
					// standards and honours fAddingStandard.
					if (m_AddingSideBySide || iCurrentWS > -1 || fAddingStackable)
					{
						oSl = new StandardList();
						fAddingStaticStandard = false;
						fAddimgSideBySide = !fAddingStackable;
					}
					else
					{
						oSl = (StandardList)oWS.DataAccess.GetAllWindowSetStandards(oWS.WSID, oWS.HiddenWindowsetStandardGroups);
						fAddingStaticStandard = fAddingStandard;
						fAddimgSideBySide = true;
					}

					oUI = new UnitInformation(oWS, oSl, fAddingStaticStandard, fAddimgSideBySide, FormIcon, m_oConfigApp, NumberWideAnswer);
					System.Windows.Forms.DialogResult res;
					// When the number-wide answer came from the image and nothing else needs
					// asking, the dialog is not shown and the result counts as OK.
					if (null != NumberWideAnswer && !oUI.HasAnyQuestionsOtherThanNumberWide)
					{
						res = System.Windows.Forms.DialogResult.OK;
					}
					else
					{
						res = oUI.ShowDialog(this.GetWindowHandle());
						if (res == System.Windows.Forms.DialogResult.OK)
						{
							LayoutQuestionTime = DateTime.Now;
						}
					}
					// Cancelling the layout questions disposes the dialog and leaves this form
					// open with nothing changed.
					if (res != System.Windows.Forms.DialogResult.OK)
					{
						oUI.Dispose();
						return;
					}
				}
			}

			// Gather-only mode copies the image into a new Bitmap so the caller does not depend on
			// the control's image. If the copy throws, SelectedImage is null but the ID and name
			// are still returned.
			if (m_bGatherWSIDOnly)
			{
				m_iSelectedWSID = nWSID;
				try
				{
					m_oSelectedImage = new Bitmap(ChosenImage.Image);
				}
				catch
				{
					m_oSelectedImage = null;
				}
				m_sSelectedWindowsetDisplayName = oWS.Name;
				DialogResult = true;
			}
			else if (m_AddingSideBySide)
			{
				// Side-by-side is checked before iCurrentWS, so a side-by-side replacement
				// (iCurrentWS 0 or more) goes to DoSideBySide rather than ChangeWindowset.
				DoSideBySide(nWSID, (AWindowset)(oWS));
				LayoutQuestionTime = DateTime.Now;
			}
			else if (iCurrentWS > -1)
			{
				ChangeWindowset(nWSID, (AWindowset)(oWS));
				LayoutQuestionTime = DateTime.Now;
			}
			else if (fAddingStackable)
			{
				WForm.Cursor.Current = WForm.Cursors.WaitCursor;
				Mull oMull = null;
				BeforeStackingRulesDisplayedParameters oBSRDP = null;
				// Produces the mull and stacking parameters used both by the StackingRules dialog
				// and by the mulling calls below.
				m_oAddFormBusinessLogic.PerformStackingSetup(oWG, oWS, oLowerWS, out oMull, out oBSRDP);
				StackingRules oSr = new StackingRules(oWS, oMull, AppConfig, new NumericDisplayParameters(m_oNumericDisplayParameters.DisplayMeasurementType, m_oNumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(0)), oBSRDP);
                oSr.Icon = FormIcon;
                // The rules dialog opens only when it is not hidden by configuration and the user
                // actually has choices. Otherwise oSr.DialogResult keeps the value it had without
                // being shown, and the switch below still runs.
                if (!AppConfig.HideStackingRules && oSr.UserHasChoices())
                {
                    WForm.Cursor.Current = WForm.Cursors.Default;
                    oSr.ShowDialog(GetWindowHandle());
                }
                if (oSr.DialogResult != WForm.DialogResult.Cancel)
                {
                    WForm.Cursor.Current = WForm.Cursors.WaitCursor;
                    StackingTypes oST = m_oAddFormBusinessLogic.GetStackingLogicFlow(oWS, oSr.eWideType);
                    bool bStacked = true;
                    switch (oST)
                    {
                        case StackingTypes.RightToLeft:  // Mull to Right
                        case StackingTypes.OneWide:  // Mull to Left
                            // OneWide mulls across a width of 1, and RightToLeft across the lower
                            // unit's full width. For example, a lower unit with NumberWide 3
                            // passes 3.
                            m_oAddFormBusinessLogic.DoMullXWide(oWG, oLowerWS, oST == StackingTypes.OneWide ? 1 : oLowerWS.NumberWide, oWS, oMull, oBSRDP, false, AnsweredBy.System);
                            break;
                        case StackingTypes.Custom:
                            // Custom stacking asks the user for points and can be cancelled there.
                            // A false result takes the removal branch below.
                            bStacked = DoCustom(oBSRDP);
                            break;
                    }

                    if (bStacked)
                    {
                        m_oAddFormBusinessLogic.RunPostStackingLogic(oWG, oWS);
                        this.NewWindowset = oWS;
                        WForm.Cursor.Current = WForm.Cursors.Default;
                        DialogResult = true;
                    }
                    else
                    {
                        // A failed custom stacking removes the chosen windowset from the group and
                        // leaves the dialog open for another pick.
                        oWG.WindowSets.Remove(oWS);
                        WForm.Cursor.Current = WForm.Cursors.Default;
                    }
                }
                else //they chose cancel..  Need to make sure we clean this puppy up..
                {
                    oWG.WindowSets.Remove(oWS);
                }
                LayoutQuestionTime = DateTime.Now;
            }
            else
            {
                WForm.Cursor.Current = WForm.Cursors.WaitCursor;
                EUnitType eUnitType;
                Standard oStandard;
                Guid idStandard;
                // The unit type and standard come from the layout answers when questions were
                // asked. Otherwise NotAUnit, no standard and an empty ID are used.
                if (null != oUI)
                {
                    eUnitType = oUI.UnitType;
                    oStandard = oUI.SelectedStandard;
                    idStandard = oUI.StandardID;
                    oUI.Dispose();
                    // Nulling the reference stops the shared disposal below from disposing the
                    // same dialog a second time.
                    oUI = null;
                }
                else
                {
                    eUnitType = EUnitType.NotAUnit;
                    oStandard = null;
                    idStandard = Guid.Empty;
                }
                bool bAddedToWG;
                m_oAddFormBusinessLogic.RunLogicForWindowSetAdd(out bAddedToWG, ref oWG, oWS, eUnitType, oStandard, idStandard, null);
                if (bAddedToWG)
                {
                    m_bNewWGCreated = bAddedToWG;
                }

                this.NewWindowset = oWS;

                WForm.Cursor.Current = WForm.Cursors.Default;
                DialogResult = true;

                // Runs after DialogResult is set. In WPF, setting DialogResult on a modal window
                // begins closing it but does not stop this method, so the validation still runs
                // before the caller resumes.
                m_oAddFormBusinessLogic.PerformMullValidation(oWG, oWS);
            }

            if (oUI != null)
            {
                oUI.Dispose();
            }

            // The answer time is recorded only when the dialog ended with true. A cancel, a parts
            // switch or a retry leaves the performance info untouched.
            if (DialogResult.HasValue)
            {
                if (DialogResult.Value)
                {
                    if (ConfigurationSessionPerformanceInfo != null)
                    {
                        ConfigurationSessionPerformanceInfo.FinalProductSelectionAnswerTime = LayoutQuestionTime;
                    }
                }
            }
		}

		/// <summary>
		/// Clicking a folder image selects that node in the tree, and the tree then raises
		/// HandleSelectedItem for it.
		/// </summary>
		private void productTreeAndImagesControl1_TreeNodeChosen(TreeNodeInTree ChosenTreeNode)
		{
			TreeNodeData oNodeData = (TreeNodeData)ChosenTreeNode.TreeNode.Tag;
			ProductTreeAndImageControl.ProductTreeViewControl.SelectTreeNode(oNodeData.ID, oNodeData.BrandID, oNodeData.TreeNodeDataType);
		}

		private void productTreeAndImagesControl1_QuickCodeChosen(QuickCodeInTree ChosenQuickCode)
		{
			PerformQuickCode(ChosenQuickCode.QuickCode);
		}

		/// <summary>
		/// A null target clears the tree selection; otherwise the node stored in the item's Tag is
		/// selected.
		/// </summary>
		private void productTreeAndImagesControl1_NavigateToSpecifiedNode(TreeViewItem NavigateNode)
		{
			if (NavigateNode == null)
			{
                ProductTreeAndImageControl.ProductTreeViewControl.SetNoTreeNodeAsSelected(false);
			}
			else
			{
				TreeNodeData oNodeData = (TreeNodeData)NavigateNode.Tag;
				ProductTreeAndImageControl.ProductTreeViewControl.SelectTreeNode(oNodeData.ID, oNodeData.BrandID, oNodeData.TreeNodeDataType);
			}
		}

		/// <summary>
		/// Lets the image control build the windowset for a number-wide preview, using the same
		/// rules as a real pick so the preview matches what would be added.
		/// </summary>
		private AWindowset productTreeAndImagesControl1_GetWindowsetForImageNumberWideDisplay(WindowSetImages SelectedWindowSetImage)
		{
			return m_oAddFormBusinessLogic.RetrieveChosenWindowsetObject(SelectedWindowSetImage, oWG, m_bGatherWSIDOnly, fAddingStackable);
		}

		/// <summary>
		/// Retrieves product tree nodes for display as images and returns the objects
		/// that are ready to be passed to the ProductTreeImages.DisplayImages or
		/// ProductTreeImages.AppendImages methods.
		/// </summary>
		/// <param name="TreeNodes">Collection of tree nodes</param>
		/// <param name="AppConfig">ParadigmPlusAppConfig object</param>
		/// <param name="DataAccessDictionary">MultiBrandDataAccess object</param>
		/// <returns></returns>
		private static IEnumerable<TreeNodeInTree> GetProductTreeNodeImages(ItemCollection TreeNodes, ParadigmPlusAppConfig AppConfig, MultiBrandDataAccess DataAccessDictionary)
        {
            // The body yields nothing unless tree-node images are turned on. Because this is an
            // iterator, none of this code runs until the result is enumerated.
            if (AppConfig.DisplayImagesForProductTreeNodes)
            {
                foreach (TreeViewItem TVI in TreeNodes)
                {
                    TreeNodeData TND = (TreeNodeData)TVI.Tag;
                    TreeNodeDataTypes type = TND.TreeNodeDataType;
                    var tn = new TreeNodeInTree();
                    tn.DisplayName = TVI.Header.ToString();
                    tn.Type = ProductTreeImageType.TreeNode;
                    tn.TreeNode = TVI;
                    // The node's BrandID picks which brand's data access supplies the images
                    // folder.
                    var dataAccess = DataAccessDictionary.All[TND.BrandID];
                    string relativeImageLocation = null;
                    if (type == TreeNodeDataTypes.Brand)
                    { // Folders don't carry image information, so we need to look to the brand for the image.
                        relativeImageLocation = GetBrandProductTreeImageLocation(TND.BrandID, AppConfig);
                    }
                    else
                    {
                        relativeImageLocation = TND.ImageRelativePath;
                    }

                    // When a node has no relative image path, it is still yielded, but with no
                    // image paths set.
                    if (!string.IsNullOrEmpty(relativeImageLocation))
                    {
                        // otherwise, leave them blank. TN already exists, so just fill in image data if any.
                        var path = dataAccess.ConfiguratorImagesPath;
                        var fileName = relativeImageLocation;
                        tn.ImageBasePath = path;
                        tn.ImageRelativePath = fileName;
                    }

                    yield return tn;
                }
            }
        }

		/// <summary>
		/// Returns null when AppConfig.Brands has no entry for the brand ID, so the caller yields
		/// that node without image paths.
		/// </summary>
		private static string GetBrandProductTreeImageLocation(int brandID, ParadigmPlusAppConfig AppConfig)
		{
			var brand = AppConfig.Brands.Find(brandID);
			if (brand != null)
				return brand.ProductTreeImageLocation;
			return null;
		}
			

		/// <summary>
		/// Refreshes the image panel for a tree selection. A null node stands for the root: its
		/// base-level child nodes are shown with no windowset images. A brand node shows only its
		/// child nodes. Any other node shows its windowset images, filtered against the quick code
		/// list, together with its child nodes. Only that last case lets the Parts button be
		/// enabled.
		/// </summary>
		private void productTreeAndImagesControl1_HandleSelectedItem(TreeNodeData oTreeNodeData, TreeViewItem TreeNode)
		{
			IEnumerable<IProductTreeImage> oImages = null;
            IEnumerable<TreeNodeInTree> oProductTreeNodeImages = null;
            //don't show images for a folder
            //also, don't show images when they aren't supposed to be shown..
            int boolNodeHasImage = 0;
            bool fGetImages;
			if (null == oTreeNodeData)
			{
                oProductTreeNodeImages = GetProductTreeNodeImages(ProductTreeAndImageControl.ProductTreeViewControl.BaseLevelTreeNodes(), AppConfig, m_dctDataAccess);
                fGetImages = false;
			}
			else
            {
                m_oSelectedNode = oTreeNodeData;
                m_iSelectedTreeID = m_oSelectedNode.ID;
                if (oTreeNodeData.TreeNodeDataType != TreeNodeDataTypes.Brand)
                {
                    #region Get Tree Node Pictures
                    oImages = m_oAddFormBusinessLogic.GetProductTreeImagesForTreeNode(oTreeNodeData, TreeInfo, GetQuickCodeItems());
                    #endregion
                    oProductTreeNodeImages = GetProductTreeNodeImages(TreeNode.Items, AppConfig, m_dctDataAccess);
                    fGetImages = true;
                }
                else
                {
                    oProductTreeNodeImages = GetProductTreeNodeImages(TreeNode.Items, AppConfig, m_dctDataAccess);
                    fGetImages = false;
                }
            }
            #region Display Tree Node Pictures
            if (boolNodeHasImage == 0)
            {
                ProductTreeAndImageControl.ShowImages(m_oAddFormBusinessLogic.GetProductTreeImages(oImages, oProductTreeNodeImages), TreeNode);
            }
            else
            {
                ProductTreeAndImageControl.Clear();
                ProductTreeAndImageControl.SetHeaderFromTreeNode(TreeNode);
            }
			// Enabled only for non-brand, non-root nodes, and only if parts were ever made
			// visible.
			butParts.IsEnabled = m_bPartsEverAvailable && fGetImages;
            #endregion
        }

		/// <summary>
		/// Parts from a windowset image use the currently selected tree node and the image's
		/// windowset ID. Parts from a folder image use that folder's own ID and no windowset. Any
		/// other image type throws.
		/// </summary>
		private void productTreeAndImagesControl1_ImagePartsClick(IProductTreeImage ChosenImage)
		{
			int TreeID;
			int WSID;
			switch (ChosenImage.Type)
			{
				case ProductTreeImageType.WindowSet:
					TreeID = m_iSelectedTreeID;
					WSID = ((WindowSetImages)ChosenImage).WindowSetID;
					break;
				case ProductTreeImageType.TreeNode:
					TreeID = ((TreeNodeData)((TreeNodeInTree)ChosenImage).TreeNode.Tag).ID;
					WSID = -1;
					break;
				default:
					throw new Exception("Parts can only be run for window sets and tree nodes.");
			}
			SwitchToPartsConfigurator(TreeID, WSID);
		}

		private void btnParts_Click(object sender, RoutedEventArgs e)
		{
			if (m_iSelectedTreeID > 0)
			{
				//user must have selected the parts button because
				//they want to switch to the parts configurator
				SwitchToPartsConfigurator(m_iSelectedTreeID, -1);
			}
		}

		/// <summary>
		/// Opens the custom side-by-side form. On OK the group may be swapped for the one that form
		/// created, and the resulting group is always set to the custom mulling grid before this
		/// dialog closes with true.
		/// </summary>
		private void butCustom_Click(object sender, RoutedEventArgs e)
		{
            FormSideBySideWindowSets frmsbs = new FormSideBySideWindowSets(FormIcon, m_dctDataAccess, oWG, AppConfig, m_sToken);
			if (frmsbs.ShowDialog(GetWindowHandle()) == WForm.DialogResult.OK)
			{
				if (frmsbs.NewWindowGroupCreated)
				{
					m_bNewWGCreated = true;
					oWG = frmsbs.WindowGroup;
				}
				// Custom side-by-side groups always switch to the custom mulling grid.
				oWG.MullingWorkflow = MullingWorkflows.CustomMullingGrid;  // Added 10/20
				DialogResult = true;
			}
		}

		#endregion

		#region Control EventHandlers

		/// <summary>
		/// Preferences are saved only when an instance exists. Saving the tree width keeps the
		/// splitter position for the next opening.
		/// </summary>
		private void Window_Closing(object sender, CancelEventArgs e)
		{
			if (m_oAppPrefs != null)
			{
				m_oAppPrefs.AddFormSize = new System.Drawing.Size(Convert.ToInt32(this.Width), Convert.ToInt32(this.Height));
				m_oAppPrefs.AddFormSplitPosition = ProductTreeAndImageControl.GetTreeWidth();
				m_oAppPrefs.AddFormMaximized = WindowState == WindowState.Maximized;
				m_oAppPrefs.HasAddFormSettings = true;
				m_oAppPrefs.Save();
			}

			//don't need the commandbindings when the form closes
			CommandBindings.Clear();
			ProductTreeAndImageControl.UnwireEvents();
			if (this.QuickCodeUILogic != null)
			{
				this.QuickCodeUILogic.QuickCodeSelected -= PerformQuickCode;
				this.QuickCodeUILogic.UnwireEvents();
			}
        }

        /// <summary>
        /// One-time setup is guarded by m_bLoaded and skipped entirely while PreLoading is true.
        /// The code after that block runs on every Loaded event.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
			if (!PreLoading)
			{
				if (!m_bLoaded)
				{
					m_bLoaded = true;
					// Added 10/20 to force the display of images when first starting up..
					if (AppConfig.DisplayImagesForProductTreeNodes && !TreeNodeIsSet)
					{
						//we really just want to simulate as if the user clicked on the root
						//node. Passing null will just downward recursively find all the images
						//in all the subfolders of the root node.. which is terribly inefficient.
						//I purposefully added this hook so we can add parameters in the future
						//if more efficiency is needed.
						productTreeAndImagesControl1_HandleSelectedItem(null, null);
					}

					ProductTreeAndImageControl.Visibility = Visibility.Visible;

					//at this point, the user's quick code history is loaded and the tree nodes are loaded..
					//they can hit a/s/d up/down keys from the tree node - so we need the focus to transfer..
					//quick codes is always the first choice to give it to it.
					if (cboQuickCode.IsEnabled)
					{
						Keyboard.Focus(cboQuickCode);
					}

					// SharedConstructorLogic set Width and Height to the primary screen size when
					// opening maximized. Here they go back to the size the window had before that,
					// so that size is the normal size instead of the screen size.
					if (m_bInitiallyMaximized)
					{ // Make sure that we are still in our default sizes until load has occurred, then update to remembered sizes (if prefs are on)
						this.Width = m_oDefaultSize.Width;
						this.Height = m_oDefaultSize.Height;
					}

					// Turns off minimising but leaves maximising available, using the native
					// window handle that exists once the window has loaded.
					UIHelper.SetWindowAllowMinimizeMaximize(new WindowInteropHelper(this).Handle, false, /* still allow maximize */ true);

					// Configurator launch time calculation
					if (m_oConfigApp != null && ConfigurationSessionPerformanceInfo != null && AddPerformanceDataStatic.AddPerformanceDataObject != null && ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime != DateTime.MinValue)
					{
						AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
							ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime, DateTime.Now,
							TimedInfoOperation.ConfiguratorStartupTime, true,
							ConfiguratorTypes.WindowAndDoor, string.Empty, m_oConfigApp.ConfiguratorSessionID,
							false);
						ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime = DateTime.MinValue;   //don't record AddForm time until save button is selected
					}
				}
			}

			this.butCustom.Content = AppConfig.CustomItemButtonName;

			// Gather-only mode hides and disables every quick code control and the Select button,
			// because a quick code would add units instead of returning an ID.
			if (m_bGatherWSIDOnly)
			{
				cboQuickCode.Visibility = Visibility.Collapsed;
				cboQuickCode.IsEnabled = false;
				lblQuickCode.Visibility = Visibility.Collapsed;
				butSelect.Visibility = Visibility.Collapsed;
				butSelect.IsEnabled = false;
			}

			// When stacking and the filtered tree has nothing that can go on the lower unit, the
			// user is told and the dialog closes with false.
			if (fAddingStackable && ProductTreeAndImageControl.ProductTreeViewControl.TreeIsEmpty)
			{
				MessageBox.Show(Strings.NoAdditionalUnitsCanBeMulledAtThisLocation, this.Title, MessageBoxButton.OK,	MessageBoxImage.Exclamation);
				DialogResult = false;
			}
        }

        /// <summary>
        /// Runs once. When quick codes are unavailable, focus goes to the first image if images are
        /// shown and present, or else to the first tree node.
        /// </summary>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
			if (!m_bShownOnce)
			{
				m_bShownOnce = true;
				if (!cboQuickCode.IsEnabled)
				{
					if (AppConfig.DisplayImagesForProductTreeNodes && ProductTreeAndImageControl.ItemCount > 0)
					{
						ProductTreeAndImageControl.FocusFirstItem();
					}
					else
					{
						ProductTreeAndImageControl.SelectFirstNodeAndFocus();
					}
				}

				//don't stretch images when enough room is available
				ProductTreeAndImageControl.SetTreeAndImagesWidthsAsRelative();
			}
		}

		private void butCancel_Click(object sender, RoutedEventArgs e)
        {
			DialogResult = false;
		}
		#endregion
			
		/// <summary>
		/// Lets the caller preselect a node before showing the dialog. The tree's own result is
		/// returned unchanged.
		/// </summary>
		public bool SelectTreeNode(int TreeID, int BrandID, TreeNodeDataTypes NodeType)
		{
			return ProductTreeAndImageControl.ProductTreeViewControl.SelectTreeNode(TreeID, BrandID, NodeType);
		}


		#region Constructor Members
		/// <summary>
		/// Common setup for every non-default constructor. It requires m_dctDataAccess to be set
		/// already, and it also requires oIDA, oLowerWS or m_lSites for the contexts that read
		/// them. The custom button is hidden when configuration says so. The tree is hidden until
		/// Window_Loaded and is initialised according to the context. Events are wired, and saved
		/// size and split preferences are applied.
		/// </summary>
		private void SharedConstructorLogic(
            AddFormContext AddFormContext,
            ApplicationPrefs AppPrefs,
			bool LoadAppPrefs,
			ConfiguratorAppObject ConfiguratorAppObject,
			AWindowGroup WG,
			bool AddingStandard,
			bool AddingStackable,
			int CurrentWS,
			bool ChangeUnit,
			bool CustomButtonAvailable,
			NumericDisplayParameters NumericDisplayParameters,
			string Token,
			int TokenID,
			bool AllowParts,
			System.Drawing.Icon FormIcon,
			IntPtr ParentWindowHandle)
		{
			AppConfig = WG.ParadigmPlusAppConfig;
			oWG = WG;
			m_oConfigApp = ConfiguratorAppObject;
			this.FormIcon = FormIcon;
			if (FormIcon != null)
			{
				SetIconFromWinFormsIcon(FormIcon);
            }

            HelpFileName = HELP_FILE_NAME;
            HelpFileTopic = HELP_FILE_TOPIC;
            // Created after the context flags are copied but before the tree setup below, which
            // needs this object.
            m_oAddFormBusinessLogic = new AddFormBusinessLogic(m_dctDataAccess, m_oConfigApp, true);
			fAddingStandard = AddingStandard;
			fAddingStackable = AddingStackable;
			iCurrentWS = CurrentWS;
			bChangeUnit = ChangeUnit;
			m_oNumericDisplayParameters = NumericDisplayParameters;
			m_sToken = Token;

			if (AppConfig.HideCustomItemButton)
			{
				//neither the user or the admin has rights to change anything, so
				//the button shouldn't be displayed.
				//
				//this means if the admin wants it hidden permanently
				//then they hide it via cartregistry and if the user
				//doesn't have rights to it - they don't get to see it no matter what.
				CustomButtonAvailable = false;
			}

            this.butCustom.Visibility = CustomButtonAvailable ? Visibility.Visible : Visibility.Collapsed;
			this.butCustom.IsEnabled = CustomButtonAvailable;

            WForm.Cursor.Current = WForm.Cursors.WaitCursor;
            this.Title = AppConfig.ApplicationName;
            this.ProductTreeAndImageControl.DisplayHeader = AppConfig.DisplayImagesForProductTreeNodes;
            ProductTreeAndImageControl.EnableDrag = false;
            ProductTreeAndImageControl.UseHitEnterLabel = true;
            ProductTreeAndImageControl.SelectMenuOptionVisible = true;
            ProductTreeAndImageControl.TabIndex = 0;
			// Kept hidden until Window_Loaded has run the first image pass and made it visible.
			ProductTreeAndImageControl.Visibility = Visibility.Hidden;
            ProductTreeAndImageControl.EnterSelectsSingleImageEntry = true;
			ProductTreeAndImageControl.SetTreeWidth(400);
			// Selecting number-wide from images is offered only for normal picks, never in
			// gather-only or stacking mode.
			ProductTreeAndImageControl.Initialize(AppConfig, !m_bGatherWSIDOnly && !fAddingStackable && AppConfig.SelectNumberWideFromProductTreeImages);
			ProductTreeAndImageControl.ConfigAppObject = m_oConfigApp;
			ProductTreeAndImageControl.HandleSelectedItem += productTreeAndImagesControl1_HandleSelectedItem;
			ProductTreeAndImageControl.WindowsetChosen += productTreeAndImagesControl1_WindowsetChosen;
			ProductTreeAndImageControl.TreeNodeChosen += productTreeAndImagesControl1_TreeNodeChosen;
			ProductTreeAndImageControl.QuickCodeChosen += productTreeAndImagesControl1_QuickCodeChosen;
			ProductTreeAndImageControl.NavigateToSpecifiedNode += productTreeAndImagesControl1_NavigateToSpecifiedNode;
			ProductTreeAndImageControl.GetWindowsetForImageNumberWideDisplay += productTreeAndImagesControl1_GetWindowsetForImageNumberWideDisplay;

			//side by side doesn't see the standard quick codes because it allows a user to add
			//all the standards at once..this would make it unusual that they could create
			//a custom product from this..it needs the token passed in, but I don't see a way to get to it
			//with this constructor..
			if (AddFormContext == AddFormContext.MultipleBrandNewLine || AddFormContext == AddFormContext.SingleBrandNewLine)
			{
				bool hideQuickCodeList;
                var quickCodes = AddFormBusinessLogic.GetQuickCodes(m_dctDataAccess);
                QuickCodeUILogic = new QuickCodeUILogic(this.lblQuickCode, this.cboQuickCode, this.butSelect, this.ctlQuickCodePreview,
                    m_dctDataAccess, AppConfig, null, quickCodes, out hideQuickCodeList);

                QuickCodeUILogic.QuickCodeSelected += PerformQuickCode;
            }
            else
			{
				this.cboQuickCode.IsEnabled = false;
                this.butSelect.IsEnabled = false;
                this.cboQuickCode.Visibility = Visibility.Collapsed;
                this.butSelect.Visibility = Visibility.Collapsed;
                this.lblQuickCode.Visibility = Visibility.Collapsed;
            }

            // Read after the quick code setup, so it reflects whether the combo ended up enabled.
            // When quick codes are absent, the tree prepares images before taking focus.
            bool bConfigureProductTreeImagesBeforeFocus = !cboQuickCode.IsEnabled;

			switch (AddFormContext)
			{
                case AddFormContext.MultipleBrandNewLine:
					ProductTreeAndImageControl.ProductTreeViewControl.Initialize(m_dctDataAccess, AppConfig, false, Token, bConfigureProductTreeImagesBeforeFocus);
					this.TreeInfo = ProductTreeInfo.CreateForInitialProductSelection(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null);
					break;
				case AddFormContext.SingleBrandNewLine:
					ProductTreeAndImageControl.ProductTreeViewControl.Initialize(oIDA, AppConfig, false, TokenID, bConfigureProductTreeImagesBeforeFocus);
					this.TreeInfo = ProductTreeInfo.CreateForInitialProductSelection(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null);
					break;
				case AddFormContext.Stacking:
					ProductTreeAndImageControl.ProductTreeViewControl.InitializeFromLowerWSID(oIDA, oLowerWS.WSID, AppConfig, false, TokenID);
					this.TreeInfo = ProductTreeInfo.CreateForStandardStacking(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null, oLowerWS);
					break;
				case AddFormContext.AddingSideBySide:
					ProductTreeAndImageControl.ProductTreeViewControl.InitializeFromInclusionFilters(oIDA, m_lSites.GetInclusionFilters(), AppConfig, false, TokenID);
					if (ChangeUnit)
					{
						this.TreeInfo = ProductTreeInfo.CreateForReplacingSideBySideMulledWindowset(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null, WG.WindowSets[CurrentWS], m_lSites);
					}
					else
					{
						this.TreeInfo = ProductTreeInfo.CreateForAddingSideBySide(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null, m_lSites);
					}
					break;
				// Replacing a unit above the bottom filters the tree by the unit beneath it.
				// Replacing the bottom unit (index 0) uses the unfiltered tree.
				case AddFormContext.ChangeWindowset:
					if (iCurrentWS > 0)
					{
						ProductTreeAndImageControl.ProductTreeViewControl.InitializeFromLowerWSID(oIDA, oLowerWS.WSID, AppConfig, false, oLowerWS.TokenID);
						this.TreeInfo = ProductTreeInfo.CreateForReplacingUpperWindowset(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null, WG.WindowSets[CurrentWS], oLowerWS);
					}
					else
					{
						ProductTreeAndImageControl.ProductTreeViewControl.Initialize(oIDA, AppConfig, false, TokenID, bConfigureProductTreeImagesBeforeFocus);
						this.TreeInfo = ProductTreeInfo.CreateForReplacingBottomWindowset(ProductTreeAndImageControl.ProductTreeViewControl.TreeNodes, null, WG.WindowSets[CurrentWS]);
					}
					break;
			}

			if (AllowParts) // AllowParts should be True when the tree will be populated directly from the ProductTree - which is vend add only.
			{
				ProductTreeAndImageControl.ImagePartsClick += new ProductTreeAndImagesControl.ImagePartsClickHandler(productTreeAndImagesControl1_ImagePartsClick);
				butParts.Click += new RoutedEventHandler(btnParts_Click);
			}

			// The new-line constructors load preferences from a file tied to this assembly's
			// location. The other constructors use the instance passed in.
			if (LoadAppPrefs)
			{
				AppPrefs = new ApplicationPrefs(this.GetType().Assembly.Location);
				AppPrefs.Load();
			}
			m_oAppPrefs = AppPrefs;

			if (m_oAppPrefs.HasAddFormSettings)
			{
                m_oDefaultSize = new System.Windows.Size(this.Width, this.Height);
                m_bInitiallyMaximized = m_oAppPrefs.AddFormMaximized;
                WindowState = m_bInitiallyMaximized ? WindowState.Maximized : WindowState.Normal;
				// When maximized, the size is taken from the primary screen's bounds; otherwise it
				// is the saved size.
				System.Drawing.Size sz = m_bInitiallyMaximized ? WForm.Screen.PrimaryScreen.Bounds.Size : m_oAppPrefs.AddFormSize;
				Width = sz.Width;
				Height = sz.Height;
				ProductTreeAndImageControl.SetTreeWidth(m_oAppPrefs.AddFormSplitPosition);
			}

            // A zero handle means no owner window is set.
            if (ParentWindowHandle != IntPtr.Zero)
            {
                UIHelper.SetWPFWindowWithParentHandle(this, ParentWindowHandle);
            }

            WForm.Cursor.Current = WForm.Cursors.Default;
        }
        #endregion

        #region Private Methods - UI Handling

        /// <summary>
        /// Adds or replaces a unit beside others. It runs initial side-by-side logic, shows the
        /// stacking rules when stacking applies and they are not hidden, and asks for custom points
        /// when business logic requests them. It then either finishes the stack and closes with
        /// true, or runs the user-cancel logic and leaves the dialog open. The cursor is restored
        /// in finally, even if an exception is thrown.
        /// </summary>
        private void DoSideBySide(int SelectedWSID, AWindowset oNewWS)
        {
            WForm.Cursor SaveCursor = WForm.Cursor.Current;
            WForm.Cursor.Current = WForm.Cursors.WaitCursor;
            try
            {
                SideBySideStackingParams SBSBasicParams = new SideBySideStackingParams(oWG, oNewWS, m_lSites, bChangeUnit)
                {
                    IndexOfReplacedWindowset = iCurrentWS
                };
                m_oAddFormBusinessLogic.PerformSideBySideInitialLogic(SBSBasicParams);

                bool bCancelled = false;
                // fAddingStackable is true here whenever the side-by-side constructor was given at
                // least one mulling site.
                if (fAddingStackable)
                {
                    m_oAddFormBusinessLogic.PerformBeforeSideBySideStackStart(SBSBasicParams);

                    if (!AppConfig.HideStackingRules)
                    {
                        FormSideBySideStackingRules sbsStackingRules = new FormSideBySideStackingRules(SBSBasicParams.BeforeStackingRulesDisplayed, AppConfig, 
                            new NumericDisplayParameters(m_oNumericDisplayParameters.DisplayMeasurementType, m_oNumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(0)), m_oConfigApp)
                        {
                            Icon = FormIcon
                        }; // Tolerance will not be used in this case
                        sbsStackingRules.ShowDialog(GetWindowHandle());
                        if (sbsStackingRules.DialogResult == WForm.DialogResult.Cancel)
                        {
                            bCancelled = true;
                        }
                    }
                }
                // Reset before the check, so it is true only when the custom point dialog actually
                // ran, whether or not the user completed it.
                SBSBasicParams.DidCustomAlignment = false;
                if (!bCancelled)
                { // See if stacking points are needed..
                    bool bDoCustom = m_oAddFormBusinessLogic.PerformSideBySideStackCheckCustom(SBSBasicParams);

                    if (bDoCustom)
                    {
                        bool bContinue = DoCustom(SBSBasicParams.BeforeStackingRulesDisplayed);
                        bCancelled = !bContinue;
                        SBSBasicParams.DidCustomAlignment = true;
                    }
                }
                if (!bCancelled)
                { // not canceled, then finish it off..
                    m_oAddFormBusinessLogic.PerformBeforeSideBySideStackFinish(SBSBasicParams, false);

                    NewWindowset = oNewWS;
                    DialogResult = true;
                }
                else
                { // Cancelled..
                    m_oAddFormBusinessLogic.PerformUserCanceledSideBySideStack(SBSBasicParams);
                }
            }
            finally
            {
                WForm.Cursor.Current = SaveCursor;	// 3/23
            }
        }

        /// <summary>
        /// Replaces the unit at iCurrentWS. Business logic first produces an unmulled copy and a
        /// replacement. Units above the bottom go through stacking rules and mulling against
        /// oLowerWS; the bottom unit takes the non-stacking path. Cancelling at any step calls
        /// PerformChangeUnitCancel with the unmulled replacement and leaves the dialog open.
        /// Success calls PerformChangeUnitFinish and closes with true.
        /// </summary>
        private void ChangeWindowset(int nID, AWindowset oWS)
		{
			WForm.Cursor SaveCursor = WForm.Cursor.Current;
			WForm.Cursor.Current = WForm.Cursors.WaitCursor;
			try
			{
				bool bContinue = true;

				AWindowset oUnmulledCopy = null;
				AWindowset oUnmulledReplacement = null;
				m_oAddFormBusinessLogic.PerformChangeUnitStart(oWG, iCurrentWS, oWS, out oUnmulledCopy, out oUnmulledReplacement);

				if (fAddingStackable)
				{
					Mull oMull = null;
					BeforeStackingRulesDisplayedParameters oBSRDP = null;
					m_oAddFormBusinessLogic.PerformChangeUnitStackingStart(oWG, iCurrentWS, oWS, oLowerWS, oUnmulledCopy, out oMull, out oBSRDP);

					StackingRules oSr = new StackingRules(oWS, oMull, AppConfig, new NumericDisplayParameters(m_oNumericDisplayParameters.DisplayMeasurementType, m_oNumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(0)), oBSRDP);
					if (!AppConfig.HideStackingRules && oSr.UserHasChoices())
					{
						WForm.Cursor.Current = WForm.Cursors.Default;
						oSr.ShowDialog(GetWindowHandle());
						// The wait cursor comes back after the rules dialog, because the mulling
						// calls below follow.
						WForm.Cursor.Current = WForm.Cursors.WaitCursor;
					}
					if (oSr.DialogResult != WForm.DialogResult.Cancel)
					{
						StackingTypes oST = m_oAddFormBusinessLogic.GetStackingLogicFlow(oWS, oSr.eWideType);
						switch (oST)
						{
							case StackingTypes.RightToLeft:  // Mull to Right
							case StackingTypes.OneWide:  // Mull to Left
								m_oAddFormBusinessLogic.DoMullXWide(oWG, oLowerWS, oST == StackingTypes.OneWide ? 1 : oLowerWS.NumberWide, oWS, oMull, oBSRDP, false, AnsweredBy.System);
								break;
							case StackingTypes.Custom:
								if (!DoCustom(oBSRDP))
								{
									bContinue = false;
								}
								break;
						}
					}
					else
					{
						bContinue = false;
					}
				}
				else
				{
					m_oAddFormBusinessLogic.PerformChangeUnitNotStacking(oWS);
				}

				if (!bContinue)
				{
					m_oAddFormBusinessLogic.PerformChangeUnitCancel(oWG, iCurrentWS, oUnmulledReplacement);
				}
				else
				{
					m_oAddFormBusinessLogic.PerformChangeUnitFinish(oWG, oWS, iCurrentWS);

					NewWindowset = oWS;
					DialogResult = true;
				}
			}
			finally
			{
				WForm.Cursor.Current = SaveCursor;	// 3/23
			}
        }

        /// <summary>
        /// Repeats point collection until a custom stacking try returns no error. Each error
        /// message is shown and the user picks points again. It returns false only when the user
        /// cancels point collection.
        /// </summary>
        private bool DoCustom(BeforeStackingRulesDisplayedParameters BSRDP)
        {
            string sErr;
            do
            {
                WForm.Cursor.Current = WForm.Cursors.Default;

                PointMakerList Makers;
				PointList Points;
                bool Cont = CollectStackingPoints(BSRDP.LowerWindowset, BSRDP.NewWindowSet, out Points, out Makers);
                WForm.Cursor.Current = WForm.Cursors.WaitCursor;

                if (!Cont)
                {
                    return false;
                }
                sErr = BusinessLogicStacking.TryMullUsingCustomStackingPoints(oWG, BSRDP, Points, Makers, m_oAddFormBusinessLogic, false);

                if (!string.IsNullOrEmpty(sErr))
                {
                    MessageBox.Show(sErr, this.Title);
                }
            } while (!string.IsNullOrEmpty(sErr));
            return true;
        }

		/// <summary>
		/// Applies a quick code. OK closes the dialog at once. An invalid code shows a message and
		/// keeps the dialog open. A normal quick code builds a unit with layout answers and either
		/// shows the layout dialog first (when StopAtLayout is set) or applies the code directly. A
		/// cancelled layout dialog leaves the form open. The cursor is reset at the end on every
		/// path.
		/// </summary>
		private void PerformQuickCode(QuickCode c)
		{
			WForm.Cursor.Current = WForm.Cursors.WaitCursor;
			bool bAddedToWG;
			PerformQuickCodeResult ret = m_oAddFormBusinessLogic.PerformQuickCode(c, ref oWG, out bAddedToWG);
            if (bAddedToWG)
            {
                m_bNewWGCreated = bAddedToWG;
            }
            switch (ret)
            {
                case PerformQuickCodeResult.OK:
                    DialogResult = true;
                    break;
                case PerformQuickCodeResult.InvalidQuickCode:
                    ZALDETIABox.Show(Strings.InvalidCode, Strings.QuickCode);
                    break;
                case PerformQuickCodeResult.NormalQuickCode:
                    {
                        StandardList oStandardsList = null;
                        // A null unit means layout questions could not be applied, so the code is
                        // reported as invalid and nothing is added.
                        AWindowset unit = m_oAddFormBusinessLogic.ApplyLayoutQuestionsForNormalQuickCode(c, out oStandardsList);
                        if (unit == null)
                        {
                            ZALDETIABox.Show(Strings.InvalidCode, Strings.QuickCode);
                            break;
                        }
                        UnitInformation oUI = new UnitInformation(unit, oStandardsList, fAddingStandard, true, FormIcon, m_oConfigApp, null);
                        if (c.StopAtLayout)
                        {
                            oUI.ShowDialog();
                            if (oUI.DialogResult == WForm.DialogResult.OK)
                            {
                                bool bAddedToWGInner;
                                m_oAddFormBusinessLogic.ApplyQuickCode(c, unit, ref oWG, oUI.UnitType, oUI.StandardID, out bAddedToWGInner);
                                if (bAddedToWGInner)
                                {
                                    m_bNewWGCreated = bAddedToWGInner;
                                }
                                DialogResult = true;
                            }
                        }
                        else
                        {
                            bool bAddedToWGInner;
                            m_oAddFormBusinessLogic.ApplyQuickCode(c, ref oWG, unit, out bAddedToWGInner);
                            if (bAddedToWGInner)
                            {
                                m_bNewWGCreated = bAddedToWGInner;
                            }
                            DialogResult = true;
                        }
                        oUI.Dispose();
                    }
                    break;
			}
			WForm.Cursor.Current = WForm.Cursors.Default;
		}

		/// <summary>
		/// Builds the quick code list from the combo's items, with each item's Tag read as a
		/// QuickCode. The order matches the combo, and the list is empty when the combo has no
		/// items.
		/// </summary>
		private List<QuickCode> GetQuickCodeItems()
		{
			var qcList = new List<QuickCode>();
			foreach (ComboBoxItem item in cboQuickCode.Items)
			{
				qcList.Add((QuickCode)item.Tag);
			}
			return qcList;
		}
		#endregion


		/// <summary>
		/// Builds the switch string and closes with false so the caller switches to the parts
		/// configurator. For example, tree 12 and windowset 34 give "TREEID12|WSID34", while
		/// windowset -1 or 0 gives "TREEID12".
		/// </summary>
		private void SwitchToPartsConfigurator(int treeID, int WSID)
		{
			m_sQuickCodeForSwitch = "TREEID" + treeID.ToString();
			if (WSID > 0)
			{
				m_sQuickCodeForSwitch += "|WSID" + WSID.ToString();
			}
			this.m_SwitchConfigurators = true;
			this.m_TypeForSwitch = ConfiguratorTypes.Part;
			DialogResult = false;
		}
		
		/// <summary>
		/// Runs the stacking point dialogs in a loop and fills parallel point and maker lists for
		/// custom mulling. The first accepted pick records the start point. Finish records a final
		/// point and stops. A middle pick asks for a mull, and Add Another continues while anything
		/// else ends the loop. Back undoes the last pick, and any other cancel clears both lists
		/// and returns false.
		/// </summary>
		private bool CollectStackingPoints(AWindowset oWSL, AWindowset oWSU, out PointList oPoints, out PointMakerList oMakers)
        {
            oMakers = new PointMakerList();
            oPoints = new PointList();

            StackingPoints oSp;

            bool bContinuing = true;
            System.Drawing.Point LastLoc = new System.Drawing.Point();
            System.Drawing.Size LastSize = new System.Drawing.Size(0, 0);

            do
            {
                //each time the form is reconstructed, the size changes slightly - we lose width
                //each time the user selects a mulling line.  I don't understand the whys of
                //that exactly and it seems like a minor thing - so having made sure that the
                //form is going to be displayed at the same spot and at the same size works fine.
                oSp = new StackingPoints(oWSL, oPoints, FormIcon, false, null);
                // From the second pass on, the new dialog reuses the previous dialog's position
                // and size.
                if (LastSize.Width > 0)
                {
                    oSp.FormLocation = LastLoc;
                    oSp.Size = LastSize;
                }
                oSp.ShowDialog();

                if (oSp.DialogResult != WForm.DialogResult.Cancel)
                {
                    if (oPoints.Count == 0) // First Time..
                    {
                        oMakers.Add(new PointMaker(oSp.SelectedPoint.CloneMe()));
                        if (oSp.SelectedPoint != null)
                        {
                            oPoints.Add(oSp.SelectedPoint);
                        }
                    }
                    else if (oSp.PressedFinish)
                    {
                        if (oSp.SelectedPoint != null)
                        {
                            oMakers.Add(new PointMaker(oSp.SelectedPoint.CloneMe()));
                            oPoints.Add(oSp.SelectedPoint);
                        }
                        bContinuing = false;
                    }
                    else if (oSp.SelectedPoint != null)
                    {
						Mull oMull = m_oAddFormBusinessLogic.CreateMullForStacking(oWG, oWSU);
						StackingMull oSm = new StackingMull(oWSU, oMull, AppConfig, new NumericDisplayParameters(m_oNumericDisplayParameters.DisplayMeasurementType, m_oNumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(0)));
                        oSm.Icon = FormIcon;
                        oSm.ShowDialog();
                        if (oSm.DialogResult == WForm.DialogResult.OK)
                        {
                            if (oSm.AddAnother)
                            {
								var pointMaker = new PointMaker(oSp.SelectedPoint.CloneMe(), oMull, oSm.RemoveFromBoth);
								oMakers.Add(pointMaker);
								// A split mull starts the continuation half a mull back. For
								// example, X 40 with a mull value of 1 becomes 39.5.
								if (pointMaker.SplitMull)
								{
									//if this mull continues, it must be a continuation from the mull.X position
									//over.
									pointMaker.Point.X = Convert.ToSingle(pointMaker.Point.X - (pointMaker.Mull.Value / 2));
								}
							}
                            else
                            {
                                oMakers.Add(new PointMaker(oSp.SelectedPoint.CloneMe()));
                                bContinuing = false;
                            }
                            oPoints.Add(oSp.SelectedPoint);
                        }
                    }
                }
                else
                {
                    if (oSp.PressedBack)
                    {
                        oPoints.RemoveAt(oPoints.Count - 1);
                        oMakers.RemoveAt(oMakers.Count - 1);
                    }
                    else
                    {
                        oMakers.Clear();
                        oPoints.Clear();
                        return false;
                    }
                }

                // The location and size are captured before disposal so the next pass can reopen
                // the dialog at the same spot.
                if (oSp != null)
                {
                    LastLoc = oSp.FormLocation;
                    LastSize = oSp.FormSize;
                    oSp.Dispose();
                    oSp = null;
                }
            } while (bContinuing);

            return true;
        }

		#region Shared Startup events

		/// <summary>
		/// Finds the windowset with the given ID and its index. For example, a match at the third
		/// set gives index 2. If nothing matches, it returns null, with the index equal to the set
		/// count and ChangedWindowSet null. Side-by-side groups reopen this form with every site
		/// mulled to that unit; other groups reopen it in change mode with the unit below as the
		/// lower one (none for index 0). It returns the new windowset only when the dialog ends
		/// with true.
		/// </summary>
		public static AWindowset ChangeUnit(Guid ChangeWindowSetID, IAppDataAccess DataAccess, AWindowGroup WindowGroup, WForm.Form ParentForm, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig AppConfig, ApplicationPrefs AppPrefs, ConfiguratorAppObject ConfigApp, int TokenID, out int ChangedWindowSetIndex, out AWindowset ChangedWindowSet, System.Drawing.Icon FormIcon)
		{
			bool bFoundSet = false;
			ChangedWindowSetIndex = 0;

			AWindowset oNewWS = null;

            ChangedWindowSet = null;
            IEnumerator enumerator = WindowGroup.WindowSets.GetEnumerator();
            while (enumerator.MoveNext())
            {
                AWindowset oWS = (AWindowset)(enumerator.Current);
				if (oWS.ID == ChangeWindowSetID)
				{
					ChangedWindowSet = oWS;
					bFoundSet = true;
					break;
				}
				ChangedWindowSetIndex += 1;
			}

			if (bFoundSet)
			{
				// A side-by-side group replaces the unit through the side-by-side form, using every site
				// mulled to it.
				if (WindowGroup.MullingWorkflow == MullingWorkflows.AddSideBySide)
				{
					GenerateMullingSitesParameters gp = new GenerateMullingSitesParameters(WindowGroup);
					WindowGroup.LibraryObject.GetMullingSiteSettings(gp);
					// A minimum length of zero keeps every site mulled to the unit, however short.
					gp.MinimumLengthForDisplay = 0.0f;
					MullingSiteList lMullingSites = MullingSite.GetSitesMulledTo(ChangedWindowSet, gp);

					ProductSelectionForm frm = new ProductSelectionForm(WindowGroup, lMullingSites, ChangedWindowSetIndex, NumericDisplayParameters, AppPrefs, ConfigApp, FormIcon, ParentForm.Handle);
					bool? res = frm.ShowDialog();
					if (res.HasValue && res.Value)
					{
						oNewWS = frm.NewWindowset;
					}
				}
				else
				{
					AWindowset oPrevWS = null;
					if (ChangedWindowSetIndex > 0)
					{
						oPrevWS = WindowGroup.WindowSets[ChangedWindowSetIndex - 1];
					}
					ProductSelectionForm frm = new ProductSelectionForm(WindowGroup, oPrevWS, NumericDisplayParameters, ChangedWindowSetIndex, false, true, TokenID, AppPrefs, ConfigApp, FormIcon, ParentForm.Handle);
					bool? res = frm.ShowDialog();
					if (res.HasValue && res.Value)
					{
						oNewWS = frm.NewWindowset;
					}
				}
			}

			return oNewWS;
		}

		/// <summary>
		/// Stacks onto the last windowset in the group. It shows a message and returns null when
		/// that unit is not stackable. StackingInProgress stays true only while the dialog is open,
		/// and the new windowset is returned only when the dialog ends with true.
		/// </summary>
		public static AWindowset AddUnitStacking(IAppDataAccess DataAccess, AWindowGroup WindowGroup, WForm.Form ParentForm, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig AppConfig, ApplicationPrefs AppPrefs, ConfiguratorAppObject ConfigApp, System.Drawing.Icon FormIcon)
		{
			AWindowset oNewWS = null;
			int nLastIndex = WindowGroup.WindowSets.Count - 1;
			AWindowset oUnitUnderMouse = WindowGroup.WindowSets[nLastIndex];

			if (oUnitUnderMouse.Stackable)
			{
				WindowGroup.StackingInProgress = true;
				ProductSelectionForm frm = new ProductSelectionForm(WindowGroup, oUnitUnderMouse, NumericDisplayParameters, oUnitUnderMouse.TokenID, AppPrefs, ConfigApp, FormIcon, ParentForm.Handle);
				bool? res = frm.ShowDialog();
				if (res.HasValue && res.Value)
				{
					oNewWS = frm.NewWindowset;
				}
				WindowGroup.StackingInProgress = false;
			}
			else
			{
				ZALDETIABox.Show(Strings.ThisWindowsetDoesNotAllowAdditionalUnits, Strings.UnableToAddUnit);
			}

			return oNewWS;
		}
		#endregion
	}
}
