// ProjectControlTree, used by ProjectControl, Form1 and ZALDETIAMultiSelectTreeView; it uses ProjectControlTreeShared.
// The project list of a non-manufacturer user when the grid-based project tree is not chosen: a
// tree of the user's projects (those of the listed quotes and those the user made, kept in the preferences' ProjectsXML), their
// quotes with the child quotes under their parents, and the download folders the configuration shows. The quotes are the ones
// ProjectControlGrid lists and their actions are the grid's: the tree keeps the grid's rows (not shown), selects the rows of the
// chosen quote nodes and opens the grid's menu on them; the project and folder nodes have the tree's own menu.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using TenTec.Windows.iGridLib;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.CenterpointResources;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    /// <summary>
    /// Builds everything from the inherited grid, reading iGridProjects rows, m_lSelectedQuotes,
    /// m_lOpenQuotes and imageListStatusIcons from ProjectControlGrid, and rebuilds the whole tree
    /// whenever the grid is refreshed.
    /// </summary>
    public class ProjectControlTree : ProjectControlGrid
    {
        public delegate void OnRenameProjectHandler(Guid gQuoteID, string NewName);
        public delegate bool OnRefreshContractFolder();
        public delegate bool OnRefreshPendingFolder();
        public delegate void OnCancelProjectTreeFolderUpdate(ReasonForLocalDownloadMessage UpdateProjectTreeMode);
        public delegate bool OnRefreshQuoteShellFolder(bool onLogin);
        public delegate void OnLoadChildQuotesForTree(Guid quoteID);

        /// <summary>
        /// The folder events return whether a download started; only then does UpdateFolder record
        /// the folder as updating. UpdatePendingChangeOrderFolder shares the pending folder's
        /// delegate type.
        /// </summary>
        public event OnRenameProjectHandler RenameProject;
        public event OnRefreshContractFolder UpdateContractFolder;
        public event OnRefreshPendingFolder UpdatePendingFolder;
        public event OnRefreshPendingFolder UpdatePendingChangeOrderFolder;
        public event OnCancelProjectTreeFolderUpdate CancelProjectTreeFolderUpdate;
        public event OnRefreshQuoteShellFolder UpdateQuoteShellFolder;
        public event OnLoadChildQuotesForTree LoadChildQuotesForTree;
        public event ProjectControlTreeShared.ViewProjectInfoHandler ViewProjectInfo;

        /// <summary>
        /// Its selection is restricted to quote nodes, and it reads SelectedQuotes back through
        /// ParentProjectControlTree.
        /// </summary>
        private readonly ZALDETIAMultiSelectTreeView m_oTree;
        private readonly ContextMenuStrip m_oNodeMenu;
        /// <summary>
        /// Menu items for project and folder nodes. Their visibility is set on each right click in
        /// m_oTree_NodeMouseClick.
        /// </summary>
        private readonly ToolStripMenuItem m_oNewQuoteItem, m_oRenameItem, m_oProjectInfoItem, m_oDownloadItem, m_oCancelDownloadItem;
        /// <summary>
        /// Set in Initialize and read by BuildTree and CreateQuoteNode, so Initialize must run
        /// before any rebuild.
        /// </summary>
        private clsApplicationObject m_oAO;
        private SimpleQuoteOperations m_oSQO;
        // The projects the user made (kept in ProjectsXML), the quotes downloaded for a folder, the folders being downloaded.
        private readonly List<string> m_lUserProjects = new List<string>();
        /// <summary>
        /// Maps a quote ID to the folder it was last downloaded for; a later mark overwrites the
        /// earlier one. BuildTree places the quote under that folder when the folder node exists.
        /// </summary>
        private readonly Dictionary<Guid, ReasonForLocalDownloadMessage> m_oFolderQuotes = new Dictionary<Guid, ReasonForLocalDownloadMessage>();
        /// <summary>
        /// Folders whose update has started and has neither ended nor been cancelled. Each folder
        /// appears at most once, which UpdateFolder checks before adding.
        /// </summary>
        private readonly List<ReasonForLocalDownloadMessage> m_lUpdatingFolders = new List<ReasonForLocalDownloadMessage>();

        public ProjectControlTree()
        {
            m_oTree = new ZALDETIAMultiSelectTreeView { Dock = DockStyle.Fill, LabelEdit = true, HideSelection = false, ShowNodeToolTips = true, ParentProjectControlTree = this };
            m_oTree.SelectableNodeTypes.Add(ZALDETIAProjectTreeNodeType.QuoteName);
            // Only project nodes can be renamed; editing a quote or folder label is cancelled
            // before it starts.
            m_oTree.BeforeLabelEdit += (s, e) => e.CancelEdit = NodeType(e.Node) != ZALDETIAProjectTreeNodeType.ProjectName;
            m_oTree.AfterLabelEdit += m_oTree_AfterLabelEdit;
            m_oTree.BeforeExpand += m_oTree_BeforeExpand;
            // Collapsing resets a project or folder icon; m_oTree_BeforeExpand sets the expanded
            // icon.
            m_oTree.AfterCollapse += (s, e) => SetFolderImage(e.Node, false);
            m_oTree.NodeMouseClick += m_oTree_NodeMouseClick;
            // A double-click on a quote node selects it with RaiseEvent set, so the owner is told.
            // A double-click on other nodes does nothing here.
            m_oTree.NodeMouseDoubleClick += (s, e) => { if (NodeType(e.Node) == ZALDETIAProjectTreeNodeType.QuoteName) SelectQuote(((ProjectControlNodeStruct)e.Node.Tag).ID, true); };

            // The selected node's text is used as the project name. This item is shown only on
            // project nodes.
            m_oNewQuoteItem = new ToolStripMenuItem(Strings.NewQuote, null, (s, e) => OnCreateQuote(m_oTree.SelectedNode.Text));
            m_oRenameItem = new ToolStripMenuItem(Strings.RenameProject, null, (s, e) => m_oTree.SelectedNode.BeginEdit());
            m_oProjectInfoItem = new ToolStripMenuItem(Strings.Project, null, mnuProjectInfo_Click);
            // Download and cancel take the folder from the selected node's tag. They are shown
            // only on nodes that are neither projects nor quotes.
            m_oDownloadItem = new ToolStripMenuItem(Strings.Download, null, (s, e) => UpdateFolder(((ProjectControlNodeStruct)m_oTree.SelectedNode.Tag).StaticProjectFolderType, false));
            m_oCancelDownloadItem = new ToolStripMenuItem(Strings.CancelDownload, null, (s, e) => CancelFolderUpdate(((ProjectControlNodeStruct)m_oTree.SelectedNode.Tag).StaticProjectFolderType));
            m_oNodeMenu = new ContextMenuStrip();
            m_oNodeMenu.Items.AddRange(new ToolStripItem[] { m_oNewQuoteItem, m_oRenameItem, m_oProjectInfoItem, m_oDownloadItem, m_oCancelDownloadItem });
            Controls.Add(m_oTree);
        }

        /// <summary>The quotes selected in the tree (ZALDETIAMultiSelectTreeView reads it).</summary>
        public List<Guid> SelectedQuotes
        {
            // Returns the inherited list itself rather than a copy.
            get { return m_lSelectedQuotes; }
        }

        public override void Initialize(clsApplicationObject oAO, SimpleQuoteOperations oSQO, bool ShowErrorsOnly, AProgrammingPoints programmingPoints)
        {
            // The fields are set before the base call, so any override reached during
            // base.Initialize already sees them.
            m_oAO = oAO;
            m_oSQO = oSQO;
            base.Initialize(oAO, oSQO, ShowErrorsOnly, programmingPoints);
            m_oTree.ImageList = imageListStatusIcons;
            // When the tree is not sorted, nodes keep their insertion order: folders first, then
            // the user's projects, then projects that exist only through their quotes.
            m_oTree.Sorted = oAO.User.ApplicationPreferences.ProjectTreeSortOrder == ProjectTreeSortOrders.OrderAlphabetically;
            m_lUserProjects.Clear();
            if (!string.IsNullOrEmpty(oAO.User.ApplicationPreferences.ProjectsXML))
            {
                XmlDocument doc = new XmlDocument();
                // ProjectsXML holds a fragment of sibling Project elements, as written by
                // SaveUserProjects, so it is wrapped in a root element before parsing. Example:
                // "<Project>A</Project><Project>B</Project>" yields [A, B]. A malformed string
                // makes LoadXml throw XmlException, and this method does not catch it.
                doc.LoadXml("<Projects>" + oAO.User.ApplicationPreferences.ProjectsXML + "</Projects>");
                foreach (XmlNode node in doc.DocumentElement.SelectNodes("Project"))
                    m_lUserProjects.Add(node.InnerText);
            }
            BuildTree();
        }

        public override void ProjectManagerUpdate()
        {
            // The base refresh comes first because BuildTree rebuilds the nodes from the grid's
            // refreshed rows.
            base.ProjectManagerUpdate();
            BuildTree();
        }

        public override void ProjectManagerUpdate(Guid QuoteID)
        {
            base.ProjectManagerUpdate(QuoteID);
            BuildTree();
        }

        /// <summary>The projects the tree shows, in its order (the new quote window offers them).</summary>
        public override ArrayList Projects
        {
            // Only top-level project nodes are included; folder nodes are left out.
            get
            {
                ArrayList al = new ArrayList();
                foreach (TreeNode node in m_oTree.Nodes)
                    if (NodeType(node) == ZALDETIAProjectTreeNodeType.ProjectName)
                        al.Add(node.Text);
                return al;
            }
        }

        /// <summary>Adds a project (the next free "Project n") and lets the user name it.</summary>
        public override void NewProject()
        {
            // Takes the first name not shown in the tree. Example: with "Project" and "Project 2"
            // present, the loop yields "Project 3"; with neither present it keeps plain "Project".
            string name = Strings.Project;
            for (int i = 2; FindProjectNode(name) != null; i++)
                name = Strings.Project + " " + i;
            m_lUserProjects.Add(name);
            // The name is saved to the preferences before the node exists. Starting the edit hands
            // the final name to m_oTree_AfterLabelEdit.
            SaveUserProjects();
            TreeNode node = AddProjectNode(name);
            m_oTree.SelectedNode = node;
            node.BeginEdit();
        }

        /// <summary>A quote downloaded by a folder update shows in that folder.</summary>
        public override void MarkAsDownloadedForFolder(Guid QuoteID, ReasonForLocalDownloadMessage ModeDownloadedIn)
        {
            // This has no visible effect until the next BuildTree places the quote.
            m_oFolderQuotes[QuoteID] = ModeDownloadedIn;
        }

        public override bool CancelAllProjectFolderUpdates()
        {
            // Iterates over a copy because CancelFolderUpdate removes each mode from
            // m_lUpdatingFolders, and changing a List while enumerating it throws. The method
            // always returns true.
            foreach (ReasonForLocalDownloadMessage mode in m_lUpdatingFolders.ToArray())
                CancelFolderUpdate(mode);
            return true;
        }

        /// <summary>At login the quote shell folder is brought up to date by the owner (ProjectControl).</summary>
        public void UpdateQuoteShellFolderOnLogin()
        {
            UpdateFolder(ReasonForLocalDownloadMessage.QuoteShell, true);
        }

        /// <summary>A project folder update has finished: the tree shows the projects again.</summary>
        public void EndUpdate(ReasonForLocalDownloadMessage UpdateProjectTreeMode)
        {
            // Removing a folder that is not listed does nothing. Once removed, its cancel item is
            // hidden on the next right click.
            m_lUpdatingFolders.Remove(UpdateProjectTreeMode);
            ProjectManagerUpdate();
        }

        /// <summary>The child quotes of a quote were downloaded: the tree shows them under it.</summary>
        public override void ForceLoadChildren(Guid quoteID)
        {
            // The tree is rebuilt first so that the downloaded child quote nodes exist before the
            // parent is expanded. If the quote is not listed, nothing is expanded.
            ProjectManagerUpdate();
            TreeNode node = FindQuoteNode(m_oTree.Nodes, quoteID);
            if (node != null)
                node.Expand();
        }

        public override void SelectQuote(Guid QuoteID, bool RaiseEvent)
        {
            // The base selects the grid side. The tree then scrolls to the quote's node and makes
            // it the only selected node.
            base.SelectQuote(QuoteID, RaiseEvent);
            TreeNode node = FindQuoteNode(m_oTree.Nodes, QuoteID);
            if (node != null)
            {
                node.EnsureVisible();
                m_oTree.SelectedNodes = new ArrayList { node };
            }
        }

        #region Building the tree
        private void BuildTree()
        {
            // Only the expansion of top-level nodes is kept, matched by text. Expanded quote nodes
            // below them are collapsed again by the rebuild.
            List<string> expanded = new List<string>();
            foreach (TreeNode node in m_oTree.Nodes)
                if (node.IsExpanded) expanded.Add(node.Text);
            // The tree stands in the grid's place (the grid shows its toolbar again as its view changes).
            foreach (Control c in Controls)
                c.Visible = c == m_oTree;
            m_oTree.BeginUpdate();
            // The selection is cleared before the nodes are removed, so no removed node stays
            // selected.
            m_oTree.SelectedNodes = null;
            m_oTree.Nodes.Clear();
            // Folder nodes come in this order: Contract, PendingChangeOrder, Pending, QuoteShell.
            // Pending is shown when either configuration flag allows it.
            if (m_oAO.AppConfig.ShowContractAndPendingProjectTreeFolders)
            {
                AddFolderNode(ReasonForLocalDownloadMessage.Contract);
                AddFolderNode(ReasonForLocalDownloadMessage.PendingChangeOrder);
            }
            if (m_oAO.AppConfig.ShowContractAndPendingProjectTreeFolders || m_oAO.AppConfig.ShowPendingFolderInProjectTree)
                AddFolderNode(ReasonForLocalDownloadMessage.Pending);
            if (m_oAO.AppConfig.ShowQuoteShellFolder)
                AddFolderNode(ReasonForLocalDownloadMessage.QuoteShell);
            // User projects are added once by name, even when ProjectsXML lists a name twice.
            foreach (string project in m_lUserProjects)
                if (FindProjectNode(project) == null) AddProjectNode(project);

            // The quotes in the grid's order: a child goes under its parent when that is listed, else under its project.
            Dictionary<Guid, TreeNode> quoteNodes = new Dictionary<Guid, TreeNode>();
            List<ProjectGridDisplayQuoteInfo> quotes = new List<ProjectGridDisplayQuoteInfo>();
            foreach (iGRow row in iGridProjects.Rows)
                if (row.Tag != null) quotes.Add((ProjectGridDisplayQuoteInfo)row.Tag);
            // All quote nodes are created before any is placed, so a child listed before its
            // parent still finds the parent's node.
            foreach (ProjectGridDisplayQuoteInfo quote in quotes)
                quoteNodes[quote.QuoteID] = CreateQuoteNode(quote);
            foreach (ProjectGridDisplayQuoteInfo quote in quotes)
            {
                TreeNode node = quoteNodes[quote.QuoteID];
                ReasonForLocalDownloadMessage folder;
                // Example: B's parent A is listed, so B goes under A. C's parent is not listed but
                // C was downloaded for Pending, so C goes under Pending when that folder is shown;
                // otherwise C goes under its project, created if missing. A null project name
                // counts as "".
                if (quote.ParentQuoteID != Guid.Empty && quoteNodes.ContainsKey(quote.ParentQuoteID))
                    quoteNodes[quote.ParentQuoteID].Nodes.Add(node);
                else if (m_oFolderQuotes.TryGetValue(quote.QuoteID, out folder) && FindFolderNode(folder) != null)
                    FindFolderNode(folder).Nodes.Add(node);
                else
                    (FindProjectNode(quote.ProjectName ?? string.Empty) ?? AddProjectNode(quote.ProjectName ?? string.Empty)).Nodes.Add(node);
            }
            // A quote whose child quotes are not here gets a placeholder: expanding it asks for them.
            foreach (ProjectGridDisplayQuoteInfo quote in quotes)
                if (quote.HasChildQuotes && quoteNodes[quote.QuoteID].Nodes.Count == 0)
                    quoteNodes[quote.QuoteID].Nodes.Add(new TreeNode("...") { Tag = new ProjectControlNodeStruct { eZALDETIANodeType = ZALDETIAProjectTreeNodeType.DummyQuote } });
            foreach (TreeNode node in m_oTree.Nodes)
                if (expanded.Contains(node.Text)) node.Expand();
            m_oTree.EndUpdate();
        }

        private TreeNode CreateQuoteNode(ProjectGridDisplayQuoteInfo quote)
        {
            ProjectControlNodeStruct data = new ProjectControlNodeStruct(ZALDETIAProjectTreeNodeType.QuoteName, quote.QuoteID, quote.QuoteError, quote.QuoteFlag, quote.QuoteStatus, quote.QuoteNumber);
            data.ChildType = quote.ChildType;
            data.ReadOnly = quote.ReadOnly;
            data.ManufacturingStatus = quote.ManufacturingStatus;
            // One data-access call per listed quote on every rebuild. mnuProjectInfo_Click later
            // reads this info back from the node.
            data.QuoteLimitedInfo = m_oAO.DataAccess.GetQuoteLimitedInfo(quote.QuoteID, false);
            // The label falls back to the quote number when the quote has no name.
            TreeNode node = new TreeNode(string.IsNullOrEmpty(quote.QuoteName) ? quote.QuoteNumber : quote.QuoteName) { Tag = data };
            // A Dirty value of 1 counts as dirty; any other value counts as clean.
            node.ImageIndex = node.SelectedImageIndex = ProjectControlTreeShared.GetImageIndex(true, quote.QuoteStatus, quote.ChildType, quote.QuoteError,
                quote.QuoteFlag, quote.Dirty == 1, quote.HasNoManufacturerLines, quote.ManufacturingStatus, m_oAO.AppConfig.ShowAggregateQuoteStatuses);
            node.ToolTipText = ProjectControlTreeShared.GetToolTipForQuoteNode(data, m_oAO.User, m_oAO.AppConfig.ShowAggregateQuoteStatuses, m_oAO.AppConfig.ProjectTreeToolTip, m_oAO);
            // Quotes in the selected list are marked by back colour.
            if (m_lSelectedQuotes.Contains(quote.QuoteID))
                node.BackColor = System.Drawing.Color.LightBlue;
            return node;
        }

        private TreeNode AddProjectNode(string name)
        {
            // Project nodes are always top-level nodes.
            TreeNode node = m_oTree.Nodes.Add(name);
            node.Tag = new ProjectControlNodeStruct { eZALDETIANodeType = ZALDETIAProjectTreeNodeType.ProjectName };
            node.ImageIndex = node.SelectedImageIndex = ProjectControlTreeShared.IMAGEINDEX_FOLDER_COLLAPSED;
            return node;
        }

        private void AddFolderNode(ReasonForLocalDownloadMessage folder)
        {
            // The label is the enum member name, for example "Contract".
            TreeNode node = m_oTree.Nodes.Add(folder.ToString());
            node.Tag = new ProjectControlNodeStruct { eZALDETIANodeType = ZALDETIAProjectTreeNodeType.ProjectStatic, StaticProjectFolderType = folder };
            node.ImageIndex = node.SelectedImageIndex = ProjectControlTreeShared.IMAGEINDEX_FOLDER_COLLAPSED;
        }

        /// <summary>
        /// Searches top-level nodes with an exact, case-sensitive match. Folder nodes never match,
        /// even when a project has a folder's name.
        /// </summary>
        private TreeNode FindProjectNode(string name)
        {
            foreach (TreeNode node in m_oTree.Nodes)
                if (NodeType(node) == ZALDETIAProjectTreeNodeType.ProjectName && node.Text == name) return node;
            return null;
        }

        private TreeNode FindFolderNode(ReasonForLocalDownloadMessage folder)
        {
            foreach (TreeNode node in m_oTree.Nodes)
                if (NodeType(node) == ZALDETIAProjectTreeNodeType.ProjectStatic && ((ProjectControlNodeStruct)node.Tag).StaticProjectFolderType == folder) return node;
            return null;
        }

        /// <summary>
        /// A depth-first search through every node, including the children of project and folder
        /// nodes. It returns the first match.
        /// </summary>
        private static TreeNode FindQuoteNode(TreeNodeCollection nodes, Guid quoteID)
        {
            foreach (TreeNode node in nodes)
            {
                if (NodeType(node) == ZALDETIAProjectTreeNodeType.QuoteName && ((ProjectControlNodeStruct)node.Tag).ID == quoteID) return node;
                TreeNode found = FindQuoteNode(node.Nodes, quoteID);
                if (found != null) return found;
            }
            return null;
        }

        /// <summary>The quotes of the nodes and of their child quote nodes.</summary>
        private static IEnumerable<Guid> QuoteIDs(TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {
                // Non-quote nodes are skipped together with their subtrees, so placeholders are
                // never returned. Called on a project's Nodes, this yields each quote and all its
                // nested child quotes.
                if (NodeType(node) != ZALDETIAProjectTreeNodeType.QuoteName) continue;
                yield return ((ProjectControlNodeStruct)node.Tag).ID;
                foreach (Guid child in QuoteIDs(node.Nodes))
                    yield return child;
            }
        }

        private static ZALDETIAProjectTreeNodeType? NodeType(TreeNode node)
        {
            // Gives null for a null node. Every node built here carries a ProjectControlNodeStruct
            // tag, so the cast holds for them.
            return node == null ? (ZALDETIAProjectTreeNodeType?)null : ((ProjectControlNodeStruct)node.Tag).eZALDETIANodeType;
        }

        private static void SetFolderImage(TreeNode node, bool expanded)
        {
            if (NodeType(node) == ZALDETIAProjectTreeNodeType.ProjectName || NodeType(node) == ZALDETIAProjectTreeNodeType.ProjectStatic)
                node.ImageIndex = node.SelectedImageIndex = expanded ? ProjectControlTreeShared.IMAGEINDEX_FOLDER_EXPANDED : ProjectControlTreeShared.IMAGEINDEX_FOLDER_COLLAPSED;
        }

        private void SaveUserProjects()
        {
            StringBuilder sb = new StringBuilder();
            // Fragment conformance allows several top-level Project elements, and without a
            // declaration the result can be wrapped by Initialize. Example: "A&B" is written as
            // "A&amp;B", and InnerText reads it back as "A&B".
            using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true, ConformanceLevel = ConformanceLevel.Fragment }))
                foreach (string project in m_lUserProjects)
                    w.WriteElementString("Project", project);
            m_oAO.User.ApplicationPreferences.ProjectsXML = sb.ToString();
        }
        #endregion

        #region Tree events
        /// <summary>A project renamed: its quotes take the new name (open quotes through RenameProject, the others are saved here).</summary>
        private void m_oTree_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            string oldName = e.Node.Text;
            // e.Label is null when the edit ends without a change. Empty names, unchanged names
            // and names of another project are refused.
            if (string.IsNullOrEmpty(e.Label) || e.Label == oldName || FindProjectNode(e.Label) != null)
            {
                e.CancelEdit = true;
                return;
            }
            // Only projects in the user list are renamed there. A project that exists only through
            // its quotes takes the new name through those quotes.
            int index = m_lUserProjects.IndexOf(oldName);
            if (index >= 0)
            {
                m_lUserProjects[index] = e.Label;
                SaveUserProjects();
            }
            // RenameProject is raised for every quote under the node, nested child quotes
            // included. Quotes that are not open are loaded and saved with the new name here; open
            // quotes are left to the event's handler.
            foreach (Guid quoteID in QuoteIDs(e.Node.Nodes))
            {
                if (RenameProject != null) RenameProject(quoteID, e.Label);
                if (!m_lOpenQuotes.Exists(q => q.QuotationID == quoteID))
                {
                    clsQuotation quote = m_oSQO.LoadQuote(quoteID, false, false, m_oAO.AppConfig.ApplicationName, false);
                    if (quote != null)
                    {
                        // The quote's project data carries the name too (as the quote header keeps them, MasterControl).
                        quote.ProjectName = quote.ProjectInfo.ProjectName = e.Label;
                        m_oSQO.SaveQuote(quote, true, false, true);
                    }
                }
            }
            // The edit is cancelled and the text set by hand. The refresh then reloads the grid
            // rows and places the quotes under their new project name.
            e.CancelEdit = true;
            e.Node.Text = e.Label;
            ProjectManagerUpdate();
        }

        /// <summary>Expanding a quote whose child quotes are not here asks for them (LoadChildQuotesForTree).</summary>
        private void m_oTree_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            // Only project and folder nodes change icon; quote nodes, the only ones that hold
            // placeholders, keep theirs.
            SetFolderImage(e.Node, true);
            if (e.Node.Nodes.Count == 1 && NodeType(e.Node.Nodes[0]) == ZALDETIAProjectTreeNodeType.DummyQuote)
            {
                // Expansion is cancelled, so the node stays collapsed until a rebuild, for example
                // through ForceLoadChildren, gives it real child nodes.
                e.Cancel = true;
                if (LoadChildQuotesForTree != null) LoadChildQuotesForTree(((ProjectControlNodeStruct)e.Node.Tag).ID);
            }
        }

        /// <summary>A click selects the grid rows of the selected quote nodes; a right click opens the node's menu.</summary>
        private void m_oTree_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // A right click outside the selection makes the clicked node the only selection. A
            // right click inside it keeps the multi-selection, so the grid menu acts on all
            // selected quotes.
            if (e.Button == MouseButtons.Right && !m_oTree.SelectedNodes.Contains(e.Node))
                m_oTree.SelectedNodes = new ArrayList { e.Node };
            m_oTree.SelectedNode = e.Node;
            // The grid's row selection is rebuilt to mirror the selected quote nodes, matched by
            // quote ID. Each selected node scans every row.
            iGridProjects.PerformAction(iGActions.ClearRowsSelection);
            foreach (TreeNode node in m_oTree.SelectedNodes)
                if (NodeType(node) == ZALDETIAProjectTreeNodeType.QuoteName)
                    foreach (iGRow row in iGridProjects.Rows)
                        if (row.Tag != null && ((ProjectGridDisplayQuoteInfo)row.Tag).QuoteID == ((ProjectControlNodeStruct)node.Tag).ID)
                            row.Selected = true;
            // Left clicks stop after the sync. While the application is disabled, no menu opens.
            if (e.Button != MouseButtons.Right || m_oAO.ApplicationDisabled)
                return;
            ZALDETIAProjectTreeNodeType? type = NodeType(e.Node);
            if (type == ZALDETIAProjectTreeNodeType.QuoteName)
            {
                // Quote nodes use the grid's own menu, which acts on the rows just selected.
                iGridProjects.ContextMenuStrip.Show(m_oTree, e.Location);
                return;
            }
            bool project = type == ZALDETIAProjectTreeNodeType.ProjectName;
            m_oNewQuoteItem.Visible = m_oRenameItem.Visible = project;
            // The item is disabled when the user's security check for "DisableNewQuote" passes.
            m_oNewQuoteItem.Enabled = !m_oAO.User.ValidateSecurity("DisableNewQuote");
            m_oProjectInfoItem.Text = m_oAO.AppConfig.ProjectInfoText;
            // The item needs at least one child node because mnuProjectInfo_Click reads the
            // project's first child.
            m_oProjectInfoItem.Visible = project && e.Node.Nodes.Count > 0 && ProjectControlTreeShared.ProjectInfoIsAvailableForThisNode(m_oAO.User, m_oAO.AppConfig, ZALDETIAProjectTreeNodeType.ProjectName);
            m_oDownloadItem.Visible = !project;
            // Cancel is offered only while that folder is listed as updating.
            m_oCancelDownloadItem.Visible = !project && m_lUpdatingFolders.Contains(((ProjectControlNodeStruct)e.Node.Tag).StaticProjectFolderType);
            m_oNodeMenu.Show(m_oTree, e.Location);
        }

        private void mnuProjectInfo_Click(object sender, EventArgs e)
        {
            // The project's first child is a quote node, since project nodes only hold quotes. Its
            // limited info, stored by CreateQuoteNode, supplies the project and opportunity IDs.
            QuoteLimitedInfo info = ((ProjectControlNodeStruct)m_oTree.SelectedNode.Nodes[0].Tag).QuoteLimitedInfo;
            if (ViewProjectInfo != null) ViewProjectInfo(info.ProjectID, m_oTree.SelectedNode.Text, info.OpportunityID);
        }

        /// <summary>Asks the owner to download a folder's quotes; while that runs the folder's update can be cancelled.</summary>
        private void UpdateFolder(ReasonForLocalDownloadMessage folder, bool onLogin)
        {
            // Stays false when no handler is attached, when the handler returns false, or when the
            // folder is none of the four cases.
            bool started = false;
            switch (folder)
            {
                case ReasonForLocalDownloadMessage.Contract:
                    started = UpdateContractFolder != null && UpdateContractFolder();
                    break;
                case ReasonForLocalDownloadMessage.Pending:
                    started = UpdatePendingFolder != null && UpdatePendingFolder();
                    break;
                case ReasonForLocalDownloadMessage.PendingChangeOrder:
                    started = UpdatePendingChangeOrderFolder != null && UpdatePendingChangeOrderFolder();
                    break;
                case ReasonForLocalDownloadMessage.QuoteShell:
                    started = UpdateQuoteShellFolder != null && UpdateQuoteShellFolder(onLogin);
                    break;
            }
            // A folder is recorded once, even if an update is started again while one is running.
            if (started && !m_lUpdatingFolders.Contains(folder))
                m_lUpdatingFolders.Add(folder);
        }

        private void CancelFolderUpdate(ReasonForLocalDownloadMessage folder)
        {
            // The folder is dropped from the updating list even when nothing handles the cancel
            // event.
            m_lUpdatingFolders.Remove(folder);
            if (CancelProjectTreeFolderUpdate != null) CancelProjectTreeFolderUpdate(folder);
        }
        #endregion
    }
}
