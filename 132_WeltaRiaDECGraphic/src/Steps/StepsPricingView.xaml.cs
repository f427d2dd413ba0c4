/*
 * Builds a display tree of price modifications. StepsPriceModDisplayInfo is a plain node;
 * StepsPriceModViewModel wraps a node, recursively wraps its children once at construction and
 * links each to its parent, so nodes added to ChildMods later never appear. StepsPricingViewModel
 * exposes the root as a one-item collection, and expansion and selection state live only in the
 * view-models.
 */
namespace WeltaRia.DECGraphic.Steps
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using ZALDETIA.CustomUIFramework;
    using System.ComponentModel;
    using System.Linq;
    using System.Linq.Expressions;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Forms;
    using WeltaRia.BusinessLogic.Resources;
    using DW = System.Drawing;
    using WeltaRia.BusinessLogic;
    using VisualStudio = Microsoft.VisualBasic;
    using ZALDETIA.User;
    using ZALDETIA.CustomUIFramework.Events;
    using System.Windows.Media;

    public class StepsPriceModDisplayInfo
    {
        /// <summary>
        /// ChildMods starts as an empty list so the view-model's recursive wrapping always has
        /// something to enumerate; setting it to null afterwards would make that wrapping throw.
        /// </summary>
        public StepsPriceModDisplayInfo(string displayName, double? modValue, int lineNumber)
        {
            DisplayName = displayName;
            ModValue = modValue;
            LineNumber = lineNumber;
            ChildMods = new List<StepsPriceModDisplayInfo>();
        }
        public String DisplayName { get; set; }
        /// <summary>
        /// Null means the modification has no amount: the view-model then leaves the amount out of
        /// its label and reports -1.
        /// </summary>
        public double? ModValue { get; set; }
        public int LineNumber { get; set; }
        public List<StepsPriceModDisplayInfo> ChildMods { get; set; }
    }

    public class StepsPriceModViewModel : INotifyPropertyChanged
    {
        private StepsPriceModDisplayInfo _modInfo; //the mod info this view-model decorates
        private readonly ReadOnlyCollection<StepsPriceModViewModel> _children;
        /// <summary>
        /// Null only for the root; IsExpanded walks these links upward and IsTopRootItem tests for
        /// null.
        /// </summary>
        private readonly StepsPriceModViewModel _parentMod;
        bool _isExpanded;
        bool _isSelected;

        public StepsPriceModViewModel(StepsPriceModDisplayInfo modInfo)
            : this(modInfo, null)
        { }

        /// <summary>
        /// Each child is wrapped with this instance as its parent, so recursion depth equals tree
        /// depth; a node that appears among its own descendants would recurse until the stack
        /// overflows.
        /// </summary>
        private StepsPriceModViewModel(StepsPriceModDisplayInfo modInfo, StepsPriceModViewModel parentMod)
        {
            _modInfo = modInfo;
            _parentMod = parentMod;

            _children = new ReadOnlyCollection<StepsPriceModViewModel>(
                    (from child in _modInfo.ChildMods
                     select new StepsPriceModViewModel(child, this))
                    .ToList<StepsPriceModViewModel>());
        }

        public ReadOnlyCollection<StepsPriceModViewModel> Children
        {
            get { return _children; }
        }

        public String ModUniqueName
        {
            get
            {
                String modName = "L" + LineNumber.ToString();
                if (!String.IsNullOrWhiteSpace(_modInfo.DisplayName))
                {
                    modName += "PM" + _modInfo.DisplayName;
                }
                return modName;
            }
        }

        public String DisplayName
        {
            get
            {
                String modName = String.Empty;
                if (!String.IsNullOrWhiteSpace(_modInfo.DisplayName))
                {
                    modName = _modInfo.DisplayName;
                }
                else
                {
                    modName = String.Format(WeltaRia.BusinessLogic.Resources.Strings.LineItemNumber, _modInfo.LineNumber);
                }
                if (_modInfo.ModValue.HasValue)
                {
                    // The amount is appended in the current culture's currency format, so 12.5
                    // shows as ": $12.50" under en-US.
                    modName += ": " + _modInfo.ModValue.Value.ToString("c");
                }
                return modName;
            }
        }

        public double ModValue
        {
            get
            {
                if (!_modInfo.ModValue.HasValue)
                {
                    // -1 stands for no amount, so a modification whose amount really is -1 cannot
                    // be told apart from one with none.
                    return -1;
                }
                return _modInfo.ModValue.Value;
            }
        }

        public Int32 LineNumber
        {
            get
            {
                return _modInfo.LineNumber;
            }
        }
        #region IsExpanded

        /// <summary>
        /// Gets/sets whether the TreeViewItem
        /// associated with this object is expanded.
        /// </summary>
        public bool IsExpanded
        {
            get { return _isExpanded; }
            // Notifies only on a real change, yet the upward walk runs whenever the node ends up
            // expanded, so expanding a deep leaf expands every ancestor; setting false collapses
            // only this node.
            set
            {
                if (value != _isExpanded)
                {
                    _isExpanded = value;
                    this.OnPropertyChanged("IsExpanded");
                }

                // Expand all the way up to the root.
                if (_isExpanded && _parentMod != null)
                {
                    _parentMod.IsExpanded = true;
                }
            }
        }

        #endregion // IsExpanded

        #region IsSelected

        /// <summary>
        /// Gets/sets whether the TreeViewItem 
        /// associated with this object is selected.
        /// </summary>
        public bool IsSelected
        {
            get { return _isSelected; }
            // Unlike IsExpanded, selection does not spread to parent or child nodes.
            set
            {
                if (value != _isSelected)
                {
                    _isSelected = value;
                    this.OnPropertyChanged("IsSelected");
                }
            }
        }

        #endregion // IsSelected

        #region IsTopRootItem

        /// <summary>
        /// Returns true if this is the highest level item
        /// </summary>
        public Boolean IsTopRootItem
        {
            get
            {
                return (_parentMod == null);
            }
        }

        #endregion // IsTopRootItem

        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(String propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this,
                    new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion // INotifyPropertyChanged Members
    }

    /// <summary>
    /// Wraps the root as the sole item of TopLevelPricing, so a collection binding shows the root
    /// itself as the one top node.
    /// </summary>
    public class StepsPricingViewModel
    {
        private readonly ReadOnlyCollection<StepsPriceModViewModel> _topLevelPricing;
        private readonly StepsPriceModViewModel _rootPriceModInfo;

        public StepsPricingViewModel(StepsPriceModDisplayInfo rootModInfo)
        {
            // A null rootModInfo throws here, because wrapping the node reads its ChildMods.
            _rootPriceModInfo = new StepsPriceModViewModel(rootModInfo);
            _topLevelPricing = new ReadOnlyCollection<StepsPriceModViewModel>(new StepsPriceModViewModel[] { _rootPriceModInfo} );
        }

        public ReadOnlyCollection<StepsPriceModViewModel> TopLevelPricing{
            get
            {
                return _topLevelPricing;
            }
        }
    }
}
