/*
 * Builds a tree of dimensions, question groups, grille choices and a report entry for whatever
 * windowset, window list or mull window group the host selects, and raises SelectQuestion or
 * SelectDimension with an AnswerControlData built from the node the user picks. The host calls
 * Initialize once with a configuration, then SetSelectedWindowset, SetSelectedWindows or
 * SetSelectedWrapping, each of which can trigger RefreshData. RefreshData records the expanded and
 * selected nodes, clears the tree, adds top-level headers in a fixed order, and fills them through
 * LoadQuestions and LoadData. It then removes grille headers left empty and finds the recorded
 * nodes again by type and ID, because the old TreeNode objects are no longer in the tree. Every
 * node carries a NodeData tag pairing a NodeTypes value with the model object it shows, and both
 * the restore logic and the AfterSelect handler switch on that type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.DECGraphic
{
    using PropControlResources = DorroTo.PropControl.PropControlResources;
    /// <summary>
    /// UserControl holding a panel of movement buttons and a TreeView. The tree is never patched in
    /// place: each RefreshData throws away all nodes and builds them again from the model.
    /// </summary>
    public class QuestionGroupTreeControl : UserControl
    {
        /// <summary>
        /// Both handler types take an AnswerControlData. Subscribers tell the cases apart by its
        /// Type, and SelectQuestion subscribers may also receive null.
        /// </summary>
        public delegate void SelectDimensionHandler(AnswerControlData data);
        public delegate void SelectQuestionHandler(AnswerControlData data);

        /// <summary>
        /// Raised for question-like rows: group questions, grille choices and grille questions, and
        /// window or windowset StartX, Facing, sizing and override rows. It is also raised with
        /// null when the selection clears, when a node has no case of its own, or when RefreshData
        /// ends with nothing selected.
        /// </summary>
        public event SelectQuestionHandler SelectQuestion;
        /// <summary>
        /// Raised for window Dimension rows, windowset WSDimension rows and both kinds of
        /// tip-to-tip row. Unlike SelectQuestion, it is only ever raised with a built payload and
        /// never with null.
        /// </summary>
        public event SelectDimensionHandler SelectDimension;

        /// <summary>
        /// Kinds of tree node. LoadData, RestoreTreeLocation and the AfterSelect handler all switch
        /// on these values to decide how to fill, find or report a node. The *Group kinds and
        /// Report are added at the root; every other kind is added as a child of one of them.
        /// </summary>
        private enum NodeTypes
        {
            Dimension = 0,
            QuestionGroup = 1,
            Report = 2,
            WSDimension = 3,
            Question = 4,
            StartXGroup = 5,
            FacingGroup = 6,
            StartX = 7,
            Facing = 8,
            WSFacing = 9,
            TipToTip = 10,
            WSSizing = 11,
            WSStartX = 12,
            WSStartXOverRide = 13,
            WSStartY = 14,
            WSStartYOverRide = 15,
            WSDimensionGroup = 16,
            TipToTipDimension = 17,
            TipToTipDimensionDisplay = 18,
            DimensionGroup = 19,
            GrilleAppGroup = 20,
            GrillePatternGroup = 21,
            GrilleApp = 22,
            GrillePattern = 23,
            GrilleAppQuestion = 24,
            GrillePatternQuestion = 25
        }

        /// <summary>
        /// Payload for every node's Tag. Tag holds the model object shown: Dimension, Question,
        /// QuestionGroup, AWindow, AWindowset, GrilleAppData or GrillePatternData. Plain headers
        /// such as WS Dimensions or Report carry null. Callers cast Tag according to NodeType, so
        /// the two fields must always agree.
        /// </summary>
        private class NodeData
        {
            public NodeTypes NodeType;
            public object Tag;

            public NodeData(NodeTypes type, object tag)
            {
                NodeType = type;
                Tag = tag;
            }
        }

        /// <summary>
        /// Snapshot of the grille apps on offer and the one currently chosen, stored on the
        /// GrilleApp row so that selecting the row can pass both to the answer control.
        /// SelectedGrilleApp is null when several windows disagree.
        /// </summary>
        private class GrilleAppData
        {
            public AGrilleApp SelectedGrilleApp;
            public GrilleAppList GrilleApps;

            public GrilleAppData(GrilleAppList apps, AGrilleApp grilleapp)
            {
                SelectedGrilleApp = grilleapp;
                GrilleApps = apps;
            }
        }
        /// <summary>
        /// Snapshot of the grille patterns on offer and the current choice, stored on the
        /// GrillePattern row. SelectedGrillePattern is null when the selected windows do not share
        /// one pattern.
        /// </summary>
        private class GrillePatternData
        {
            public AGrillePattern SelectedGrillePattern;
            public GrillePatternList GrillePatterns;

            public GrillePatternData(GrillePatternList apps, AGrillePattern grillepattern)
            {
                SelectedGrillePattern = grillepattern;
                GrillePatterns = apps;
            }
        }

        /// <summary>
        /// Set by Initialize. Every load path reads the window group and the application config
        /// through this field, so no Set* call or RefreshData may run before Initialize.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfiguration;

        /// <summary>
        /// IDs of the selected windows, and its Count sets the mode. A count of 0 means windowset
        /// or wrapping content only, 1 means a single window with its own groups, and more than 1
        /// means questions merged across windows. The field stays null until SetSelectedWindows or
        /// SetSelectedWrapping assigns it.
        /// </summary>
        private List<Guid> m_alWindows;
        /// <summary>
        /// Non-empty only in wrapping mode. SetSelectedWindows resets it, and CreateQuestionData
        /// checks it to decide between a window question payload and a wrapping question payload.
        /// </summary>
        private Guid m_gMullWindowGroupID;
        /// <summary>
        /// Windowset whose dimensions and settings appear under the WS Dimensions header. When it
        /// equals Guid.Empty, LoadData leaves that header without children.
        /// </summary>
        private Guid m_gWindowSetID;
        /// <summary>
        /// Text shown in place of a value when the selected windows hold different answers.
        /// </summary>
        private string sMixedAnswerLabel = PropControlResources.Strings.AnswersDiffer;

        /// <summary>
        /// Maps a tip-to-tip row position to a Guid, so that the cloned tip-to-tip dimensions,
        /// which are rebuilt on every refresh, keep the same DimensionID. The map is recreated by
        /// Initialize.
        /// </summary>
        private System.Collections.Hashtable alTipToTipDimensionIDs;
        /// <summary>
        /// Visible windowset dimensions collected during the latest AddDimensions pass. This list
        /// is handed to the answer control when a TipToTipDimension row is selected.
        /// </summary>
        private List<Dimension> m_alTipToTipDimensions;
        private HelperFunctions m_oHelperFunctions;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelMovementButtons;
        private System.Windows.Forms.Button buttonNextUnAnsweredQuestion;
        private System.Windows.Forms.Button buttonMoveDown;
        private System.Windows.Forms.Button buttonMoveUp;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.TreeView treeViewQuestions;
        private System.Windows.Forms.ImageList imageListQuestions;

        /// <summary>
        /// The tree font is made 2 units larger here, and every node font is later created at Size
        /// - 2. As a result, node text appears at the size set in the designer.
        /// </summary>
        public QuestionGroupTreeControl()
        {
            InitializeComponent();

            treeViewQuestions.Font = new Font(treeViewQuestions.Font.FontFamily, treeViewQuestions.Font.Size + 2);
        }

        /// <summary>
        /// Must run before any selection call. Because it creates a new ID map, any tip-to-tip IDs
        /// issued earlier are not reused afterwards.
        /// </summary>
        public void Initialize(DecGraphicConfiguration DECConfiguration)
        {
            m_oDECConfiguration = DECConfiguration;
            m_oHelperFunctions = new HelperFunctions(m_oDECConfiguration);
            alTipToTipDimensionIDs = new System.Collections.Hashtable();
        }

        /// <summary>
        /// Rebuilds the whole tree. Expanded nodes and the selection are captured first, because
        /// Nodes.Clear discards them; afterwards they are matched against the new nodes.
        /// BeginUpdate and EndUpdate enclose the rebuild so the control does not repaint between
        /// steps.
        /// </summary>
        public void RefreshData()
        {
            TreeNode oSelectedNode = null;
            List<TreeNode> alExpandedNodes = GetExpandedNodes();
            oSelectedNode = treeViewQuestions.SelectedNode;

            treeViewQuestions.BeginUpdate();
            treeViewQuestions.Nodes.Clear();

            // The WS Dimensions header is added in every mode and comes first. LoadData fills it
            // only when a windowset ID is set, and the header stays in the tree even when it has
            // no children.
            CreateNewTreeNode("WS Dimensions", NodeTypes.WSDimensionGroup, true);

            // Example: one window gives WS Dimensions, Dimensions, any StartX or Facing headers,
            // its question groups, Grille App, Grille Pattern and Report. Several windows give the
            // same list without StartX and Facing. Wrapping mode has no Dimensions header.
            if (m_alWindows != null && m_alWindows.Count > 0)
            {
                CreateNewTreeNode("Dimensions", NodeTypes.DimensionGroup, true);
                if (m_alWindows.Count == 1)
                {
                    // StartX and Facing headers describe one AWindow, so they are built only when
                    // exactly one window is selected.
                    CreateSpecialGroups();
                }
                CreateQuestionGroups();
                CreateNewTreeNode("Report", NodeTypes.Report, true);
            }
            else if (m_gMullWindowGroupID != Guid.Empty)
            {
                CreateQuestionGroups();
                CreateNewTreeNode("Report", NodeTypes.Report, true);
            }
            // Headers are filled only after all of them exist, so that LoadQuestions can walk the
            // root nodes once and then remove the empty grille headers.
            LoadQuestions();

            // Expansion is restored before the selection. Selecting a node calls EnsureVisible,
            // which may expand its parents as well.
            RestoreTreeLocation(alExpandedNodes);
            RestoreTreeLocation(oSelectedNode, false);

            treeViewQuestions.EndUpdate();

            // When no old node could be matched in the new tree, SelectQuestion is still raised,
            // with null.
            if (treeViewQuestions.SelectedNode == null && SelectQuestion != null)
            {
                SelectQuestion(null);
            }
        }

        /// <summary>
        /// Resets all three selection fields but does not rebuild the tree, so the old nodes stay
        /// visible until the next RefreshData.
        /// </summary>
        public void ClearSelections()
        {
            m_gWindowSetID = Guid.Empty;
            m_gMullWindowGroupID = Guid.Empty;
            // SetSelectedWindows stores the caller's list itself rather than a copy, so Clear here
            // empties that same list object.
            m_alWindows.Clear();
        }

        /// <summary>
        /// Changes only the windowset and leaves the window or wrapping selection as it is. Passing
        /// false lets a caller set the windowset first and let a following SetSelectedWindows call
        /// do the single refresh.
        /// </summary>
        public void SetSelectedWindowset(Guid ID, bool bRefreshData)
        {
            m_gWindowSetID = ID;

            if (bRefreshData)
            {
                RefreshData();
            }
        }

        /// <summary>
        /// Keeps a reference to the caller's list rather than a copy, so later changes made by the
        /// caller show up on the next refresh. This call also leaves wrapping mode.
        /// </summary>
        public void SetSelectedWindows(List<Guid> alWindows)
        {
            m_alWindows = alWindows;
            m_gMullWindowGroupID = Guid.Empty;
            RefreshData();
        }

        /// <summary>
        /// Enters wrapping mode. The window list is emptied because CreateQuestionGroups and the
        /// grille loaders test the window count before they look at the mull window group ID.
        /// </summary>
        public void SetSelectedWrapping(Guid MullWindowGroupID)
        {
            m_gMullWindowGroupID = MullWindowGroupID;
            if (m_alWindows == null)
                m_alWindows = new List<Guid>();
            m_alWindows.Clear();
            RefreshData();
        }

        /// <summary>
        /// Overload for a root header that carries no model object.
        /// </summary>
        private TreeNode CreateNewTreeNode(string Name, NodeTypes type, bool Bold)
        {
            return CreateNewTreeNode(Name, type, null, Bold);
        }

        /// <summary>
        /// Adds the node straight to the tree's root collection, so this method creates top-level
        /// nodes only; child rows go through AddNewTreeNode. Bold headers also use Size - 2, which
        /// cancels the +2 applied in the constructor.
        /// </summary>
        private TreeNode CreateNewTreeNode(string Name, NodeTypes type, object tag, bool Bold)
        {
            TreeNode oNode = new TreeNode();
            if (Bold && treeViewQuestions.Font != null)
            {
                Font oFont = new Font(treeViewQuestions.Font.FontFamily, treeViewQuestions.Font.Size - 2, FontStyle.Bold);
                oNode.NodeFont = oFont;
            }
            oNode.Text = Name;
            oNode.Tag = new NodeData(type, tag);
            treeViewQuestions.Nodes.Add(oNode);

            return oNode;
        }

        /// <summary>
        /// Called only when exactly one window is selected. The StartX and Facing headers carry the
        /// AWindow so that LoadStartX and LoadFacing can read it later. Facing is shown only when
        /// the window allows it and its Facing is not NoAnswer.
        /// </summary>
        private void CreateSpecialGroups()
        {
            AWindow oAW = GetWindow(m_alWindows[0]);
            if (oAW != null)
            {
                if (oAW.ShowStartXInDec)
                {
                    CreateNewTreeNode("StartX", NodeTypes.StartXGroup, oAW, true);
                }

                if (oAW.ShowFacing && oAW.Facing != FacingTypes.NoAnswer)
                {
                    CreateNewTreeNode("Facing", NodeTypes.FacingGroup, oAW, true);
                }
            }
        }

        /// <summary>
        /// Chooses where question groups come from according to the mode. Several windows use the
        /// merged common groups from Interrogator2Q, one window uses its own QuestionGroups, and
        /// wrapping mode uses the WrappingDLL groups of the matching mull window group. The two
        /// grille headers are appended in every mode; LoadQuestions removes them later if they stay
        /// empty.
        /// </summary>
        private void CreateQuestionGroups()
        {
            QuestionGroupList questionGroups = null;
            if (m_alWindows.Count > 1)
            {
                WindowList oWL = GetWindows(m_alWindows);
                IInterrogator2Q interrogator2Q = new Interrogator2Q(m_oDECConfiguration.WindowGroup);
                // The merged list contains only the questions the selected windows have in common,
                // built from the window objects that GetWindows resolved.
                questionGroups = interrogator2Q.MakeCommonQuestions(oWL);
            }
            else if (m_alWindows.Count == 1)
            {
                AWindow oAW = GetWindow(m_alWindows[0]);
                if (oAW != null)
                {
                    questionGroups = oAW.QuestionGroups;
                }
            }
            else if (m_gMullWindowGroupID != Guid.Empty)
            {
                // Linear search by ID. If no mull window group matches, questionGroups stays null
                // and only the grille headers are added.
                foreach (AMullWindowGroup oAMWG in m_oDECConfiguration.WindowGroup.mullWindowGroups)
                {
                    if (oAMWG.ID == m_gMullWindowGroupID)
                    {
                        questionGroups = oAMWG.WrappingDLL.QuestionGroups;
                        break;
                    }
                }
            }
            if (questionGroups != null)
            {
                foreach (QuestionGroup oQG in questionGroups)
                {
                    // With several windows, HasVisibleQuestions is not consulted and every merged
                    // group is kept. A single window or a wrapping selection needs at least one
                    // visible question. In every mode, a group with no questions at all is
                    // skipped.
                    if (m_alWindows.Count > 1 || oQG.HasVisibleQuestions())
                    {
                        if (oQG.Questions.Count > 0)
                        {
                            TreeNode oTN = CreateNewTreeNode(oQG.Name, NodeTypes.QuestionGroup, oQG, true);
                            // The group's stop type chooses its icon: CWFIX gets image 1, WRFIX
                            // gets image 2, and every other stop type keeps the default image
                            // index.
                            StopTypeEnum eType = oQG.GetStopType();
                            if (StopTypeEnum.CWFIX == eType)
                            {
                                oTN.ImageIndex = 1;
                                oTN.SelectedImageIndex = 1;
                            }
                            else if (StopTypeEnum.WRFIX == eType)
                            {
                                oTN.ImageIndex = 2;
                                oTN.SelectedImageIndex = 2;
                            }
                        }
                    }
                }
            }
            // SetupSteps on the grille engine runs on every rebuild, before the grille headers
            // exist and before LoadGrilleAppData and LoadGrillePatternData read grille lists.
            m_oDECConfiguration.WindowGroup.GrilleEngine.SetupSteps();
            CreateNewTreeNode("Grille App", NodeTypes.GrilleAppGroup, true);
            CreateNewTreeNode("Grille Pattern", NodeTypes.GrillePatternGroup, true);
        }

        /// <summary>
        /// Fills each root node through LoadData and collects those reported as empty. The removals
        /// happen after the loop, so the collection is not changed while it is being enumerated.
        /// </summary>
        private void LoadQuestions()
        {
            List<TreeNode> noDataNodes = new List<TreeNode>();
            foreach (TreeNode oNode in treeViewQuestions.Nodes)
            {
                TreeNode oRtnVal = LoadData(oNode);
                if (oRtnVal != null)
                {
                    noDataNodes.Add(oRtnVal);
                }
            }

            foreach (TreeNode oTN in noDataNodes)
            {
                treeViewQuestions.Nodes.Remove(oTN);
            }
        }

        /// <summary>
        /// Dispatches on the header's NodeType. Only the grille headers can report themselves, by
        /// returning the node, when they end up with no children. Every other header returns null
        /// and stays in the tree even when empty, and Report never gets children.
        /// </summary>
        private TreeNode LoadData(TreeNode node)
        {
            TreeNode oRtnVal = null;
            NodeData oND = (NodeData)node.Tag;
            switch (oND.NodeType)
            {
                case NodeTypes.WSDimensionGroup:
                    if (m_gWindowSetID != Guid.Empty)
                    {
                        LoadWSDimensions(node);
                    }
                    break;
                case NodeTypes.DimensionGroup:
                    // Count is read here, so m_alWindows must already have been assigned by
                    // SetSelectedWindows or SetSelectedWrapping before any refresh.
                    if (m_alWindows.Count > 0)
                    {
                        AddWDimensions(node);
                    }
                    break;
                case NodeTypes.QuestionGroup:
                    LoadQuestionGroup((QuestionGroup)oND.Tag, node);
                    break;
                case NodeTypes.StartXGroup:
                    LoadStartX((AWindow)oND.Tag, node);
                    break;
                case NodeTypes.FacingGroup:
                    LoadFacing((AWindow)oND.Tag, node);
                    break;
                case NodeTypes.GrilleAppGroup:
                    oRtnVal = LoadGrilleAppData(node);
                    break;
                case NodeTypes.GrillePatternGroup:
                    oRtnVal = LoadGrillePatternData(node);
                    break;
                case NodeTypes.Report:
                default:
                    break;
            }
            return oRtnVal;
        }

        /// <summary>
        /// One child row showing the window's current Facing. Selecting it yields a WindowFacing
        /// payload.
        /// </summary>
        private void LoadFacing(AWindow aw, TreeNode Parent)
        {
            AddNewTreeNode(Parent, "Facing: " + aw.Facing.ToString(), NodeTypes.Facing, aw);
        }

        /// <summary>
        /// One child row showing the window's StartX. Selecting it yields a WindowStartX payload.
        /// </summary>
        private void LoadStartX(AWindow aw, TreeNode Parent)
        {
            AddNewTreeNode(Parent, "StartX: " + aw.StartX.ToString(), NodeTypes.StartX, aw);
        }

        /// <summary>
        /// Builds the common dimension list for the selected windows through Interrogator2D and
        /// adds one Dimension row for each visible entry. A single window goes through the same
        /// merge call.
        /// </summary>
        private void AddWDimensions(TreeNode parent)
        {
            WindowList oWL = GetWindows(m_alWindows);
            IInterrogator2D oInterrogator2DWrapper = new Interrogator2D(m_oDECConfiguration.WindowGroup);
            DimensionList oDL = oInterrogator2DWrapper.MakeCommonDimensions(oWL);

            foreach (Dimension oD in oDL)
            {
                if (oD.Visible)
                {
                    AddWDimension(oD, (m_alWindows.Count > 1), parent);
                }
            }
        }

        /// <summary>
        /// Only MultiChoiceNumeric and Number dimensions get a row; any other question type returns
        /// early. A null CurrentAnswer shows the mixed-answer label. For Number, a value of
        /// -666.666f shows the mixed label, -1 shows blank, and any other value is formatted.
        /// Example: a Value of 36 gives the DisplayName, then ": ", then ConvertForDisplay(36, oD).
        /// </summary>
        private void AddWDimension(Dimension oD, bool Common, TreeNode parent)
        {
            string sValue = string.Empty;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    sValue = m_oHelperFunctions.ConvertForDisplay(((oD.CurrentAnswer != null) ?
                            oD.CurrentAnswer.DisplayName : sMixedAnswerLabel), oD);
                    break;
                case QuestionTypes.Number:
                    if (oD.Value == -666.666f)
                    {
                        sValue = sMixedAnswerLabel;
                    }
                    else if (oD.Value == -1)
                    {
                        sValue = "";
                    }
                    else
                    {
                        sValue = m_oHelperFunctions.ConvertForDisplay(oD.Value, oD);
                    }
                    break;
                default:
                    return;
            }
            AddNewTreeNode(parent, oD.DisplayName + ": " + sValue, NodeTypes.Dimension, oD);
        }

        /// <summary>
        /// Child rows appear in this order: measurement type, dimensions with any tip-to-tip rows,
        /// facing, sizing, the StartX pair, then the StartY pair. AddTipToTip must run first
        /// because it may reset TipToTipType to NoTipToTip, which AddDimensions then reads. An ID
        /// that matches no windowset gives null, and every helper then adds nothing.
        /// </summary>
        private void LoadWSDimensions(TreeNode parent)
        {
            AWindowset oWS = GetWindowSet(m_gWindowSetID);
            AddTipToTip(oWS, parent);
            AddDimensions(oWS, parent);
            AddWindowSetFacing(oWS, parent);
            AddWindowSetKeepGrow(oWS, parent);
            AddWindowSetStartX(oWS, parent);
            AddWindowSetStartY(oWS, parent);
        }

        /// <summary>
        /// When the flag is set, two rows are added, the value and its override, both tagged with
        /// the windowset. They map to WSStartX and WSStartXOverRide when selected.
        /// </summary>
        private void AddWindowSetStartX(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null && oWS.ShowStartXInDec)
            {
                AddNewTreeNode(parent, "StartX: " + oWS.StartX.ToString(), NodeTypes.WSStartX, oWS);
                AddNewTreeNode(parent, "StartX Override: " + oWS.XOffSetOverRide.ToString(), NodeTypes.WSStartXOverRide, oWS);
            }
        }

        /// <summary>
        /// Same pattern as StartX, gated by ShowStartYInDec: a value row and an override row.
        /// </summary>
        private void AddWindowSetStartY(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null && oWS.ShowStartYInDec)
            {
                AddNewTreeNode(parent, "StartY: " + oWS.StartY.ToString(), NodeTypes.WSStartY, oWS);
                AddNewTreeNode(parent, "StartY Override: " + oWS.YOffSetOverRide.ToString(), NodeTypes.WSStartYOverRide, oWS);
            }
        }

        /// <summary>
        /// One row whose text names the current sizing choice: GrowAsNeeded when GrowSize is true,
        /// KeepSize otherwise. Selecting it yields a WSSizing payload.
        /// </summary>
        private void AddWindowSetKeepGrow(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null && oWS.KeepGrowVisible)
            {
                AddNewTreeNode(parent, oWS.GrowSize ? WeltaRia.BusinessLogic.Resources.Strings.GrowAsNeeded : WeltaRia.BusinessLogic.Resources.Strings.KeepSize, NodeTypes.WSSizing, oWS);
            }
        }

        /// <summary>
        /// Shown only when the windowset's Facing has an answer.
        /// </summary>
        private void AddWindowSetFacing(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null && oWS.Facing != FacingTypes.NoAnswer)
            {
                AddNewTreeNode(parent, "Facing: " + oWS.Facing.ToString(), NodeTypes.WSFacing, oWS);
            }
        }

        /// <summary>
        /// Adds a row for each visible windowset dimension, then appends generated tip-to-tip rows.
        /// Editable rows need a tip-to-tip type other than NoTipToTip, exactly one windowset,
        /// TipToTipVisible and no alignment with mulls. Read-only ManufacturerRO rows are added
        /// when the config asks to always show them, unless ManufacturerRO is already the active
        /// type, so that type is never listed twice.
        /// </summary>
        private void AddDimensions(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null)
            {
                // A new list is created on each pass, so a list already handed to the answer
                // control by an earlier selection keeps its old contents.
                m_alTipToTipDimensions = new List<Dimension>();
                foreach (Dimension oD in oWS.Dimensions)
                {
                    if (oD.Visible)
                    {
                        AddDimension(parent, oD, oWS);
                    }
                }

                if (oWS.TipToTipType != TipToTipTypes.NoTipToTip && m_oDECConfiguration.WindowGroup.WindowSets.Count == 1 && oWS.TipToTipVisible && !oWS.HasAlignedWithMulls())
                {
                    UpdateTipToTipDimensions(parent, oWS.TipToTipType, false, oWS);
                }
                if (oWS.TipToTipType != TipToTipTypes.ManufacturerRO && m_oDECConfiguration.AppConfig.AlwaysShowRODimensions)
                {
                    UpdateTipToTipDimensions(parent, TipToTipTypes.ManufacturerRO, true, oWS);
                }
            }
        }

        /// <summary>
        /// Clones each visible Number dimension of the windowset, clears the clone's answers and
        /// prefixes its name with the tip-to-tip type's name. The first mull window group's
        /// CommonDLL then fills the clones from the frame, so mullWindowGroups must hold at least
        /// one entry. Display-only clones are Locked and their cached ID is replaced with new
        /// Guid().
        /// </summary>
        private void UpdateTipToTipDimensions(TreeNode parent, TipToTipTypes TipToTipType, bool DisplayOnly, AWindowset oWS)
        {
            // This is based on the concept that we only aply windowset Tip-To-Tip to single WindowSet units
            DimensionList oTipToTipDimensions = new DimensionList();
            // Both names refer to the same list object.
            DimensionList dimensions = oTipToTipDimensions;
            foreach (Dimension oD in oWS.Dimensions)
            {
                if (oD.Visible && oD.QuestionType == QuestionTypes.Number)
                {
                    dimensions.Add(oD);
                }
            }
            DimensionList oDLWrap = new DimensionList();
            int index = 0;
            foreach (Dimension oD in dimensions)
            {
                Dimension oNewD = (Dimension)oD.Clone();
                // The index counts only the filtered dimensions. Example: the third visible Number
                // dimension has index 2 and receives the Guid first cached for 2, so its ID
                // survives each refresh.
                oNewD.DimensionID = GetMyDimensionID(index);
                oNewD.QuestionType = QuestionTypes.Number;
                oNewD.Answers.Clear();
                oNewD.DisplayName = m_oDECConfiguration.AppConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + oNewD.DisplayName;
                if (DisplayOnly)
                {
                    oNewD.DimensionID = new Guid();
                    oNewD.Locked = true;
                }
                oDLWrap.Add(oNewD);
                index += 1;
            }
            // The source list and the clone list are passed in the same order. Rows are added only
            // after this call has written values into the clones.
            m_oDECConfiguration.WindowGroup.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(dimensions, oDLWrap, TipToTipType, oWS);
            foreach (Dimension oD in oDLWrap)
            {
                AddTipToTipDimension(parent, oD, oWS, DisplayOnly);
            }
        }

        /// <summary>
        /// Formats like AddDimension, with two differences: a null answer shows blank instead of
        /// the mixed label, and question types without a case still get a row, with an empty value.
        /// DisplayOnly chooses TipToTipDimensionDisplay, which on selection is reported without the
        /// tip-to-tip list.
        /// </summary>
        private void AddTipToTipDimension(TreeNode parent, Dimension oD, AWindowset oWS, bool DisplayOnly)
        {
            string sValue = string.Empty;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    sValue = m_oHelperFunctions.ConvertForDisplay((oD.CurrentAnswer != null ?
                        oD.CurrentAnswer.DisplayName : ""), oD);
                    break;
                case QuestionTypes.Number:
                    if (oD.Value == -1)
                    {
                        sValue = String.Empty;
                    }
                    else
                    {
                        sValue = m_oHelperFunctions.ConvertForDisplay(oD.Value, oD);
                    }

                    break;
            }
            if (DisplayOnly)
            {
                AddNewTreeNode(parent, oD.DisplayName + ": " + sValue, NodeTypes.TipToTipDimensionDisplay, oD);
                return;
            }
            AddNewTreeNode(parent, oD.DisplayName + ": " + sValue, NodeTypes.TipToTipDimension, oD);
        }

        /// <summary>
        /// Returns the Guid cached for this position, or creates, stores and returns a new one the
        /// first time a position is seen. Keys are index.GetHashCode(), which for an int is the int
        /// itself. Editable and read-only passes use the same positions and therefore read the same
        /// entries.
        /// </summary>
        private Guid GetMyDimensionID(int index)
        {
            Guid myID = Guid.Empty;
            if (alTipToTipDimensionIDs.ContainsKey(index.GetHashCode()))
            {
                myID = (Guid)alTipToTipDimensionIDs[index.GetHashCode()];
            }
            else
            {
                myID = Guid.NewGuid();
                alTipToTipDimensionIDs.Add(index.GetHashCode(), myID);
            }
            return myID;
        }

        /// <summary>
        /// Adds a WSDimension row and records the dimension in m_alTipToTipDimensions, including
        /// types that show an empty value. A Number value is turned into text first and passed to
        /// the string overload of ConvertForDisplay; -1 shows blank.
        /// </summary>
        private void AddDimension(TreeNode parent, Dimension oD, AWindowset oWS)
        {
            string sValue = string.Empty;
            switch (oD.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    sValue = m_oHelperFunctions.ConvertForDisplay((oD.CurrentAnswer != null ?
                        oD.CurrentAnswer.DisplayName : ""), oD);
                    break;
                case QuestionTypes.Number:
                    sValue = oD.Value.ToString();
                    if (oD.Value == -1)
                    {
                        sValue = "";
                    }
                    else
                    {
                        sValue = m_oHelperFunctions.ConvertForDisplay(sValue, oD);
                    }
                    break;
            }
            m_alTipToTipDimensions.Add(oD);
            AddNewTreeNode(parent, oD.DisplayName + ": " + sValue, NodeTypes.WSDimension, oD);
        }

        /// <summary>
        /// Adds the Measurement Type row under the same conditions as the editable tip-to-tip rows,
        /// plus the AppConfig.TipToTip switch. When a real windowset fails these conditions,
        /// NoTipToTip is written back into the model. That changes the windowset while the tree is
        /// built and stops AddDimensions from adding editable tip-to-tip rows.
        /// </summary>
        private void AddTipToTip(AWindowset oWS, TreeNode parent)
        {
            if (oWS != null && m_oDECConfiguration.AppConfig.TipToTip && m_oDECConfiguration.WindowGroup.WindowSets.Count == 1 && oWS.TipToTipVisible && !oWS.HasAlignedWithMulls())
            {
                string sValue = m_oDECConfiguration.AppConfig.TipToTipTypesWrapper.GetName(oWS.TipToTipType);
                TreeNode oTip = new TreeNode("Measurement Type: " + sValue);
                oTip.Tag = new NodeData(NodeTypes.TipToTip, oWS);
                parent.Nodes.Add(oTip);
            }
            else
            {
                if (oWS != null)
                {
                    oWS.TipToTipType = TipToTipTypes.NoTipToTip;
                }
            }
        }

        /// <summary>
        /// Several windows use the merged pattern list and the common current pattern; one window
        /// uses its own lists. Nothing is added unless at least one pattern is visible. Returning
        /// the header when it has no children makes LoadQuestions remove it, and with no windows
        /// selected, as in wrapping mode, this always happens.
        /// </summary>
        private TreeNode LoadGrillePatternData(TreeNode parent)
        {
            string sValue = string.Empty;
            IInterrogator2Q oInterrogator2QWrapper = new Interrogator2Q(m_oDECConfiguration.WindowGroup);
            GrillePatternList oGPL = null;
            AGrillePattern oAGP = null;
            if (m_alWindows.Count > 1)
            {
                oGPL = oInterrogator2QWrapper.MakeCommonGrillePatterns(GetWindows(m_alWindows));
                // Null here means the selected windows disagree, and the row then shows the
                // mixed-answer label.
                oAGP = GetCurrentCommonGrillePattern();
            }
            else if (m_alWindows.Count == 1)
            {
                AWindow oAW = GetWindow(m_alWindows[0]);
                if (oAW != null)
                {
                    oGPL = oAW.AllGrillePatterns;
                    oAGP = oAW.Grillepattern;
                }
            }
            if (oGPL != null && oGPL.VisibleCount > 0)
            {
                if (oAGP != null)
                {
                    sValue = oAGP.DisplayName;
                }
                else
                {
                    sValue = sMixedAnswerLabel;
                }
                AddNewTreeNode(parent, "Grille Pattern: " + sValue, NodeTypes.GrillePattern, new GrillePatternData(oGPL, oAGP));
                // Pattern and glass questions are listed only for a single window, so the Common
                // argument below is false. The window's own pattern questions come first, then the
                // questions of each glass entry in order.
                if (m_alWindows.Count == 1)
                {
                    AWindow oAW = GetWindow(m_alWindows[0]);
                    if (oAW != null && oAW.Grillepattern != null)
                    {
                        foreach (Question oQ in oAW.Grillepattern.Questions)
                        {
                            AddQuestion(oQ, (m_alWindows.Count > 1), parent, NodeTypes.GrillePatternQuestion);
                        }
                        foreach (Glass er in oAW.glass)
                        {
                            foreach (Question oQ in er.Questions)
                            {
                                AddQuestion(oQ, (m_alWindows.Count > 1), parent, NodeTypes.GrillePatternQuestion);
                            }
                        }
                    }

                }
            }
            if (parent.Nodes.Count == 0)
            {
                return parent;
            }
            return null;
        }

        /// <summary>
        /// Mirrors LoadGrillePatternData for grille apps, with one difference: app questions are
        /// also merged across several windows through MakeCommonGrilleAppQuestions. An empty header
        /// is returned so that LoadQuestions removes it.
        /// </summary>
        private TreeNode LoadGrilleAppData(TreeNode parent)
        {
            string sValue = string.Empty;
            IInterrogator2Q oInterrogator2QWrapper = new Interrogator2Q(m_oDECConfiguration.WindowGroup);
            GrilleAppList oGAL = null;
            AGrilleApp oAGA = null;
            if (m_alWindows.Count > 1)
            {
                oGAL = oInterrogator2QWrapper.MakeCommonGrilleApps(GetWindows(m_alWindows));
                oAGA = GetCurrentCommonGrilleApp();
            }
            else if (m_alWindows.Count == 1)
            {
                AWindow oAW = GetWindow(m_alWindows[0]);
                if (oAW != null)
                {
                    oGAL = oAW.AllGrilleApps;
                    oAGA = oAW.Grilleapp;
                }
            }
            if (oGAL != null && oGAL.VisibleCount > 0)
            {
                if (oAGA != null)
                {
                    sValue = oAGA.DisplayName;
                }
                else
                {
                    sValue = sMixedAnswerLabel;
                }
                AddNewTreeNode(parent, "Grille Type: " + sValue, NodeTypes.GrilleApp, new GrilleAppData(oGAL, oAGA));

                QuestionList oQL = null;
                if (m_alWindows.Count > 1)
                {
                    oQL = oInterrogator2QWrapper.MakeCommonGrilleAppQuestions(GetWindows(m_alWindows));
                }
                else if (m_alWindows.Count == 1)
                {
                    AWindow oAW = GetWindow(m_alWindows[0]);
                    if (oAW != null && oAW.Grilleapp != null)
                    {
                        oQL = oAW.Grilleapp.Questions;
                    }
                }
                if (oQL != null)
                {
                    foreach (Question oQ in oQL)
                    {
                        AddQuestion(oQ, (m_alWindows.Count > 1), parent, NodeTypes.GrilleAppQuestion);
                    }
                }
            }

            if (parent.Nodes.Count == 0)
            {
                return parent;
            }
            return null;
        }

        /// <summary>
        /// Child-row counterpart of CreateNewTreeNode. It uses the regular style at Size - 2 and
        /// adds the row under parent rather than at the root.
        /// </summary>
        private void AddNewTreeNode(TreeNode parent, string Text, NodeTypes type, object tag)
        {
            TreeNode oNode = new TreeNode();
            Font oFont = new Font(treeViewQuestions.Font.FontFamily, treeViewQuestions.Font.Size - 2, FontStyle.Regular);
            oNode.NodeFont = oFont;
            oNode.Text = Text;
            oNode.Tag = new NodeData(type, tag);
            parent.Nodes.Add(oNode);
        }

        /// <summary>
        /// Returns the shared pattern only when every StandardRough window has one and all of them
        /// have the same GPI. A missing pattern or a different GPI returns null; windows of other
        /// sub-unit types are ignored, and if none is StandardRough the result is null. Example:
        /// GPIs 4, 4 and 7 return null at the third window.
        /// </summary>
        private AGrillePattern GetCurrentCommonGrillePattern()
        {
            AGrillePattern oRtnVal = null;
            WindowList oWL = GetWindows(m_alWindows);
            foreach (AWindow oAW in oWL)
            {
                if (oAW.SubUnitType == SubUnitTypes.StandardRough)
                {
                    if (oAW.Grillepattern != null)
                    {
                        if (oRtnVal == null)
                        {
                            oRtnVal = oAW.Grillepattern;
                        }
                        if (oRtnVal.GPI != oAW.Grillepattern.GPI)
                        {
                            oRtnVal = null;
                            break;
                        }
                    }
                    else
                    {
                        oRtnVal = null;
                        break;
                    }
                }
            }
            return oRtnVal;
        }

        /// <summary>
        /// Same rule as GetCurrentCommonGrillePattern, comparing GAI across StandardRough windows.
        /// A null result makes the Grille Type row show the mixed-answer label.
        /// </summary>
        private AGrilleApp GetCurrentCommonGrilleApp()
        {
            AGrilleApp oRtnVal = null;
            WindowList oWL = GetWindows(m_alWindows);
            foreach (AWindow oAW in oWL)
            {
                if (oAW.SubUnitType == SubUnitTypes.StandardRough)
                {
                    if (oAW.Grilleapp != null)
                    {
                        if (oRtnVal == null)
                        {
                            oRtnVal = oAW.Grilleapp;
                        }
                        if (oRtnVal.GAI != oAW.Grilleapp.GAI)
                        {
                            oRtnVal = null;
                            break;
                        }
                    }
                    else
                    {
                        oRtnVal = null;
                        break;
                    }
                }
            }
            return oRtnVal;
        }

        /// <summary>
        /// AddQuestion applies the visibility filters, so a group header can end up with fewer rows
        /// than the group has questions.
        /// </summary>
        private void LoadQuestionGroup(QuestionGroup qg, TreeNode parent)
        {
            foreach (Question oQ in qg.Questions)
            {
                AddQuestion(oQ, (m_alWindows.Count > 1), parent, NodeTypes.Question);
            }
        }

        /// <summary>
        /// Adds a row only for ShowInDEC questions that are visible, or for any ShowInDEC question
        /// when several windows are selected. For merged questions, a null answer or the number
        /// -666.666f shows AnswersDiffer; for a single window, a null answer shows blank. A Number
        /// of -1 shows blank. String questions show CurrentStringValue unchanged, and any other
        /// type gets no row.
        /// </summary>
        private void AddQuestion(Question oQ, bool Common, TreeNode Parent, NodeTypes type)
        {
            if (oQ.ShowInDEC)
            {
                if (oQ.Visible || m_alWindows.Count > 1)
                {
                    string sValue;
                    switch (oQ.QuestionType)
                    {
                        case QuestionTypes.MultiChoiceNumeric:
                            if (oQ.CurrentAnswer == null)
                            {
                                if (Common)
                                {
                                    sValue = PropControlResources.Strings.AnswersDiffer;
                                }
                                else
                                {
                                    sValue = "";
                                }
                            }
                            else
                            {
                                sValue = m_oHelperFunctions.ConvertForDisplay(oQ.CurrentAnswer.DisplayName, oQ);
                            }
                            break;
                        case QuestionTypes.Number:
                            if (Common && oQ.CurrentFloatValue == -666.666f)
                            {
                                sValue = PropControlResources.Strings.AnswersDiffer;
                            }
                            else if (oQ.CurrentFloatValue == -1)
                            {
                                sValue = "";
                            }
                            else
                            {
                                sValue = m_oHelperFunctions.ConvertForDisplay(oQ.CurrentFloatValue, oQ);
                            }
                            break;
                        case QuestionTypes.YesNo:
                            if (oQ.CurrentAnswer == null)
                            {
                                if (Common)
                                {
                                    sValue = PropControlResources.Strings.AnswersDiffer;
                                }
                                else
                                {
                                    sValue = "";
                                }
                            }
                            else
                            {
                                sValue = oQ.CurrentAnswer.DisplayName;
                            }
                            break;
                        case QuestionTypes.String:
                            sValue = oQ.CurrentStringValue;
                            break;
                        default:
                            return;
                    }
                    AddNewTreeNode(Parent, oQ.DisplayName + ": " + sValue, type, oQ);
                }
            }
        }

        /// <summary>
        /// Expands the new counterparts of the recorded nodes in GetExpandedNodes order, which puts
        /// parents before their children.
        /// </summary>
        private void RestoreTreeLocation(List<TreeNode> nodes)
        {
            foreach (TreeNode tn in nodes)
            {
                RestoreTreeLocation(tn, true);
            }
        }

        /// <summary>
        /// node comes from the discarded tree. It is matched to a new node by type and by
        /// DimensionID, QuestionID or group ID, and headers are matched by NodeType alone. With
        /// ExpandOnly the match is expanded; otherwise it is scrolled into view and selected, which
        /// raises AfterSelect. Searches look at most one level below the roots, and Report is never
        /// restored.
        /// </summary>
        private void RestoreTreeLocation(TreeNode node, bool ExpandOnly)
        {
            if (node != null && node.Tag != null)
            {
                NodeData oND = (NodeData)node.Tag;
                switch (oND.NodeType)
                {
                    case NodeTypes.Report:
                        break;
                    case NodeTypes.Dimension:
                    case NodeTypes.WSDimension:
                        Dimension oD = (Dimension)oND.Tag;
                        // Both dimension headers are searched, and a row of either dimension type
                        // with the same DimensionID counts as a match.
                        foreach (TreeNode tnNext in treeViewQuestions.Nodes)
                        {
                            if (tnNext.Tag != null)
                            {
                                NodeData oNDNext = (NodeData)tnNext.Tag;
                                if (oNDNext.NodeType == NodeTypes.DimensionGroup || oNDNext.NodeType == NodeTypes.WSDimensionGroup)
                                {
                                    foreach (TreeNode tn in tnNext.Nodes)
                                    {
                                        NodeData oDatum = (NodeData)tn.Tag;
                                        if (oDatum.NodeType == NodeTypes.WSDimension || oDatum.NodeType == NodeTypes.Dimension)
                                        {
                                            if (((Dimension)oDatum.Tag).DimensionID == oD.DimensionID)
                                            {
                                                if (ExpandOnly)
                                                {
                                                    tn.Expand();
                                                }
                                                else
                                                {
                                                    tn.EnsureVisible();
                                                    treeViewQuestions.SelectedNode = tn;
                                                }
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    case NodeTypes.Question:
                        Question oQ = (Question)oND.Tag;
                        foreach (TreeNode tnQG in treeViewQuestions.Nodes)
                        {
                            if (tnQG.Tag != null)
                            {
                                NodeData oDataQG = (NodeData)tnQG.Tag;
                                if (oDataQG.NodeType == NodeTypes.QuestionGroup)
                                {
                                    // HasQuestion limits the search to the group that owns the
                                    // question. The search stops after the first owning group,
                                    // even when the row was filtered out there.
                                    if (((QuestionGroup)oDataQG.Tag).HasQuestion(oQ.QuestionID))
                                    {
                                        foreach (TreeNode tn in tnQG.Nodes)
                                        {
                                            if (((Question)((NodeData)tn.Tag).Tag).QuestionID == oQ.QuestionID)
                                            {
                                                if (ExpandOnly)
                                                {
                                                    tn.Expand();
                                                }
                                                else
                                                {
                                                    tn.EnsureVisible();
                                                    treeViewQuestions.SelectedNode = tn;
                                                }
                                                break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                        break;
                    case NodeTypes.GrilleAppQuestion:
                    case NodeTypes.GrillePatternQuestion:
                        Question oGQ = (Question)oND.Tag;
                        // Question IDs are looked up under both grille headers, since pattern and
                        // app questions share this case.
                        foreach (TreeNode tnParent in treeViewQuestions.Nodes)
                        {
                            if (tnParent.Tag != null)
                            {
                                NodeData oNDParent = (NodeData)tnParent.Tag;
                                if (oNDParent.NodeType == NodeTypes.GrillePatternGroup || oNDParent.NodeType == NodeTypes.GrilleAppGroup)
                                {
                                    foreach (TreeNode tn in tnParent.Nodes)
                                    {
                                        NodeData oDatum = (NodeData)tn.Tag;
                                        if (oDatum.NodeType == NodeTypes.GrilleAppQuestion || oDatum.NodeType == NodeTypes.GrillePatternQuestion)
                                        {
                                            if (((Question)oDatum.Tag).QuestionID == oGQ.QuestionID)
                                            {
                                                if (ExpandOnly)
                                                {
                                                    tn.Expand();
                                                }
                                                else
                                                {
                                                    tn.EnsureVisible();
                                                    treeViewQuestions.SelectedNode = tn;
                                                }
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    // The GrilleApp row is matched by type alone under the Grille App header.
                    case NodeTypes.GrilleApp:
                        GrilleAppData oGAD = (GrilleAppData)oND.Tag;
                        foreach (TreeNode tnParent in treeViewQuestions.Nodes)
                        {
                            if (tnParent.Tag != null)
                            {
                                NodeData oNDParent = (NodeData)tnParent.Tag;
                                if (oNDParent.NodeType == NodeTypes.GrilleAppGroup)
                                {
                                    foreach (TreeNode tn in tnParent.Nodes)
                                    {
                                        NodeData oDatum = (NodeData)tn.Tag;
                                        if (oDatum.NodeType == NodeTypes.GrilleApp)
                                        {
                                            if (ExpandOnly)
                                            {
                                                tn.Expand();
                                            }
                                            else
                                            {
                                                tn.EnsureVisible();
                                                treeViewQuestions.SelectedNode = tn;
                                            }
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    case NodeTypes.GrillePattern:
                        // The GrillePattern row is matched by type alone under the Grille Pattern
                        // header.
                        GrillePatternData oGPD = (GrillePatternData)oND.Tag;
                        foreach (TreeNode tnParent in treeViewQuestions.Nodes)
                        {
                            if (tnParent.Tag != null)
                            {
                                NodeData oNDParent = (NodeData)tnParent.Tag;
                                if (oNDParent.NodeType == NodeTypes.GrillePatternGroup)
                                {
                                    foreach (TreeNode tn in tnParent.Nodes)
                                    {
                                        NodeData oDatum = (NodeData)tn.Tag;
                                        if (oDatum.NodeType == NodeTypes.GrillePattern)
                                        {
                                            if (ExpandOnly)
                                            {
                                                tn.Expand();
                                            }
                                            else
                                            {
                                                tn.EnsureVisible();
                                                treeViewQuestions.SelectedNode = tn;
                                            }
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    // Group headers are matched by ID, so a group that moved to another position
                    // is still reopened.
                    case NodeTypes.QuestionGroup:
                        QuestionGroup oQG = (QuestionGroup)oND.Tag;
                        foreach (TreeNode tn in treeViewQuestions.Nodes)
                        {
                            if (tn.Tag != null)
                            {
                                NodeData oDataQG = (NodeData)tn.Tag;
                                if (oDataQG.NodeType == NodeTypes.QuestionGroup)
                                {
                                    QuestionGroup oQGTest = (QuestionGroup)oDataQG.Tag;
                                    if (oQGTest.ID == oQG.ID)
                                    {
                                        if (ExpandOnly)
                                        {
                                            tn.Expand();
                                        }
                                        else
                                        {
                                            tn.EnsureVisible();
                                            treeViewQuestions.SelectedNode = tn;
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                        break;
                    // The remaining headers, such as WS Dimensions, Dimensions, StartX, Facing and
                    // the grille headers, are matched by NodeType among the roots. Child types
                    // without a case here, such as tip-to-tip or windowset StartX rows, find no
                    // root of their type and are not restored.
                    default:
                        foreach (TreeNode tn in treeViewQuestions.Nodes)
                        {
                            if (tn.Tag != null)
                            {
                                NodeData oDatum = (NodeData)tn.Tag;
                                if (oDatum.NodeType == oND.NodeType)
                                {
                                    if (ExpandOnly)
                                    {
                                        tn.Expand();
                                    }
                                    else
                                    {
                                        tn.EnsureVisible();
                                        treeViewQuestions.SelectedNode = tn;
                                    }
                                    break;
                                }
                            }
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Depth-first list of expanded nodes. Children of a collapsed node are not visited, so
        /// their expanded state is not recorded.
        /// </summary>
        private List<TreeNode> GetExpandedNodes()
        {
            List<TreeNode> rtnVal = new List<TreeNode>();
            foreach (TreeNode oNode in treeViewQuestions.Nodes)
            {
                if (oNode.IsExpanded)
                {
                    rtnVal.Add(oNode);
                    rtnVal.AddRange(GetExpandedNodes(oNode));
                }
            }

            return rtnVal;
        }

        private List<TreeNode> GetExpandedNodes(TreeNode parent)
        {
            List<TreeNode> rtnVal = new List<TreeNode>();
            foreach (TreeNode oNode in parent.Nodes)
            {
                if (oNode.IsExpanded)
                {
                    rtnVal.Add(oNode);
                    rtnVal.AddRange(GetExpandedNodes(oNode));
                }
            }
            return rtnVal;
        }

        /// <summary>
        /// Linear search that returns null when no windowset has the ID; the LoadWSDimensions
        /// helpers add nothing for null.
        /// </summary>
        private AWindowset GetWindowSet(Guid ID)
        {
            AWindowset oRtnVal = null;
            foreach (AWindowset oAWS in m_oDECConfiguration.WindowGroup.WindowSets)
            {
                if (oAWS.ID == ID)
                {
                    oRtnVal = oAWS;
                    break;
                }
            }
            return oRtnVal;
        }

        /// <summary>
        /// The windowset returned through the out parameter is discarded.
        /// </summary>
        private AWindow GetWindow(Guid ID)
        {
            AWindowset oAWS = null;
            return m_oDECConfiguration.WindowGroup.FindWindowByID(ID, out oAWS);
        }

        /// <summary>
        /// Resolves each ID against the top-level windows of every windowset and, through the
        /// recursive overload, their sub-units. Duplicates are skipped and IDs that match nothing
        /// are dropped, so the result can be shorter than the input. Results follow the order of
        /// the input IDs.
        /// </summary>
        private WindowList GetWindows(List<Guid> Windows)
        {
            WindowList oWLFinal = new WindowList();
            foreach (Guid gID in Windows)
            {
                bool bFound = false;
                foreach (AWindowset oWS in m_oDECConfiguration.WindowGroup.WindowSets)
                {
                    foreach (AWindow oW in oWS.Windows)
                    {
                        if (oW.ID == gID)
                        {
                            if (!oWLFinal.Contains(oW))
                            {
                                oWLFinal.Add(oW);
                            }
                            bFound = true;
                            break;
                        }
                        //now check subunits
                        WindowList localList = GetWindows(gID, oW);
                        if (localList.Count > 0)
                        {

                            foreach (AWindow win in localList)
                            {
                                if (!oWLFinal.Contains(win))
                                {
                                    oWLFinal.Add(win);
                                }
                            }
                            bFound = true;
                            break;
                        }
                    }
                    if (bFound)
                    {
                        break;
                    }
                }
            }
            return oWLFinal;
        }

        /// <summary>
        /// Depth-first search of w's sub-units for ID. It returns a list holding the first matching
        /// window, or an empty list.
        /// </summary>
        private WindowList GetWindows(Guid ID, AWindow w)
        {
            WindowList oWLFinal = new WindowList();
            foreach (AWindow oAW in w.SubUnits)
            {
                if (oAW.ID == ID)
                {
                    oWLFinal.Add(oAW);
                    break;
                }
                WindowList oWLFound = GetWindows(ID, oAW);
                if (oWLFound.Count > 0)
                {
                    foreach (AWindow win in oWLFound)
                    {
                        if (!oWLFinal.Contains(win))
                        {
                            oWLFinal.Add(win);
                        }
                    }
                    break;
                }
            }
            return oWLFinal;
        }

        /// <summary>
        /// Turns the selected node into a payload and raises the matching event. Window-level rows
        /// carry m_alWindows, and windowset rows carry m_gWindowSetID. A Question row reads its
        /// group from its parent's tag, so Question nodes must stay direct children of a
        /// QuestionGroup header.
        /// </summary>
        private void treeViewQuestions_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (treeViewQuestions.SelectedNode != null)
            {
                if (treeViewQuestions.SelectedNode.Tag != null)
                {
                    NodeData oND = (NodeData)treeViewQuestions.SelectedNode.Tag;
                    switch (oND.NodeType)
                    {
                        case NodeTypes.Report:
                            break;
                        case NodeTypes.WSDimension:
                        case NodeTypes.TipToTipDimension:
                        case NodeTypes.TipToTipDimensionDisplay:
                            // All three row kinds from the WS Dimensions header go through the
                            // three-argument overload, which sets Type per row kind.
                            if (SelectDimension != null)
                            {
                                SelectDimension(CreateDimensionData((Dimension)oND.Tag, GetWindowSet(m_gWindowSetID), oND.NodeType));
                            }
                            break;
                        case NodeTypes.Dimension:
                            if (SelectDimension != null)
                            {
                                SelectDimension(CreateDimensionData((Dimension)oND.Tag, m_alWindows));
                            }
                            break;
                        case NodeTypes.WSFacing:
                        case NodeTypes.WSSizing:
                        case NodeTypes.WSStartX:
                        case NodeTypes.WSStartXOverRide:
                        case NodeTypes.WSStartY:
                        case NodeTypes.WSStartYOverRide:
                            if (SelectQuestion != null)
                            {
                                // Windowset rows pass the window list too, together with the
                                // current windowset ID.
                                SelectQuestion(CreateSpecialQuestionData(m_alWindows, oND.NodeType, m_gWindowSetID));
                            }
                            break;
                        case NodeTypes.Question:
                            if (SelectQuestion != null)
                            {
                                SelectQuestion(CreateQuestionData((Question)oND.Tag, (QuestionGroup)((NodeData)treeViewQuestions.SelectedNode.Parent.Tag).Tag, m_alWindows));
                            }
                            break;
                        case NodeTypes.GrilleAppQuestion:
                        case NodeTypes.GrillePatternQuestion:
                            if (SelectQuestion != null)
                            {
                                SelectQuestion(CreateQuestionData((Question)oND.Tag, m_alWindows, oND.NodeType));
                            }
                            break;
                        case NodeTypes.StartX:
                        case NodeTypes.Facing:
                            if (SelectQuestion != null)
                            {
                                SelectQuestion(CreateSpecialQuestionData(m_alWindows, oND.NodeType));
                            }
                            break;
                        case NodeTypes.GrilleApp:
                            if (SelectQuestion != null)
                            {
                                // Passes the list and choice captured when the row was built, not
                                // values read again from the model.
                                SelectQuestion(CreateGrilleAppData(m_alWindows, (GrilleAppData)((NodeData)treeViewQuestions.SelectedNode.Tag).Tag));
                            }
                            break;
                        case NodeTypes.GrillePattern:
                            if (SelectQuestion != null)
                            {
                                SelectQuestion(CreateGrillePatternData(m_alWindows, (GrillePatternData)((NodeData)treeViewQuestions.SelectedNode.Tag).Tag));
                            }
                            break;
                        // Headers, the Measurement Type row and other rows without a case raise
                        // SelectQuestion with null.
                        default:
                            if (SelectQuestion != null)
                            {
                                SelectQuestion(null);
                            }
                            break;
                    }
                }
            }
            else
            {
                if (SelectQuestion != null)
                {
                    SelectQuestion(null);
                }
            }
        }

        /// <summary>
        /// Copies the row's snapshot into the payload. SelectedGrillePattern is null when the
        /// windows differ.
        /// </summary>
        private AnswerControlGrillePattern CreateGrillePatternData(List<Guid> Windows, GrillePatternData data)
        {
            AnswerControlGrillePattern oRtnVal = new AnswerControlGrillePattern();
            oRtnVal.Type = AnswerControlDataTypes.GrillePattern;
            oRtnVal.Windows = Windows;
            oRtnVal.GrillePatterns = data.GrillePatterns;
            oRtnVal.SelectedGrillePattern = data.SelectedGrillePattern;

            return oRtnVal;
        }

        /// <summary>
        /// Copies the row's snapshot into the payload. SelectedGrilleApp is null when the windows
        /// differ.
        /// </summary>
        private AnswerControlGrilleApp CreateGrilleAppData(List<Guid> Windows, GrilleAppData data)
        {
            AnswerControlGrilleApp oRtnVal = new AnswerControlGrilleApp();
            oRtnVal.Type = AnswerControlDataTypes.GrilleApp;
            oRtnVal.Windows = Windows;
            oRtnVal.GrilleApps = data.GrilleApps;
            oRtnVal.SelectedGrilleApp = data.SelectedGrilleApp;

            return oRtnVal;
        }

        /// <summary>
        /// Only StartX and Facing set a Type; any other node type leaves AnswerControlData's
        /// default Type.
        /// </summary>
        private AnswerControlData CreateSpecialQuestionData(List<Guid> Windows, NodeTypes type)
        {
            AnswerControlData oRtnVal = new AnswerControlData();
            switch (type)
            {
                case NodeTypes.StartX:
                    oRtnVal.Type = AnswerControlDataTypes.WindowStartX;
                    break;
                case NodeTypes.Facing:
                    oRtnVal.Type = AnswerControlDataTypes.WindowFacing;
                    break;
                default:
                    break;
            }
            oRtnVal.Windows = Windows;

            return oRtnVal;
        }

        /// <summary>
        /// Maps the six windowset row kinds to their payload types. Any other kind leaves the
        /// default Type but still carries the windowset ID and the window list.
        /// </summary>
        private AnswerControlData CreateSpecialQuestionData(List<Guid> Windows, NodeTypes type, Guid WindowSetID)
        {
            AnswerControlData oRtnVal = new AnswerControlData();
            switch (type)
            {
                case NodeTypes.WSFacing:
                    oRtnVal.Type = AnswerControlDataTypes.WSFacing;
                    break;
                case NodeTypes.WSSizing:
                    oRtnVal.Type = AnswerControlDataTypes.WSSizing;
                    break;
                case NodeTypes.WSStartX:
                    oRtnVal.Type = AnswerControlDataTypes.WSStartX;
                    break;
                case NodeTypes.WSStartY:
                    oRtnVal.Type = AnswerControlDataTypes.WSStartY;
                    break;
                case NodeTypes.WSStartXOverRide:
                    oRtnVal.Type = AnswerControlDataTypes.WSStartXOverRide;
                    break;
                case NodeTypes.WSStartYOverRide:
                    oRtnVal.Type = AnswerControlDataTypes.WSStartYOverRide;
                    break;
                default:
                    break;
            }
            oRtnVal.WindowSetID = WindowSetID;
            oRtnVal.Windows = Windows;

            return oRtnVal;
        }

        /// <summary>
        /// Payload for a window dimension. It carries the window list but no windowset ID.
        /// </summary>
        private AnswerControlData CreateDimensionData(Dimension dimension, List<Guid> windows)
        {
            AnswerControlData oRtnVal = new AnswerControlData();
            oRtnVal.Type = AnswerControlDataTypes.WindowDimension;
            oRtnVal.SelectedDimension = dimension;
            oRtnVal.Windows = windows;

            return oRtnVal;
        }

        /// <summary>
        /// TipToTipDimension also gets m_alTipToTipDimensions from the latest AddDimensions pass.
        /// Display-only rows and plain WSDimension rows get no tip-to-tip list.
        /// </summary>
        private AnswerControlData CreateDimensionData(Dimension dimension, AWindowset ws, NodeTypes type)
        {
            AnswerControlData oRtnVal = new AnswerControlData();
            switch (type)
            {
                case NodeTypes.WSDimension:
                    oRtnVal.Type = AnswerControlDataTypes.WSDimension;
                    break;
                case NodeTypes.TipToTipDimension:
                    oRtnVal.Type = AnswerControlDataTypes.TipToTipDimension;
                    oRtnVal.TipToTipDimensions = m_alTipToTipDimensions;
                    break;
                case NodeTypes.TipToTipDimensionDisplay:
                    oRtnVal.Type = AnswerControlDataTypes.TipToTipDimensionDisplay;
                    break;
            }
            oRtnVal.SelectedDimension = dimension;
            oRtnVal.WindowSetID = m_gWindowSetID;

            return oRtnVal;
        }

        /// <summary>
        /// Accepts only the two grille question kinds. Any other NodeTypes value throws an
        /// Exception naming the type.
        /// </summary>
        private AnswerControlData CreateQuestionData(Question question, List<Guid> Windows, NodeTypes type)
        {
            AnswerControlData oRtnVal = new AnswerControlData();

            oRtnVal.SelectedQuestion = question;
            if (type == NodeTypes.GrillePatternQuestion)
            {
                oRtnVal.Type = AnswerControlDataTypes.GrillePatternQuestion;
            }
            else if (type == NodeTypes.GrilleAppQuestion)
            {
                oRtnVal.Type = AnswerControlDataTypes.GrilleAppQuestion;
            }
            else
            {
                throw new Exception("unhandled type " + type.ToString());
            }

            oRtnVal.Windows = Windows;

            return oRtnVal;
        }

        /// <summary>
        /// In wrapping mode, when a mull window group ID is set, the result is an
        /// AnswerControlWrapQuestion with type WrappingQuestion and that group ID. Otherwise it is
        /// a plain WindowQuestion.
        /// </summary>
        private AnswerControlData CreateQuestionData(Question question, QuestionGroup group, List<Guid> Windows)
        {
            if (m_gMullWindowGroupID == Guid.Empty)
            {
                AnswerControlData oRtnVal = new AnswerControlData();

                oRtnVal.SelectedQuestion = question;
                oRtnVal.SelectedQuestionGroup = group;
                oRtnVal.Type = AnswerControlDataTypes.WindowQuestion;

                oRtnVal.Windows = Windows;

                return oRtnVal;
            }
            else
            {
                AnswerControlWrapQuestion oRtnVal = new AnswerControlWrapQuestion();

                oRtnVal.SelectedQuestion = question;
                oRtnVal.SelectedQuestionGroup = group;
                oRtnVal.MullWindowGroupID = m_gMullWindowGroupID;
                oRtnVal.Type = AnswerControlDataTypes.WrappingQuestion;

                oRtnVal.Windows = Windows;

                return oRtnVal;
            }
        }

        /// <summary>
        /// Disposes the designer container, which also owns the image list created with it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: a button panel and a main panel holding the tree, with sizes and texts
        /// loaded from the resources. It wires AfterSelect and fills the image list whose indexes 1
        /// and 2 CreateQuestionGroups assigns by stop type.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuestionGroupTreeControl));
            this.panelMovementButtons = new System.Windows.Forms.Panel();
            this.buttonNextUnAnsweredQuestion = new System.Windows.Forms.Button();
            this.buttonMoveDown = new System.Windows.Forms.Button();
            this.buttonMoveUp = new System.Windows.Forms.Button();
            this.panelMain = new System.Windows.Forms.Panel();
            this.treeViewQuestions = new System.Windows.Forms.TreeView();
            this.imageListQuestions = new System.Windows.Forms.ImageList(this.components);
            this.panelMovementButtons.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMovementButtons
            // 
            this.panelMovementButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelMovementButtons.Controls.Add(this.buttonNextUnAnsweredQuestion);
            this.panelMovementButtons.Controls.Add(this.buttonMoveDown);
            this.panelMovementButtons.Controls.Add(this.buttonMoveUp);
            resources.ApplyResources(this.panelMovementButtons, "panelMovementButtons");
            this.panelMovementButtons.Name = "panelMovementButtons";
            // 
            // buttonNextUnAnsweredQuestion
            // 
            resources.ApplyResources(this.buttonNextUnAnsweredQuestion, "buttonNextUnAnsweredQuestion");
            this.buttonNextUnAnsweredQuestion.Name = "buttonNextUnAnsweredQuestion";
            this.buttonNextUnAnsweredQuestion.UseVisualStyleBackColor = true;
            // 
            // buttonMoveDown
            // 
            resources.ApplyResources(this.buttonMoveDown, "buttonMoveDown");
            this.buttonMoveDown.Name = "buttonMoveDown";
            this.buttonMoveDown.UseVisualStyleBackColor = true;
            // 
            // buttonMoveUp
            // 
            resources.ApplyResources(this.buttonMoveUp, "buttonMoveUp");
            this.buttonMoveUp.Name = "buttonMoveUp";
            this.buttonMoveUp.UseVisualStyleBackColor = true;
            // 
            // panelMain
            // 
            this.panelMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelMain.Controls.Add(this.treeViewQuestions);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // treeViewQuestions
            // 
            resources.ApplyResources(this.treeViewQuestions, "treeViewQuestions");
            this.treeViewQuestions.HideSelection = false;
            this.treeViewQuestions.ImageList = this.imageListQuestions;
            this.treeViewQuestions.Name = "treeViewQuestions";
            this.treeViewQuestions.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewQuestions_AfterSelect);
            // 
            // imageListQuestions
            // 
            this.imageListQuestions.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListQuestions.ImageStream")));
            this.imageListQuestions.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListQuestions.Images.SetKeyName(0, "Empty.JPG");
            this.imageListQuestions.Images.SetKeyName(1, "");
            this.imageListQuestions.Images.SetKeyName(2, "");
            // 
            // QuestionGroupTreeControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.panelMovementButtons);
            this.Name = "QuestionGroupTreeControl";
            this.panelMovementButtons.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
