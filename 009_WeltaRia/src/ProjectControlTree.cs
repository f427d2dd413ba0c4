// ProjectControlTree: missing from the first commit; written from its callers (ProjectControl, ZALDETIAMultiSelectTreeView).
// The project list of a non-manufacturer user when the grid-based project tree is not chosen. ProjectControlGrid shows
// the same projects and quotes with the same events and members (ProjectControl drives both alike), so the tree is that
// control plus the folder-update members only the tree has.
using System;
using System.Collections.Generic;

namespace WeltaRia
{
    public class ProjectControlTree : ProjectControlGrid
    {
        public delegate void OnRenameProjectHandler(Guid gQuoteID, string NewName);
        public delegate bool OnRefreshContractFolder();
        public delegate bool OnRefreshPendingFolder();
        public delegate void OnCancelProjectTreeFolderUpdate(ReasonForLocalDownloadMessage UpdateProjectTreeMode);
        public delegate bool OnRefreshQuoteShellFolder(bool onLogin);
        public delegate void OnLoadChildQuotesForTree(Guid quoteID);

        public event OnRenameProjectHandler RenameProject;
        public event OnRefreshContractFolder UpdateContractFolder;
        public event OnRefreshPendingFolder UpdatePendingFolder;
        public event OnRefreshPendingFolder UpdatePendingChangeOrderFolder;
        public event OnCancelProjectTreeFolderUpdate CancelProjectTreeFolderUpdate;
        public event OnRefreshQuoteShellFolder UpdateQuoteShellFolder;
        public event OnLoadChildQuotesForTree LoadChildQuotesForTree;
        public event ProjectControlTreeShared.ViewProjectInfoHandler ViewProjectInfo;

        /// <summary>The quotes selected in the tree (ZALDETIAMultiSelectTreeView reads it).</summary>
        public List<Guid> SelectedQuotes
        {
            get { return m_lSelectedQuotes; }
        }

        /// <summary>At login the quote shell folder is brought up to date by the owner (ProjectControl).</summary>
        public void UpdateQuoteShellFolderOnLogin()
        {
            if (UpdateQuoteShellFolder != null)
                UpdateQuoteShellFolder(true);
        }

        /// <summary>A project folder update has finished: the tree shows the projects again.</summary>
        public void EndUpdate(ReasonForLocalDownloadMessage UpdateProjectTreeMode)
        {
            ProjectManagerUpdate();
        }
    }
}
