/*
 * Mirrors a PartTreeNode hierarchy as a bindable tree of view models, built recursively in the
 * constructor so that each child's ParentNode points back to the node that created it. ID, Label
 * and PartIds read straight from the wrapped node. Checking a node pushes the same value down to
 * every descendant, while the IsChecked change notice is raised only for nodes that have no parent
 * or whose parent is expanded.
 */
using ZALDETIA.PartsConfigurator;
using System.Collections.Generic;
using System.ComponentModel;

namespace PartSelectorUI
{
    public class PartTreeNodeViewModel : INotifyPropertyChanged
    {
        #region Private Fields And Events

        private List<PartTreeNodeViewModel> _childNodes = new List<PartTreeNodeViewModel>();
        private PartTreeNode _treeNode;
        private PartTreeNodeViewModel _parentNode;
        private bool _isChecked;
        private bool _isExpanded;

        public event PropertyChangedEventHandler PropertyChanged;
        #endregion

        #region Constructors

        /// <summary>
        /// A null treeNode, or one with no children, gives a leaf. With a null node, ID, Label and
        /// PartIds would dereference null when read.
        /// </summary>
        public PartTreeNodeViewModel(PartTreeNode treeNode)
        {
            _treeNode = treeNode;
            if (treeNode != null && treeNode.ChildNodes != null && treeNode.ChildNodes.Count > 0)
            {
                foreach (PartTreeNode childNode in treeNode.ChildNodes)
                {
                    PartTreeNodeViewModel childNodeViewModel = new PartTreeNodeViewModel(childNode);
                    childNodeViewModel.ParentNode = this;
                    ChildNodes.Add(childNodeViewModel);
                }
            }
        }

        #endregion

        #region Public Properties

        public int ID
        {
            get
            {
                return _treeNode.ID;
            }
        }
        public string Label
        {
            get
            {
                return _treeNode.Label;
            }
        }
        public List<PartTreeNodeViewModel> ChildNodes
        {
            get
            {
                return _childNodes;
            }
            set
            {
                _childNodes = value;
                OnPropertyChanged("ChildNodes");
            }
        }
        public PartTreeNodeViewModel ParentNode
        {
            get
            {
                return _parentNode;
            }
            set
            {
                _parentNode = value;
                OnPropertyChanged("ParentNode");
            }
        }
        public bool IsChecked
        {
            get
            {
                return _isChecked;
            }
            set
            {
                // There is no equality check, so assigning the current value still stores it and
                // cascades to the descendants.
                _isChecked = value;
                //Nodes will not show checkbox unless all of its parent nodes are expanded.
                //Therefore node will have no visual checkbox if one parent node is not expanded.
                if (ParentNode == null || ParentNode.IsExpanded)
                {
                    // For example, root R is expanded, its child A is collapsed and G is A's
                    // child. Setting R.IsChecked to true notifies for R (no parent) and for A (R
                    // is expanded), while G stores true without a notice because A is collapsed.
                    OnPropertyChanged("IsChecked");
                }
                //select all child nodes
                CheckAllChildNodes(_isChecked);
            }
        }
        public bool IsExpanded
        {
            get
            {
                return _isExpanded;
            }
            set
            {
                _isExpanded = value;
                OnPropertyChanged("IsExpanded");
            }
        }
        /// <summary>
        /// Recurses depth-first through ChildNodes, assigning isChecked through each child's
        /// IsChecked setter, so every descendant ends up with the same value. A null or empty list
        /// does nothing.
        /// </summary>
        public void CheckAllChildNodes(bool isChecked)
        {
            if (ChildNodes != null && ChildNodes.Count > 0)
            {
                foreach (PartTreeNodeViewModel child in ChildNodes)
                {
                    child.IsChecked = isChecked;
                    child.CheckAllChildNodes(isChecked);
                }
            }
        }
        public HashSet<int> PartIds { get { return _treeNode.PartIds; } }
        #endregion

        #region Protected Methods

        protected virtual void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
    }
}
