using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.CustomUIFramework.Properties;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// Base region: holds named views with their active flags, its own event aggregator, and a
    /// behavior collection bound to this instance.
    /// </summary>
    internal class Region : IRegion, INotifyPropertyChanged
    {
        private IViewsCollection m_oActiveViews;
        private object m_oContext;
        private IRegionManager m_oRegionManager;
        private string m_sName;
        /// <summary>
        /// Each region has its own aggregator, separate from the bootstrapper's global one;
        /// RegionWrapper hands it out to clients.
        /// </summary>
        private readonly IEventAggregator m_oEventAggregator = new EventAggregator();
        private readonly IViewsCollection m_oViews = new ViewsCollection();

        /// <summary>
        /// Class constructor.
        /// </summary>
        public Region(IRegionManager regionManager) : this(regionManager, null) { }

        /// <summary>
        /// Class constructor.
        /// </summary>
        public Region(IRegionManager regionManager, object context)
        {
            if (regionManager == null)
                throw new ArgumentNullException(nameof(regionManager));

            // A null context is replaced by a new object, so Context is never null after
            // construction.
            m_oContext = context ?? new object();
            m_oRegionManager = regionManager;

            Behaviors = new RegionBehaviorCollection(this);
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Gets the behaviors for the region.
        /// </summary>
        public IRegionBehaviorCollection Behaviors { get; private set; }

        public object Context
        {
            get
            {
                return m_oContext;
            }

            set
            {
                // Compares by reference, and PropertyChanged is raised only on an actual change.
                if (m_oContext != value)
                {
                    m_oContext = value;
                    OnPropertyChanged(nameof(Context));
                }
            }
        }

        /// <summary>
        /// Gets or sets the name with which the region will be registered in the <see cref="RegionManager"/>.
        /// The name can be set only once. All subsequent attempts to change it will throw <see cref="InvalidOperationException"/>.
        /// </summary>
        public string Name
        {
            get
            {
                return m_sName;
            }

            set
            {
                // The name can be set only once. Assigning the same value again is allowed and
                // raises PropertyChanged again. Clearing a set name throws
                // InvalidOperationException, and a null or empty first value throws
                // ArgumentException.
                if (m_sName != null && m_sName != value)
                    throw new InvalidOperationException(string.Format(CultureInfo.CurrentCulture, Resources.CannotChangeRegionNameException, m_sName));

                if (string.IsNullOrEmpty(value))
                    throw new ArgumentException(Resources.RegionNameCannotBeEmptyException);

                m_sName = value;

                OnPropertyChanged(nameof(Name));
            }
        }

        public virtual IViewsCollection Views => m_oViews;

        public virtual IEventAggregator RegionEventAggregator => m_oEventAggregator;

        public virtual IViewsCollection ActiveViews
        {
            get
            {
                // Filled from the views that are active at that moment. Later reads return the
                // same collection until a view is added, removed, activated or deactivated.
                if (m_oActiveViews != null)
                    return m_oActiveViews;

                m_oActiveViews = new ViewsCollection();

                foreach (IItemMetadata metaData in m_oViews.Where(metaData => metaData.IsActive))
                    m_oActiveViews.AddItem(metaData);

                return m_oActiveViews;
            }
        }

        public IRegionManager RegionManager
        {
            get
            {
                return m_oRegionManager;
            }
            set
            {
                if (m_oRegionManager != value)
                {
                    m_oRegionManager = value;
                    OnPropertyChanged(nameof(RegionManager));
                }
            }
        }

        /// <summary>
        /// Adds a view to the collection, keeping the "active" state of the wrapped view.
        /// </summary>
        /// <param name="view">View to add to the collection.</param>
        /// <exception cref="ArgumentNullException"> An ArgumentNullException is thrown if view is null.
        /// </exception>
        public IRegionManager Add(IViewWrapper view)
        {
            if (view == null)
                throw new ArgumentNullException(nameof(view));


            return InnerAdd(view);
        }

        /// <summary>
        /// Removes a view from the <see cref="IRegion"/>.
        /// </summary>
        /// <param name="view">The view to remove. Type should be <see cref="ItemMetadata"/>.</param>
        /// <exception cref="ArgumentNullException">An ArgumentNullException is thrown if view is null.</exception>
        public virtual void Remove(object view)
        {
            // Takes an ItemMetadata and removes the stored entry that wraps the same Item
            // reference, not the passed metadata instance.
            var metaData = GetItemMetadataOrThrow(view);
            if (metaData is null)
                throw new ArgumentException(
                    string.Format(CultureInfo.CurrentCulture,
                    Resources.ViewCannotBeNull));

            m_oViews.RemoveItem(metaData);
            m_oActiveViews = null;
        }

        /// <summary>
        /// Activates a <paramref name="view"/> if it's not yet active in the <see cref="IRegion"/>.
        /// </summary>
        /// <param name="view">The view to activate. Type should be <see cref="ItemMetadata"/>.</param>
        /// <exception cref="ArgumentNullException">An ArgumentNullException is thrown if view is null.</exception>
        public virtual void Activate(object view)
        {
            var oMeta = GetItemMetadataOrThrow(view);
            // Changes the flag on the stored metadata, not on the passed instance. Changing
            // IsActive raises no MetadataChanged.
            if (!oMeta.IsActive)
                oMeta.IsActive = true;
            m_oActiveViews = null;
        }

        /// <summary>
        /// Deactivates a <paramref name="view"/> if it's active in the <see cref="IRegion"/>.
        /// </summary>
        /// <param name="view">The view to deactivate. Type should be <see cref="ItemMetadata"/>.</param>
        /// <exception cref="ArgumentNullException">An ArgumentNullException is thrown if view is null.</exception>
        public virtual void Deactivate(object view)
        {
            var oMeta = GetItemMetadataOrThrow(view);
            if (oMeta.IsActive)
                oMeta.IsActive = false;
            m_oActiveViews = null;
        }

        /// <summary>
        /// Obtains a named <paramref name="viewName"/> in <see cref="IRegion"/>.
        /// </summary>
        /// <param name="viewName">Named of item to find. If the item is null or is empty, it will throw an ArgumentException.</param>
        /// <returns>View with the matching name.</returns>
        public virtual object GetView(string viewName)
        {
            if (string.IsNullOrEmpty(viewName))
                throw new ArgumentException(string.Format(CultureInfo.CurrentCulture,
                    Resources.StringCannotBeNullOrEmpty,
                    nameof(viewName)));

            // Ordinal, case-sensitive name match. Returns the stored item, not its metadata, or
            // null when no view has that name.
            var oMeta = m_oViews.FirstOrDefault(x => x.Name == viewName);
            return oMeta == null
                ? null
                : oMeta.Item;
        }

        /// <summary>
        /// Helper method that inserts an already wrapped item into the ViewsCollection.
        /// </summary>
        /// <param name="view"> A wrapped IViewWrapper.</param>
        /// <returns> A RegionManager paired with the Region is returned.</returns>
        private IRegionManager InnerAdd(IViewWrapper view)
        {
            // Block the same exact view being added twice in this region
            if (m_oViews.FirstOrDefault(x => x.Item == view.Item) != null)
                throw new InvalidOperationException(string.Format(CultureInfo.CurrentCulture, Resources.RegionViewExistsException));

            // Block the same identical region being added twice with the same name
            if (string.IsNullOrEmpty(view.Name))
                throw new InvalidOperationException(string.Format(CultureInfo.CurrentUICulture, Resources.CannotAddViewWithoutAName));

            // View names must be unique within a region, compared ordinally. The item check above
            // compares object references, so two distinct but equal objects both pass it.
            if (m_oViews.FirstOrDefault(x => x.Name == view.Name) != null)
                throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, Resources.RegionViewNameExistsException, view.Name));

            try
            {
                // Stores a new metadata copy of the wrapper's item, name and active flag, so later
                // changes to the wrapper do not reach the region.
                m_oViews.AddItem(new ItemMetadata { IsActive = view.IsActive, Item = view.Item, Name = view.Name });
                m_oActiveViews = null;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }

            return m_oRegionManager;
        }

        /// <summary>
        /// Private helper method for getting an item metadata.
        /// </summary>
        /// <param name="view">The view in which to get the metaData from.</param>
        /// <returns><see cref="IItemMetadata"/> of the view</returns>
        private IItemMetadata GetItemMetadataOrThrow(object view)
        {
            if (view == null)
                throw new ArgumentNullException(nameof(view));

            // Only ItemMetadata is accepted. A raw view object or an IViewWrapper is rejected
            // here.
            var castedView = view as ItemMetadata;
            if (castedView is null)
                throw new ArgumentException(string.Format(CultureInfo.CurrentCulture, "Param View must be of type ItemMetadata."));

            // Matches by Item reference, so any ItemMetadata that wraps the same item finds the
            // stored entry, and the stored instance is returned.
            var oMeta = m_oViews.FirstOrDefault(x => x.Item == castedView.Item);
            if (oMeta == null)
                throw new ArgumentException(Resources.ViewNotInRegionException, nameof(view));

            return oMeta;
        }

        private void OnPropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler handler = PropertyChanged;

            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
