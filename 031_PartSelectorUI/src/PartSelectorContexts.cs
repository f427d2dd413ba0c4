/*
 * Provides the view models behind the part selector screens. BasePartSelectorContext holds the
 * price-visibility and fractional-quantity flags and raises change notifications for them.
 * PartSelectorMainContext adds tree and text filtering over a full part list and keeps a
 * collection of parts the user has added. EditLineContext wraps a single part for editing. The
 * main context rebuilds FilteredParts from UnfilteredParts each time FilterPartsCommand runs, and
 * AddPart's collection handler keeps the count properties current until Dispose detaches it.
 */
using ZALDETIA.CommonLibrary.WPF;
using ZALDETIA.PartsConfigurator;
using PartSelectorUI.resources;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Input;

namespace PartSelectorUI
{
	/// <summary>
	/// This class defines the base set of shared properties that both the part list and edit line contexts use.
	/// </summary>
	public class BasePartSelectorContext : INotifyPropertyChanged
	{
		private bool _alwaysHidePrice;
		private bool _enableFractionalQuantity;
		private bool _hidePrice;
		private bool _hidePriceInGrid;

		public event PropertyChangedEventHandler PropertyChanged;

		#region Properties

		public bool AlwaysHidePrice
		{
			get
			{
				return _alwaysHidePrice;
			}
			set
			{
				_alwaysHidePrice = value;
				OnPropertyChanged(nameof(AlwaysHidePrice));
			}
		}


		public bool EnableFractionalQuantity
		{
			get
			{
				return _enableFractionalQuantity;
			}
			set
			{
				_enableFractionalQuantity = value;
				OnPropertyChanged(nameof(EnableFractionalQuantity));
			}
		}

		/// <summary>
		/// This hides the selected item's price from the user
		/// </summary>
		public bool HidePrice
		{
			get
			{
				// The price is hidden when either the per-selection flag or AlwaysHidePrice is
				// set, so setting HidePrice to false has no effect while AlwaysHidePrice is true.
				return _hidePrice || AlwaysHidePrice;
			}
			set
			{
				_hidePrice = value;
				OnPropertyChanged(nameof(HidePrice));
				// HidePriceInGrid is derived from HidePrice, so bindings on it must be told to
				// re-read as well.
				OnPropertyChanged(nameof(HidePriceInGrid));
			}
		}


		/// <summary>
		/// Instead of hide the price from the user, this  indicates whether the price should not be displayed in the data grids only
		/// </summary>
		public bool HidePriceInGrid
		{
			get
			{
				// Hiding the price everywhere implies hiding it in the grids; for example,
				// HidePrice true with the grid flag false still yields true.
				return HidePrice || _hidePriceInGrid;
			}
			set
			{
				_hidePriceInGrid = value;

				OnPropertyChanged(nameof(HidePriceInGrid));
			}
		}


		#endregion Properties

		protected virtual void OnPropertyChanged(string propertyName)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}
	}

	/// <summary>
	/// The view model underneath the Part List (multiple part) view.
	/// </summary>
	public class PartSelectorMainContext : BasePartSelectorContext, System.IDisposable
	{
		private ICommand _acceptCommand;
		private ICommand _removePartCommand;
		private string _partsImagePath = string.Empty;
		private PartsViewModel _partsAdded;
		private PartViewModel _selectedAddedPart;
		private ICommand _filterPartsCommand;
		private string _partNumberFilter = string.Empty;
		private string _partDescriptionFilter = string.Empty;
		private PartViewModel _selectedPart;
		/// <summary>
		/// Master list; FilterParts reads it and never changes it, writing its matches into a new
		/// FilteredParts collection.
		/// </summary>
		private PartsViewModel _unfilteredParts;
		private PartsViewModel _filteredParts;

		#region Properties

		/// <summary>
		/// Wrapped copies of the tree given to the constructor; FilterParts walks them recursively
		/// to find checked nodes.
		/// </summary>
		public List<PartTreeNodeViewModel> TreeNodes { get; private set; }

		#region PartsAdded

		public ICommand AcceptCommand
		{
			get
			{
				if (_acceptCommand == null)
					_acceptCommand = new RelayCommand(Accept, CanAccept);

				return _acceptCommand;
			}
		}

		public bool CanAccept()
		{
			// Accepting needs at least one added part and no added part reporting validation
			// errors; with a null or empty collection it returns false.
			if (HasPartsAdded)
			{
				bool hasError = false;
				foreach (PartViewModel part in PartsAdded)
				{
					if (part.HasErrors)
					{
						hasError = true;
						break;
					}
				}
				return !hasError;
			}

			return false;
		}

		public void Accept()
		{

		}

		public bool HasPartsAdded
		{
			get
			{
				if (PartsAdded != null && PartsAdded.Count > 0)
					return true;
				return false;
			}
		}

		public string NumberOfPartsAdded
		{
			get
			{
				if (PartsAdded != null && PartsAdded.Count > 0)
					return string.Format(Strings.PartsAdded, PartsAdded.Count);
				// When no collection exists yet, the text is still formatted, using a count of
				// zero.
				return string.Format(Strings.PartsAdded, 0);
			}
		}

		public void AddPart(PartViewModel partToAdd)
		{
			// The collection is created with an empty list on the first add, and its
			// CollectionChanged handler is attached here so that adds and removes refresh
			// HasPartsAdded and NumberOfPartsAdded.
			if (PartsAdded == null)
			{
				PartsAdded = new PartsViewModel(new List<Part>(), _partsImagePath, EnableFractionalQuantity);
				PartsAdded.CollectionChanged += PartsAdded_CollectionChanged;
			}

			PartsAdded.Add(partToAdd);
		}

		private void PartsAdded_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
		{
			OnPropertyChanged(nameof(HasPartsAdded));
			OnPropertyChanged(nameof(NumberOfPartsAdded));
		}

		public ICommand RemovePartCommand
		{
			get
			{
				if (_removePartCommand == null)
					_removePartCommand = new RelayCommand(RemovePart, CanRemovePart);

				return _removePartCommand;
			}
		}

		public bool CanRemovePart()
		{
			return true;
		}

		public void RemovePart()
		{
			// Does nothing before the first AddPart; otherwise it removes the row currently
			// selected in the added-parts list.
			if (PartsAdded != null)
				PartsAdded.Remove(SelectedAddedPart);
		}

		public PartsViewModel PartsAdded
		{
			get
			{
				return _partsAdded;
			}
			set
			{
				_partsAdded = value;
				OnPropertyChanged(nameof(PartsAdded));
				OnPropertyChanged(nameof(HasPartsAdded));
				OnPropertyChanged(nameof(NumberOfPartsAdded));
			}
		}

		public PartViewModel SelectedAddedPart
		{
			get
			{
				return _selectedAddedPart;
			}
			set
			{
				_selectedAddedPart = value;
				OnPropertyChanged(nameof(SelectedAddedPart));
			}
		}

		#endregion 

		#region Filter

		public ICommand FilterPartsCommand
		{
			get
			{
				if (_filterPartsCommand == null)
					_filterPartsCommand = new RelayCommand(FilterParts, CanFilterParts);

				return _filterPartsCommand;
			}
		}
	
		public bool CanFilterParts()
		{
			return true;
		}

		public void FilterParts()
		{
			// A new collection is built on every run and swapped in at the end, so the previous
			// results are never edited in place.
			PartsViewModel filteredParts = new PartsViewModel(new List<Part>(), _partsImagePath, EnableFractionalQuantity);
			bool hasCheckedNode = false;

			//Get selected part Ids from Tree checked item, they could also be children with checked items too since a
			//parent is checked when they check every child
			HashSet<int> selectedPartIds = GetPartIdsForCheckedTrees(TreeNodes, out hasCheckedNode);

			//Filter across part number and description
			foreach (var part in UnfilteredParts)
			{
				bool isPartMatch = true;

				if (!string.IsNullOrWhiteSpace(PartNumberFilter))
				{
					// The filter is known not to be blank here, so reading its first and last
					// characters stays in range.
					char firstChar = PartNumberFilter[0];
					char lastChar = PartNumberFilter[PartNumberFilter.Length - 1];

					// A value wrapped in double quotes and longer than two characters means an
					// exact, case-sensitive match on the text between the quotes. For example,
					// "AB-12" with quotes matches only AB-12, while AB-12 without quotes also
					// matches ab-12X. A value of just two quotes goes to the contains search.
					if (firstChar.Equals('\"') && lastChar.Equals('\"') && PartNumberFilter.Length > 2)
					{
						//Exact search
						string search = PartNumberFilter.Substring(1, PartNumberFilter.Length - 2);
						if (part.PartNumber.Equals(search))
							isPartMatch = true;
						else
							isPartMatch = false;
					}
					else
					{
						//Contains search
						if (part.PartNumber.IndexOf(PartNumberFilter, System.StringComparison.OrdinalIgnoreCase) >= 0)
							isPartMatch = true;
						else
							isPartMatch = false;
					}
				}

				// The description test runs only if the part number passed, and it uses the same
				// quoted-exact versus case-insensitive contains rules.
				if (isPartMatch && !string.IsNullOrWhiteSpace(PartDescriptionFilter))
				{
					char firstChar = PartDescriptionFilter[0];
					char lastChar = PartDescriptionFilter[PartDescriptionFilter.Length - 1];

					if (firstChar.Equals('\"') && lastChar.Equals('\"') && PartDescriptionFilter.Length > 2)
					{
						//Exact search
						string search = PartDescriptionFilter.Substring(1, PartDescriptionFilter.Length - 2);
						if (part.Description.Equals(search))
							isPartMatch = true;
						else
							isPartMatch = false;
					}
					else
					{
						//Contains search
						if (part.Description.IndexOf(PartDescriptionFilter, System.StringComparison.OrdinalIgnoreCase) >= 0)
							isPartMatch = true;
						else
							isPartMatch = false;
					}
				}

				// Tree rule: with no node checked anywhere, every text match passes; with checked
				// nodes, the part ID must be among their collected IDs; checked nodes that supply
				// no IDs leave the set empty, so no part passes.
				if (isPartMatch && selectedPartIds.Count == 0 && !hasCheckedNode)
				{
					//Nothing is checked so all parts are selectable
					isPartMatch = true;
				}
				else if (isPartMatch && selectedPartIds.Count > 0)
				{
					//part must be inside of the selected trees
					if (selectedPartIds.Contains(part.PartID))
						isPartMatch = true;
					else
						isPartMatch = false;
				}
				else
					isPartMatch = false;

				if (isPartMatch)
					filteredParts.Add(part);
			}

			//Update the parts
			FilteredParts = filteredParts;
		}

		/// <summary>
		/// Recursively collects the PartIds of every checked node at any depth and reports through
		/// hasCheckedNode whether any node at this level or below is checked. Children of unchecked
		/// nodes are still visited, so checking one leaf filters to that leaf's parts; IDs shared
		/// between nodes are merged by the HashSet.
		/// </summary>
		private HashSet<int> GetPartIdsForCheckedTrees(List<PartTreeNodeViewModel> treeNodes, out bool hasCheckedNode)
		{
			HashSet<int> partIds = new HashSet<int>();
			hasCheckedNode = false;


			foreach (var treeNode in treeNodes)
			{
				if (treeNode.IsChecked)
				{
					hasCheckedNode = true;
					foreach (var partId in treeNode.PartIds)
						partIds.Add(partId);
				}

				bool childHasChecked = false;
				HashSet<int> childPartIds = GetPartIdsForCheckedTrees(treeNode.ChildNodes, out childHasChecked);
				hasCheckedNode = hasCheckedNode || childHasChecked;

				foreach (var childPartId in childPartIds)
					partIds.Add(childPartId);
			}

			return partIds;
		}

		#endregion 

		#region Filter dependency properties

		/// <summary>
		/// Part number filter
		/// </summary>
		public string PartNumberFilter
		{
			get
			{
				return _partNumberFilter;
			}
			set
			{
				_partNumberFilter = value;
				OnPropertyChanged(nameof(PartNumberFilter));
			}
		}

		/// <summary>
		/// Part description filter
		/// </summary>
		public string PartDescriptionFilter
		{
			get
			{
				return _partDescriptionFilter;
			}
			set
			{
				_partDescriptionFilter = value;
				OnPropertyChanged(nameof(PartDescriptionFilter));
			}
		}

		#endregion

		#region Non command dependecy properties

		public PartViewModel SelectedPart
		{
			get
			{
				return _selectedPart;
			}
			set
			{
				_selectedPart = value;
				OnPropertyChanged(nameof(SelectedPart));
			}
		}

		/// <summary>
		/// Contains all parts before filtering.
		/// </summary>
		public PartsViewModel UnfilteredParts
		{
			get
			{
				return _unfilteredParts;
			}
			set
			{
				_unfilteredParts = value;
				OnPropertyChanged(nameof(UnfilteredParts));
			}
		}

		/// <summary>
		/// Contains the parts that match the current filters.
		/// </summary>
		public PartsViewModel FilteredParts
		{
			get
			{
				return _filteredParts;
			}
			set
			{
				_filteredParts = value;
				OnPropertyChanged(nameof(FilteredParts));
			}
		}

		/// <summary>
		/// The per-session price option is offered only when prices are not hidden permanently.
		/// </summary>
		public bool ShowPriceOption
		{
			get
			{
				return !AlwaysHidePrice;
			}
		}

		#endregion  


		#endregion

		public PartSelectorMainContext(List<Part> unfilteredParts, List<PartTreeNode> treeNodes, bool alwaysHidePrice, bool hidePriceInGrid, string partsImagePath, bool enableFractionalQuantity)
		{
			AlwaysHidePrice = alwaysHidePrice;
			HidePriceInGrid = hidePriceInGrid;
			TreeNodes = new List<PartTreeNodeViewModel>();
			_partsImagePath = partsImagePath;
			EnableFractionalQuantity = enableFractionalQuantity;

			if (treeNodes != null)
			{
				// A null tree list leaves TreeNodes empty, which FilterParts treats as nothing
				// checked.
				foreach (var treeNode in treeNodes)
					TreeNodes.Add(new PartTreeNodeViewModel(treeNode));
			}

			// Two PartsViewModel instances are built from the same list, so FilteredParts shows
			// every part until the first filter run.
			UnfilteredParts = new PartsViewModel(unfilteredParts, partsImagePath, enableFractionalQuantity);
			FilteredParts = new PartsViewModel(unfilteredParts, partsImagePath, enableFractionalQuantity);
		}

		#region IDisposable implementation

		public void Dispose()
		{
			// Detaches the handler added in AddPart; if no part was ever added, there is nothing
			// to detach.
			if (PartsAdded != null)
				PartsAdded.CollectionChanged -= PartsAdded_CollectionChanged;
		}

		#endregion       
	}

	/// <summary>
	/// View model for editing one part line: it wraps the given Part in a PartViewModel, and
	/// EditLine reads the result back through SelectedPart.UpdatedPart.
	/// </summary>
	public class EditLineContext : BasePartSelectorContext
	{
		private ICommand _acceptCommand;
		private PartViewModel _selectedPart;

		#region Properties

		public ICommand AcceptCommand
		{
			get
			{
				if (_acceptCommand == null)
					_acceptCommand = new RelayCommand(Accept, CanAccept);

				return _acceptCommand;
			}
		}

		public bool CanAccept()
		{
			// Accepting is blocked while the wrapped part reports validation errors.
			return !SelectedPart.HasErrors;
		}

		public void Accept()
		{

		}

		public PartViewModel SelectedPart
		{
			get
			{
				return _selectedPart;
			}
			set
			{
				// Set once by the constructor; no change notification is raised.
				_selectedPart = value;
			}
		}

		#endregion 

		public EditLineContext(string partsImagePath, Part selectedPart, bool alwaysHidePrice, bool enableFractionalQuantity)
		{
			AlwaysHidePrice = alwaysHidePrice;
			SelectedPart = new PartViewModel(selectedPart, partsImagePath, enableFractionalQuantity);
			// The flag is set before this context becomes the window's DataContext, so bindings
			// see it from the start.
			SelectedPart.InEditLineWorkflow = true;
			EnableFractionalQuantity = enableFractionalQuantity;
		}
	}
}
