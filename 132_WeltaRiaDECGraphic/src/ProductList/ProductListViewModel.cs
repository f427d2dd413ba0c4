/*
 * Builds the WPF view models for picking a product list and then browsing, filtering and choosing
 * one of its tiles. ProductListSelectorViewModel loads the list infos, sorts them by group rank
 * and then display order, and on selection builds a ProductListViewModel for the chosen backend
 * name, handing its close action down. ProductListViewModel loads questions and tiles through
 * BusinessLogicProductLists and asks that layer for the ids of matching tiles using the source
 * questions and the search string. It flags each tile visible or hidden and pages the visible ones
 * fifty at a time. Answer view models write IsChecked straight into the source answers that belong
 * to the question list passed to filtering. Selecting a tile stores it and calls the close action,
 * after which GetSelections gathers the choices.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.WPF;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Input;

namespace WeltaRia.DECGraphic.ProductList
{
    /// <summary>
    /// Holds every available product list and, for the current selection, the ProductListViewModel
    /// that the list control binds to.
    /// </summary>
    public class ProductListSelectorViewModel : BaseViewModel
    {
        #region Constructors

        /// <summary>
        /// Kept so that SelectedProductList can later build a ProductListViewModel against the same
        /// data access.
        /// </summary>
        private MultiBrandDataAccess _dataAccess;

        public ProductListSelectorViewModel(MultiBrandDataAccess dataAccess)
        {
            this._dataAccess = dataAccess;

            BindingList<ProductListInfoViewModel> viewModels = new BindingList<ProductListInfoViewModel>();

            // Ranks each group name by where it first appears in DisplayOrder order; lists in the
            // order A (group X), B (group Y), C (group X) give X = 1 and Y = 2.
            Dictionary<string, int> groupDisplayOrders = new Dictionary<string, int>();
            int nextGroupOrder = 1;

            foreach (ProductListInfo info in BusinessLogicProductLists.GetProductLists(dataAccess).OrderBy(x => x.DisplayOrder))
            {
                // Null or whitespace-only names get no rank, and a name already seen keeps its
                // first rank.
                if (!string.IsNullOrWhiteSpace(info.GroupName) && !groupDisplayOrders.ContainsKey(info.GroupName))
                {
                    groupDisplayOrders.Add(info.GroupName, nextGroupOrder++);
                }

                // Ungrouped lists keep rank 0 and so sort ahead of every named group. A whitespace
                // name is not in the dictionary, so TryGetValue also leaves 0. The null check
                // comes first because a Dictionary lookup with a null key throws.
                int groupOrder = 0;
                if (info.GroupName != null)
                {
                    groupDisplayOrders.TryGetValue(info.GroupName, out groupOrder);
                }
                viewModels.Add(new ProductListInfoViewModel(info, groupOrder));
            }
            // Example: A (X, order 1), B (Y, order 2), C (X, order 3) and D (no group, order 4)
            // become D (rank 0), then A and C (rank 1), then B (rank 2).
            AvailableProductLists = new BindingList<ProductListInfoViewModel>(
                viewModels.OrderBy(x => x.GroupOrder).ThenBy(x => x.DisplayOrder).ToList());

            // With exactly one list, selecting it here builds its ProductListViewModel right away.
            // With zero or several lists the selection stays null until the user picks one.
            if (AvailableProductLists.Count == 1)
            {
                SelectedProductList = AvailableProductLists.First();
            }
        }

        #endregion // Constructors

        #region Data

        private Action _closeAction = null; // Set only for the ProductListWindow. Need to pass it on to the product list UC.

        private BindingList<ProductListInfoViewModel> _availableProductLists;

        private ProductListInfoViewModel _selectedProductList;

        #endregion // Data

        #region Public accessors/mutators

        /// <summary>
        /// Forwards a new value to the existing child, and SelectedProductList passes it to
        /// children built later, so the order of setting this and selecting a list does not matter.
        /// </summary>
        public Action CloseAction
        {
            get { return _closeAction; }
            set 
            {
                _closeAction = value;
                if (this.ProductListViewModel != null)
                {
                    this.ProductListViewModel.CloseAction = _closeAction;
                }
            }
        }

        public BindingList<ProductListInfoViewModel> AvailableProductLists
        {
            get
            {
                return _availableProductLists;
            }
            set
            {
                _availableProductLists = value;
                OnPropertyChanged("AvailableProductLists");
            }
        }

        public ProductListInfoViewModel SelectedProductList
        {
            get
            {
                return _selectedProductList;
            }
            set
            {
                // Picking the same item again does nothing, so the loaded list keeps its filter
                // and page state.
                if (_selectedProductList != value)
                {
                    _selectedProductList = value;
                    OnPropertyChanged("SelectedProductList");

                    // A null selection, or one with an empty backend name, clears the child
                    // instead of loading a list.
                    if (_selectedProductList != null && !string.IsNullOrEmpty(_selectedProductList.BackendName))
                    {
                        // Create a new product list and bind it to the control
                        this.ProductListViewModel = new ProductListViewModel(_dataAccess, _selectedProductList.BackendName);
                        // The child's close action is set at creation, because a close action
                        // assigned earlier would otherwise never reach it.
                        this.ProductListViewModel.CloseAction = CloseAction;
                    }
                    else
                    {
                        this.ProductListViewModel = null;
                    }
                    // Raised after both branches, because the private setter of
                    // ProductListViewModel raises no notification of its own.
                    OnPropertyChanged("ProductListViewModel");
                }
            }
        }

        public ProductListViewModel ProductListViewModel
        {
            get;
            private set;
        }

        #endregion // Public accessors/mutators
    }

    /// <summary>
    /// Wraps one ProductListInfo together with the group rank the selector computed for it, so the
    /// selector can sort by both.
    /// </summary>
    public class ProductListInfoViewModel : BaseViewModel
    {
        #region Constructors

        public ProductListInfoViewModel(ProductListInfo info, int groupOrder)
        {
            Info = info;
            GroupOrder = groupOrder;
        }

        #endregion // Constructors

        #region Data

        /// <summary>
        /// The starting value of 1 is always replaced by the constructor's groupOrder.
        /// </summary>
        private int _groupOrder = 1;

        #endregion // Data

        #region Public accessors/mutators

        public ProductListInfo Info
        {
            get;
            private set;
        }

        public string DisplayName
        {
            get
            {
                // The "{0}" slot becomes "Group - " or nothing; group "X" and name "Y" give "X -
                // Y", and no group gives just "Y".
                string displayName = "{0}" + Info.DisplayName;
                if (!string.IsNullOrWhiteSpace(Info.GroupName))
                {
                    displayName = string.Format(displayName, Info.GroupName + " - ");
                }
                else
                {
                    displayName = string.Format(displayName, "");
                }
                return displayName;
            }
        }

        public string BackendName
        {
            get
            {
                return Info.BackendName;
            }
        }

        public int GroupOrder
        {
            get
            {
                return _groupOrder;
            }
            set
            {
                _groupOrder = value;
                OnPropertyChanged("GroupOrder");
            }
        }

        public int DisplayOrder
        {
            get
            {
                return Info.DisplayOrder;
            }
        }

        #endregion // Public accessors/mutators
    }

    /// <summary>
    /// One loaded product list: its questions, its tiles with visibility flags, the paging over the
    /// visible tiles, the search text and the tile the user picked.
    /// </summary>
    public class ProductListViewModel : BaseViewModel
    {
        #region Constructors

        public ProductListViewModel(MultiBrandDataAccess dataAccess, string productListBackendName)
        {
            // The previous override cursor is saved and restored in finally, so a failed load
            // still puts back the cursor it replaced.
            Cursor currentCursor = Mouse.OverrideCursor;
            try
            {
                Mouse.OverrideCursor = Cursors.Wait;

                this._dataAccess = dataAccess;
                _productListBackendName = productListBackendName;
                MultiBrandProductListQuestionList questions = null;
                // LoadProductList fills questions and _sourceTiles through out parameters. Both of
                // them must be set before the view models below are built over them.
                BusinessLogicProductLists.LoadProductList(
                    dataAccess, productListBackendName, out questions, out _sourceTiles);

                // Built before ApplyFilters below, which reads Questions.AllQuestions.
                Questions = new ProductListQuestionListViewModel(questions);

                BindingList<ProductListTileViewModel> tiles = new BindingList<ProductListTileViewModel>();
                // One view model per source tile, in source order; ApplyFilters later matches them
                // to results by SourceTile.CombinedId.
                foreach (MultiBrandProductListTile tile in _sourceTiles)
                {
                    tiles.Add(new ProductListTileViewModel(tile));
                }
                Tiles = tiles;

                // Sets the first visibility flags, pages and answer tile counts, with the search
                // string still null.
                ApplyFilters();
            }
            finally
            {
                Mouse.OverrideCursor = currentCursor;
            }
        }

        #endregion // Constructors

        #region Data

        /// <summary>
        /// Passed again to every filter call and to GetSelections, so it must stay the name this
        /// list was loaded with.
        /// </summary>
        private string _productListBackendName = string.Empty;

        private Action _closeAction = null; // Set only for the ProductListWindow.

        private MultiBrandProductListTileList _sourceTiles = null;

        private MultiBrandDataAccess _dataAccess = null;

        // Paging commands and data
        private ICommand _goToPreviousPageCommand;
        private ICommand _goToNextPageCommand;
        private IReadOnlyList<ProductListTileViewModel> _tilesForPage;
        private int _pageCount = 1;
        private int _currentPage = 1;
        private int _visibleTileCount = 1; // number of visible tiles in the entire list
        private string _pagingText;

        private ICommand _updateFilterCommand;
        private string _searchString;

        private ICommand _selectTileCommand;
        /// <summary>
        /// Set only by DoSelectTile; it stays null until a tile is chosen, and GetSelections
        /// handles that case.
        /// </summary>
        private MultiBrandProductListTile _selectedTile;

        // Questions
        private ProductListQuestionListViewModel _questions;

        // Tiles
        private BindingList<ProductListTileViewModel> _tiles;

        #endregion // Data

        #region Public accessors/mutators


        public Action CloseAction
        {
            get { return _closeAction; }
            set { _closeAction = value; }
        }

        #region Paging

        public int PageCount
        {
            get { return _pageCount; }
            private set
            {
                if (_pageCount != value)
                {
                    _pageCount = value;
                    OnPropertyChanged("PageCount");
                }
            }
        }

        /// <summary>
        /// Page numbers are 1-based; UpdatePaging resets this to 1 when no tiles are visible.
        /// </summary>
        public int CurrentPageNumber
        {
            get { return _currentPage; }
            private set
            {
                if (_currentPage != value)
                {
                    _currentPage = value;
                    OnPropertyChanged("CurrentPageNumber");
                }
            }
        }

        public int VisibleTileCount // number of visible tiles
        {
            get { return _visibleTileCount; }
            private set
            {
                if (_visibleTileCount != value)
                {
                    _visibleTileCount = value;
                    OnPropertyChanged("VisibleTileCount");
                }
            }
        }

        #region GoToPreviousPage

        public ICommand GoToPreviousPage
        {
            get
            {
                if(_goToPreviousPageCommand == null)
                {
                    _goToPreviousPageCommand = new RelayCommand(DoGoToPreviousPage, CanGoToPreviousPage);
                }
                return _goToPreviousPageCommand;
            }
        }

        public Boolean CanGoToPreviousPage()
        {
            return _currentPage > 1;
        }

        public void DoGoToPreviousPage()
        {
            if (CanGoToPreviousPage())
            {
                // The page number changes first so that UpdatePaging slices the new page;
                // UpdatePaging then takes the page number PageMe reports back.
                CurrentPageNumber -= 1;
                UpdatePaging();
            }
        }

        #endregion // GoToPreviousPage

        #region GoToNextPage

        public ICommand GoToNextPage
        {
            get
            {
                if (_goToNextPageCommand == null)
                {
                    _goToNextPageCommand = new RelayCommand(DoGoToNextPage, CanGoToNextPage);
                }
                return _goToNextPageCommand;
            }
        }

        public Boolean CanGoToNextPage()
        {
            // When no tiles are visible PageCount is 1, so this is false and the next command is
            // disabled.
            return CurrentPageNumber < PageCount;
        }

        public void DoGoToNextPage()
        {
            if (CanGoToNextPage())
            {
                CurrentPageNumber += 1;
                UpdatePaging();
            }
        }

        #endregion // GoToNextPage

        public IReadOnlyList<ProductListTileViewModel> TilesForPage
        {
            get { return _tilesForPage; }
            private set
            {
                if (_tilesForPage != value)
                {
                    _tilesForPage = value;
                    OnPropertyChanged("TilesForPage");
                }
            }
        }

        public string PagingText
        {
            get { return _pagingText; }
            private set
            {
                if (_pagingText != value)
                {
                    _pagingText = value;
                    OnPropertyChanged("PagingText");
                }
            }
        }

        /// <summary>
        /// Rebuilds every paging property from the IsVisible flags that ApplyFilters sets, keeping
        /// the current page number as the starting point.
        /// </summary>
        private void UpdatePaging()
        {
            // Tiles may still be null, which the null-conditional turns into a null list handled
            // just below.
            List<ProductListTileViewModel> visibleTilesViewModels = Tiles?.Where((x) => x.IsVisible)?.ToList();

            // With nothing visible, the page shows nothing and the counters read 0 tiles on page 1
            // of 1.
            if (visibleTilesViewModels == null || visibleTilesViewModels.Count == 0)
            {
                VisibleTileCount = 0;
                TilesForPage = null;
                PageCount = 1;
                CurrentPageNumber = 1;
            }
            else
            {
                VisibleTileCount = visibleTilesViewModels.Count;
                int pageCount, currentPage, startIndex;
                // PageMe's reported page count and page number replace the stored ones, and its
                // startIndex is not used.
                TilesForPage = visibleTilesViewModels.PageMe(
                    pageSize: 50, currentPageNumber: CurrentPageNumber, 
                    pageCount: out pageCount, currentPage: out currentPage, startIndex: out startIndex);
                PageCount = pageCount;
                CurrentPageNumber = currentPage;
            }

            // Example: with no visible tiles the format arguments are 0, 1 and 1.
            PagingText = string.Format(Strings.ProductListTilePagingText, VisibleTileCount, CurrentPageNumber, PageCount);
        }

        #endregion // Paging

        #region UpdateFilter

        public ICommand UpdateFilter
        {
            get
            {
                if(_updateFilterCommand == null)
                {
                    _updateFilterCommand = new RelayCommand(ApplyFilters, CanUpdateFilter);
                }
                return _updateFilterCommand;
            }
        }

        /// <summary>
        /// Always true, so the filter command is always enabled.
        /// </summary>
        private Boolean CanUpdateFilter()
        {
            return true;
        }

        /// <summary>
        /// Asks the business layer for the CombinedIds of tiles that match the source questions and
        /// search string, then sets each tile's visibility, repages, and refreshes the answer
        /// labels.
        /// </summary>
        private void ApplyFilters()
        {
            Cursor currentCursor = Mouse.OverrideCursor;
            try
            {
                Mouse.OverrideCursor = Cursors.Wait;
                HashSet<int> matchingTileIds = BusinessLogicProductLists.ApplyFiltersAndPopulateProductListTileCounts(
                    _dataAccess, _productListBackendName, _sourceTiles, Questions.AllQuestions, _searchString);

                foreach (ProductListTileViewModel tileViewModel in Tiles)
                {
                    // A null result shows every tile, while an empty set hides them all.
                    tileViewModel.IsVisible = (matchingTileIds == null || matchingTileIds.Contains(tileViewModel.SourceTile.CombinedId));
                }

                // Must run after the visibility loop, since paging counts only visible tiles; the
                // current page is not reset to 1.
                UpdatePaging();
                // Raises DisplayName on every answer, so each label shows its AssociatedTileCount
                // again after filtering.
                foreach (ProductListQuestionViewModel question in Questions)
                {
                    foreach(ProductListAnswerViewModel answer in question.Answers)
                    {
                        answer.OnAssociatedTileCountChanged();
                    }
                }
            }
            finally
            {
                Mouse.OverrideCursor = currentCursor;
            }
        }

        /// <summary>
        /// Each change of text reruns the whole filter at once; setting the same text again does
        /// nothing.
        /// </summary>
        public string SearchString
        {
            get { return _searchString; }
            set
            {
                if (_searchString != value)
                {
                    _searchString = value;
                    OnPropertyChanged("SearchString");
                    ApplyFilters();
                }
            }
        }

        #endregion // UpdateFilter

        #region SelectTile

        public ICommand SelectTile
        {
            get
            {
                if (_selectTileCommand == null)
                {
                    _selectTileCommand = new RelayCommand<ProductListTileViewModel>(DoSelectTile, CanSelectTile);
                }
                return _selectTileCommand;
            }
        }

        public Boolean CanSelectTile(ProductListTileViewModel selectedTile)
        {
            return true;
        }

        public MultiBrandProductListTile SelectedTile
        {
            get { return _selectedTile; }
        }

        /// <summary>
        /// Stores the chosen source tile, then closes the host through the close action if one was
        /// given; without one the choice is only stored.
        /// </summary>
        public void DoSelectTile(ProductListTileViewModel selectedTile)
        {
            _selectedTile = selectedTile.SourceTile;
            if (_closeAction != null)
            {
                _closeAction();
            }
        }

        #endregion // SelectTile

        public ProductListQuestionListViewModel Questions
        {
            get
            {
                return _questions;
            }
            private set
            {
                _questions = value;
                OnPropertyChanged("Questions");
            }
        }

        public BindingList<ProductListTileViewModel> Tiles
        {
            get
            {
                return _tiles;
            }
            private set
            {
                _tiles = value;
                OnPropertyChanged("Tiles");
            }
        }

        /// <summary>
        /// With no tile chosen, the brand id is -1 and the tile names are null; the answers come
        /// from the source questions.
        /// </summary>
        public ProductListSelections GetSelections()
        {
            ProductListSelectionParameters parms = new ProductListSelectionParameters()
            {
                ProductListBackendName = _productListBackendName,
                ProductListSearchText = SearchString,
                ProductListTileBackendName = SelectedTile?.BackendName,
                ProductListTileBrandID = (SelectedTile == null ? -1 : SelectedTile.ImageBrandId),
                ProductListTileDisplayName = SelectedTile?.DisplayName,
                SelectedAnswers = Questions.GetSelectedQuestionAnswerNames()
            };

            return BusinessLogicProductLists.LoadProductListSelections(parms, _dataAccess);
        }

        #endregion // Public accessors/mutators
    }

    /// <summary>
    /// Binding list of question view models that also keeps the source question list, which
    /// filtering and GetSelectedQuestionAnswerNames read.
    /// </summary>
    public class ProductListQuestionListViewModel : BindingList<ProductListQuestionViewModel>
    {
        #region Constructors

        public ProductListQuestionListViewModel(MultiBrandProductListQuestionList questions)
        {
            _sourceQuestions = questions;

            // A null or empty source leaves the list empty, and AllQuestions still returns that
            // source as it was given.
            if (_sourceQuestions != null && _sourceQuestions.Count > 0)
            {
                foreach (MultiBrandProductListQuestion question in _sourceQuestions)
                {
                    Add(new ProductListQuestionViewModel(question));
                }
            }
        }

        #endregion // Constructors

        #region Data

        private MultiBrandProductListQuestionList _sourceQuestions;

        #endregion // Data

        #region Public accessors/mutators

        public IReadOnlyList<ProductListSelectedAnswer> GetSelectedQuestionAnswerNames()
        {
            // Reads from the source questions, so it reflects every IsChecked value written
            // through the answer view models.
            return this.AllQuestions.GetSelectedQuestionAnswerNames(-1);
        }

        public MultiBrandProductListQuestionList AllQuestions
        {
            get
            {
                return _sourceQuestions;
            }
        }

        #endregion // Public accessors/mutators
    }

    public class ProductListQuestionViewModel : BaseViewModel
    {
        #region Constructors

        public ProductListQuestionViewModel(MultiBrandProductListQuestion sourceQuestion)
        {
            _sourceQuestion = sourceQuestion;
            // A null question leaves Answers null.
            if (_sourceQuestion != null)
            {
                Answers = new ProductListAnswerListViewModel(_sourceQuestion.Answers);
            }
        }

        #endregion // Constructors

        #region Data

        private MultiBrandProductListQuestion _sourceQuestion;

        #endregion // Data

        #region Public accessors/mutators

        public MultiBrandProductListQuestion SourceQuestion
        {
            get { return _sourceQuestion; }
        }

        /// <summary>
        /// Getter-only, so it is set only by the constructor above.
        /// </summary>
        public ProductListAnswerListViewModel Answers
        {
            get;
        }

        public string BackendName
        {
            get
            {
                return _sourceQuestion.BackendName;
            }
        }

        public string DisplayName
        {
            get
            {
                return _sourceQuestion.DisplayName;
            }
        }

        public int Order
        {
            get
            {
                return _sourceQuestion.DisplayOrder;
            }
        }

        #endregion // Public accessors/mutators
    }

    public class ProductListAnswerListViewModel : BindingList<ProductListAnswerViewModel>
    {
        #region Constructors

        public ProductListAnswerListViewModel(MultiBrandProductListAnswerList answers)
        {
            _sourceAnswers = answers;

            if (_sourceAnswers != null && _sourceAnswers.Count > 0)
            {
                foreach (MultiBrandProductListAnswer answer in _sourceAnswers)
                {
                    Add(new ProductListAnswerViewModel(answer));
                }
            }
        }

        #endregion // Constructors

        #region Data

        private MultiBrandProductListAnswerList _sourceAnswers;


        #endregion // Data
    }

    public class ProductListAnswerViewModel : BaseViewModel
    {
        #region Constructors

        public ProductListAnswerViewModel(MultiBrandProductListAnswer answer)
        {
            _answer = answer;
        }

        #endregion // Constructors

        #region Data

        private MultiBrandProductListAnswer _answer;

        #endregion // Data

        #region Public accessors/mutators

        public MultiBrandProductListAnswer Answer
        {
            get
            {
                return _answer;
            }
        }

        public int Order
        {
            get
            {
                return _answer.DisplayOrder;
            }
        }

        public string BackendName
        {
            get
            {
                return _answer.BackendName;
            }
        }

        public string DisplayName
        {
            get
            {
                // Uses the resource format with the answer name and its AssociatedTileCount;
                // ApplyFilters raises a change for this through OnAssociatedTileCountChanged.
                return string.Format(Strings.ProductListAnswerNameAndTileCount, _answer.DisplayName, _answer.AssociatedTileCount);
            }
        }

        public Boolean IsChecked
        {
            get
            {
                return _answer.IsSelected;
            }
            set
            {
                // Writes straight into the source answer. The tiles are not filtered again until
                // UpdateFilter or a change of the search text runs ApplyFilters.
                if (_answer.IsSelected != value)
                {
                    _answer.IsSelected = value;
                    OnPropertyChanged("IsChecked");
                }
            }
        }

        /// <summary>
        /// Called by ApplyFilters after filtering so bound labels fetch the new tile count.
        /// </summary>
        internal void OnAssociatedTileCountChanged()
        {
            OnPropertyChanged("DisplayName");
        }

        #endregion // Public accessors/mutators
    }

    /// <summary>
    /// Exposes one source tile to the view, together with its visibility flag and a cached check
    /// that its image file exists.
    /// </summary>
    public class ProductListTileViewModel : BaseViewModel
    {
        #region Constructors

        public ProductListTileViewModel(MultiBrandProductListTile sourceTile)
        {
            _sourceTile = sourceTile;
        }

        #endregion // Constructors

        #region Data

        private MultiBrandProductListTile _sourceTile;

        /// <summary>
        /// Null means the disk has not been checked yet. The first ImageFullPath read checks once
        /// and keeps the answer, so a file added later is not seen by this view model.
        /// </summary>
        private bool? _imageFullPathExists = null;
        private bool _isVisible = true;

        #endregion // Data

        #region Public accessors/mutators

        public MultiBrandProductListTile SourceTile
        {
            get { return _sourceTile; }
        }

        public string BackendName
        {
            get
            {
                return _sourceTile.BackendName;
            }
        }

        public string DisplayName
        {
            get
            {
                return _sourceTile.DisplayName;
            }
        }

        public string Header
        {
            get
            {
                return _sourceTile.Header;
            }
        }

        public string Description
        {
            get
            {
                return _sourceTile.Description;
            }
        }

        public string InfoLinkURL
        {
            get
            {
                return _sourceTile.InfoLinkURL;
            }
        }

        public string ImageRelativePath
        {
            get
            {
                return _sourceTile.ImageRelativePath;
            }
        }

        public int ImageBrandId
        {
            get
            {
                return _sourceTile.ImageBrandId;
            }
        }

        public string ImageFullPath
        {
            get
            {
                // Blank paths are ruled out first, so File.Exists is only called with a real path.
                if (_imageFullPathExists == null)
                {
                    _imageFullPathExists = (string.IsNullOrWhiteSpace(_sourceTile.ImageFullPath) == false &&
                        System.IO.File.Exists(_sourceTile.ImageFullPath));
                }
                if (_imageFullPathExists == true)
                {
                    return _sourceTile.ImageFullPath;
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// True only when the path was non-blank and the file existed when first checked.
        /// </summary>
        public Boolean HasImageFile
        {
            get
            {
                return string.IsNullOrEmpty(ImageFullPath) == false;
            }
        }

        /// <summary>
        /// Raises no change notification, so the view follows TilesForPage rather than this flag.
        /// </summary>
        public Boolean IsVisible
        {
            get
            {
                return _isVisible;
            }
            set
            {
                if (_isVisible != value)
                {
                    _isVisible = value;
                }
            }
        }

        #endregion // Public accessors/mutators
    }
}
