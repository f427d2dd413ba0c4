namespace ZALDETIA.CustomUIFramework.Regions
{
    using System.Collections.ObjectModel;
    using System.Collections.Specialized;
    using System.Linq;

    #region Class ViewsCollection
    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ViewsCollection
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions
    /// 
    /// <summary>
    /// Note: Collection does not support the INotifyCollectionChanged interface,
    /// therefore the notifications are raised by this class.
    /// </summary>
    ///
    internal class ViewsCollection : Collection<IItemMetadata>, IViewsCollection
    {
            /// <summary>
            /// Occurs when the collection changes.
            /// </summary>
            public event NotifyCollectionChangedEventHandler CollectionChanged;

            /// <summary>
            /// Adds a view to the <see cref="ViewsCollection"/>.
            /// </summary>
            /// <param name="metadata">The view to add.</param>
            public void AddItem(IItemMetadata metadata)
            {
                // Appending at Items.Count keeps the index in the Add event equal to the new
                // entry's position. For example, with three views present the fourth is reported
                // at index 3.
                int newItemIndex = Items.Count;
                // InsertItem is not overridden, so the inherited Add, Insert, Remove and Clear
                // change the list without raising CollectionChanged. Only AddItem and RemoveItem
                // notify subscribers such as the region adapters.
                InsertItem(newItemIndex, metadata);
                OnNotifyCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, (object)metadata, newItemIndex));
            }

            /// <summary>
            /// Removes a view from the <see cref="ViewsCollection"/>.
            /// </summary>
            /// <param name="metadata">The view to remove.</param>
            public bool RemoveItem(IItemMetadata metadata)
            {
                var index = 0;
                foreach (IItemMetadata item in this)
                {
                    // An entry matches only when both its Item and its Name are equal, so the same
                    // view registered under two names needs two removals. A stored entry whose
                    // Item or Name is null throws NullReferenceException here, as does a null
                    // metadata argument.
                    if (item.Item.Equals(metadata.Item) && item.Name.Equals(metadata.Name))
                    {
                        // Read before removal so that the Remove event carries the entry and the
                        // index it had.
                        IItemMetadata removedItem = this[index];
                        // This calls the protected RemoveItem(int) inherited from Collection<T>,
                        // not this method again. Returning straight after it matters, because
                        // continuing the foreach after the list has changed makes the enumerator
                        // throw InvalidOperationException.
                        RemoveItem(index);
                        OnNotifyCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, removedItem, index));
                        // Only the first matching entry is removed. Any further equal entries stay
                        // in the collection.
                        return true;
                    }
                    index++;
                }

                // With no match nothing changes and no event is raised.
                return false;
            }

            /// <summary>
            /// Whether or not a view is contained in the Collection
            /// </summary>
            /// <param name="value"></param>
            /// <returns></returns>
            public bool Contains(object value)
            {
                // Unlike RemoveItem, this compares Item only and ignores Name. An empty collection
                // returns false.
                return Items.Any(itemMetadata => itemMetadata.Item.Equals(value));
            }

            /// <summary>
            /// Fires <see cref="CollectionChanged"/> event, if it is not empty. 
            /// </summary>         
            /// <param name="eventArgs"></param>
            private void OnNotifyCollectionChanged(NotifyCollectionChangedEventArgs eventArgs)
            {
                // With no subscribers the change passes without notification.
                if (CollectionChanged != null)
                {
                    CollectionChanged(this, eventArgs);
                }
            }
    }
    #endregion Class ViewsCollection
}


#region namespace RegionMappingAdapters
namespace ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
{
    using System;
    using System.Collections.Specialized;
    using System.Globalization;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using TabControl = System.Windows.Forms.TabControl;
    using TabPage = System.Windows.Forms.TabPage;
    using ToolStrip = System.Windows.Forms.ToolStrip;
    using ToolStripButton = System.Windows.Forms.ToolStripButton;
    using Panel = System.Windows.Forms.Panel;
    using Control = System.Windows.Forms.Control;

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ContentRegionAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This is a special purpose class that displays content by setting the content
    /// of a ContentControl to the View.
    /// </summary>
    ///
    internal class ContentRegionAdapter : RegionAdapterBase<ContentControl>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="ContentRegionAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public ContentRegionAdapter(IRegionBehaviorFactory regionBehaviorFactory)
            : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="ContentControl">Content Control</see> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, ContentControl regionTarget)
        {
            if (regionTarget == null)
            {
                throw new ArgumentNullException("regionTarget");
            }

            if (region == null)
            {
                throw new ArgumentNullException("region");
            }

            // A ContentControl that already has content, set directly or through a binding on
            // ContentProperty, is refused, because the handler below would overwrite it with the
            // first added view.
            if ((regionTarget.Content != null) || (BindingOperations.GetBinding(regionTarget, ContentControl.ContentProperty) != null))
            {
                throw new InvalidOperationException(Properties.Resources.ContentControlHasContentException);
            }

            // The handler keeps references to region and regionTarget for as long as the Views
            // collection holds it. Each call to Adapt attaches another handler to the same
            // collection.
            region.Views.CollectionChanged += (s, e) =>
                {
                    
                    if (e.Action == NotifyCollectionChangedAction.Add)
                    {
                        // Only the first new item is used. AddItem raises one entry per event, so
                        // changes made through it lose nothing here.
                        var metadata = e.NewItems[0] as ItemMetadata;

                        // Entries that are not the concrete ItemMetadata type are ignored, and so
                        // are items that are not FrameworkElements. In both cases the previous
                        // content stays in place.
                        if (metadata == null) return;

                        var element = metadata.Item as FrameworkElement;

                        if (element == null)
                        {
                            return;
                        }
                        // The most recently added view replaces whatever is shown, whatever its
                        // position in the region's list.
                        regionTarget.Content = element;
                    }
                    else if (e.Action == NotifyCollectionChangedAction.Remove && region.Views.Any())
                    {
                        // This runs only while at least one view remains. Removing the last view
                        // leaves the current content as it was.
                        regionTarget.Content = region.Views.First().Item;
                    }
                    else if (e.Action == NotifyCollectionChangedAction.Reset)
                    {
                        // The exception is thrown while the event is being raised, so it reaches
                        // the code that changed the Views collection. Replace and Move actions
                        // match no branch and are ignored.
                        throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                    }
                };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            // This host holds a single Content, so it gets SingleActiveRegion. The grid, tab,
            // toolbar, panel and stack adapters create AllActiveRegion instead.
            return new SingleActiveRegion(regionManager);
        }
    }

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		GridAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This class provides an example of a Grid adapter
    /// </summary>
    ///
    internal class GridAdapter : RegionAdapterBase<Grid>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="GridAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public GridAdapter(IRegionBehaviorFactory regionBehaviorFactory)
            : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="Grid"/> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, Grid regionTarget)
        {
            if (region == null) throw new ArgumentNullException("region");
            if (regionTarget == null) throw new ArgumentNullException("regionTarget");

            region.Views.CollectionChanged += (s, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                    // Every entry in NewItems is handled, unlike the ContentControl adapter, which
                    // takes only the first.
                    foreach (object item in e.NewItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var element = metadata.Item as FrameworkElement;
                            // Views that are not FrameworkElements, including Windows Forms
                            // controls, are skipped without error.
                            if (element != null)
                            {
                                // A WPF element that already has a parent makes Children.Add
                                // throw, so an element can sit in only one such region at a time.
                                regionTarget.Children.Add(element);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    // Removal reads OldItems, which ViewsCollection.RemoveItem fills with the
                    // single removed entry.
                    foreach (object item in e.OldItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var element = metadata.Item as FrameworkElement;
                            if (element != null)
                            {
                                regionTarget.Children.Remove(element);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Reset)
                {
                    // Replace and Move fall through every branch and leave the grid unchanged.
                    throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                }
            };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            // Every added view becomes a visible child at the same time, which is why this adapter
            // creates AllActiveRegion.
            return new AllActiveRegion(regionManager);
        }
    }

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		TabControlAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This class provides an example of a TabControl adapter 
    /// </summary>
    ///
    internal class TabControlAdapter : RegionAdapterBase<TabControl>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="TabControlAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public TabControlAdapter(IRegionBehaviorFactory regionBehaviorFactory) : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="TabControl"/> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, TabControl regionTarget)
        {
            if (region == null) throw new ArgumentNullException("region");
            if (regionTarget == null) throw new ArgumentNullException("regionTarget");

            region.Views.CollectionChanged += (s, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                    foreach (object item in e.NewItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            // Only TabPage views are placed. A view of any other type, WPF or
                            // Windows Forms, is skipped without error.
                            var page = metadata.Item as TabPage;
                            if (page != null)
                            {
                                // Pages are appended, so tab order follows the order in which
                                // views were added.
                                regionTarget.TabPages.Add(page);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    foreach (object item in e.OldItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var page = metadata.Item as TabPage;
                            if (page != null)
                            {
                                // A page that was skipped on add is skipped again here, so add and
                                // remove stay symmetric.
                                regionTarget.TabPages.Remove(page);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Reset)
                {
                    throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                }
            };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            return new AllActiveRegion(regionManager);
        }
    }

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ToolStripAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This class provides an example of a ToolStrip adapter 
    /// </summary>
    ///
    internal class ToolStripAdapter : RegionAdapterBase<ToolStrip>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="ToolStripAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public ToolStripAdapter(IRegionBehaviorFactory regionBehaviorFactory) : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="ToolStrip"/> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, ToolStrip regionTarget)
        {
            if (region == null) throw new ArgumentNullException("region");
            if (regionTarget == null) throw new ArgumentNullException("regionTarget");

            region.Views.CollectionChanged += (s, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                    foreach (object item in e.NewItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            // Only ToolStripButton views are placed. Other ToolStrip items, such
                            // as labels or separators, are skipped.
                            var button = metadata.Item as ToolStripButton;
                            if (button != null)
                            {
                                // Buttons are appended, so toolbar order follows the order in
                                // which views were added.
                                regionTarget.Items.Add(button);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    foreach (object item in e.OldItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var button = metadata.Item as ToolStripButton;
                            if (button != null)
                            {
                                regionTarget.Items.Remove(button);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Reset)
                {
                    throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                }
            };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            return new AllActiveRegion(regionManager);
        }
    }

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		WindowsPanelAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This class provides an example of a Panel adapter 
    /// </summary>
    ///
    internal class WindowsPanelAdapter : RegionAdapterBase<Panel>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="WindowsPanelAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public WindowsPanelAdapter(IRegionBehaviorFactory regionBehaviorFactory) : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="Panel"/> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, Panel regionTarget)
        {
            if (region == null) throw new ArgumentNullException("region");
            if (regionTarget == null) throw new ArgumentNullException("regionTarget");

            region.Views.CollectionChanged += (s, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                        foreach (object item in e.NewItems)
                        {
                            var metadata = item as ItemMetadata;
                            if (metadata != null)
                            {
                                // Any Windows Forms Control is accepted, including a TabPage or
                                // ToolStrip view that may also be mapped to another region.
                                var element = metadata.Item as Control;
                                if (element != null)
                                {
                                    // Windows Forms moves a control that already has a parent into
                                    // this panel, so it leaves its previous container.
                                    regionTarget.Controls.Add(element);
                                }
                            }
                        }
                    
                }
                else if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    foreach (object item in e.OldItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var element = metadata.Item as Control;
                            if (element != null)
                            {
                                regionTarget.Controls.Remove(element);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Reset)
                {
                    throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                }
            };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            return new AllActiveRegion(regionManager);
        }
    }

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		StackPanelAdapter
    /// Assembly:	CustomUIFramework.dll 
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters
    /// 
    /// <summary>
    /// This class provides an example of a StackPanel adapter
    /// </summary>
    ///
    internal class StackPanelAdapter : RegionAdapterBase<StackPanel>
    {
        /// <summary>
        /// Initializes a new instance of <see cref="StackPanelAdapter"/>.
        /// </summary>
        /// <param name="regionBehaviorFactory">The factory used to create the region behaviors to attach to the created regions.</param>
        public StackPanelAdapter(IRegionBehaviorFactory regionBehaviorFactory)
            : base(regionBehaviorFactory)
        {
        }

        /// <summary>
        /// Adapts a <see cref="StackPanel"/> to an <see cref="IRegion"/>.
        /// </summary>
        /// <param name="region">The new region being used.</param>
        /// <param name="regionTarget">The object to adapt.</param>
        protected override void Adapt(IRegion region, StackPanel regionTarget)
        {
            if (region == null) throw new ArgumentNullException("region");
            if (regionTarget == null) throw new ArgumentNullException("regionTarget");

            region.Views.CollectionChanged += (s, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Add)
                {
                    foreach (object item in e.NewItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            // Windows Forms controls are skipped here. Only WPF FrameworkElements
                            // can be stacked.
                            var element = metadata.Item as FrameworkElement;
                            if (element != null)
                            {
                                // Children stack in add order, and a removed view leaves no gap.
                                regionTarget.Children.Add(element);
                            }
                        }
                    }

                }
                else if (e.Action == NotifyCollectionChangedAction.Remove)
                {
                    foreach (object item in e.OldItems)
                    {
                        var metadata = item as ItemMetadata;
                        if (metadata != null)
                        {
                            var element = metadata.Item as FrameworkElement;
                            if (element != null)
                            {
                                regionTarget.Children.Remove(element);
                            }
                        }
                    }
                }
                else if (e.Action == NotifyCollectionChangedAction.Reset)
                {
                    throw new NotSupportedException(string.Format(CultureInfo.CurrentUICulture,
                                                      Properties.Resources.RegionAdapterDoesNotSupportAction,
                                                      "Reset"));
                }
            };
        }

        /// <summary>
        /// Template method for the creation of a new region. Subclasses of Abstract RegionAdapter should use this
        /// as the mechanism for supply the type of region used by the Adapter.
        /// </summary>
        protected override IRegion CreateRegion(IRegionManager regionManager)
        {
            return new AllActiveRegion(regionManager);
        }
    }
}
#endregion namespace RegionMappingAdapters


#region namespace Regions
namespace ZALDETIA.CustomUIFramework.Regions
{
    using System.ComponentModel;

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ViewWrapper
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Regions
    /// 
    /// <summary>
    /// INotifyChanged implementation for an item in the ViewCollection
    /// </summary>
    ///
    internal class ViewWrapper : IViewWrapper
    {
            private bool m_bIsActive;
            private object m_oItem;
            private string m_sName;

        /// <summary>
            /// Occurs when a property value changes.
            /// </summary>
            public event PropertyChangedEventHandler PropertyChanged;

            /// <summary>
            /// Gets or sets the item represented by this class.
            /// </summary>
            public virtual object Item
            {
                get
                {
                    return this.m_oItem;
                }

                set
                {
                    // The event is raised on every set, even when the new value equals the old
                    // one. IsActive and Name behave the same way.
                    this.m_oItem = value;
                    RaisePropertyChangesEvent("Item");
                }
            }

            /// <summary>
            /// Gets or sets a value indicating if the this instance is active.
            /// </summary>
            public virtual bool IsActive
            {
                get
                {
                    return this.m_bIsActive;
                }

                set
                {
                    this.m_bIsActive = value;
                    RaisePropertyChangesEvent("IsActive");
                }
            }
            /// <summary>
            /// Gets or sets the name of this instance.
            /// </summary>
            public virtual string Name
            {
                get
                {
                    return this.m_sName;
                }

                set
                {
                    this.m_sName = value;
                    RaisePropertyChangesEvent("Name");
                }
            }

        /// <summary>
            /// Notifies clients that a property value has changed
            /// </summary>
            /// <param Name="changePropertyName">The property that has a new value</param>
            private void RaisePropertyChangesEvent(string changePropertyName)
            {
                // With no subscribers, setting a property only stores the value.
                if (PropertyChanged != null)
                {
                    // The names passed in must match the property names exactly, or listeners
                    // bound to the property miss the change.
                    PropertyChanged(this, new PropertyChangedEventArgs(changePropertyName));
                }
            }
    }
}
#endregion namespace Regions


#region namespace Modularity
namespace ZALDETIA.CustomUIFramework.Modularity
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;

    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		DuplicateModuleRegionMappingException
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Handles exceptions caused by duplicate module to region mapping in the ModuleRegionMap
    /// </summary>
    ///
    public  class DuplicateModuleRegionMappingException : ModularityException
    {
        /// <summary>
            /// Empty constructor to create new exception messages.
            /// </summary>
            public DuplicateModuleRegionMappingException()
            {

            }

            /// <summary>
            /// Creates a new instance of the <see cref="DuplicateModuleRegionMappingException"/>.
            /// </summary>
            /// <param name="message">The message that explains this exception.</param>
            public DuplicateModuleRegionMappingException(string message)
                : base(message)
            {

            }

            /// <summary>
            /// Creates a new instance of the <see cref="DuplicateModuleRegionMappingException"/>.
            /// </summary>
            /// <param name="message">The message that explains this exception.</param>
            /// <param name="innerException">The exception that caused the current exception.</param>
            public DuplicateModuleRegionMappingException(string message, Exception innerException)
                : base(message, innerException)
            {

            }

            /// <summary>
            /// Creates a new instance of the <see cref="DuplicateModuleRegionMappingException"/>.
            /// </summary>
            /// <param name="moduleName">The name of the Module.</param>
            /// <param name="message">The message that explains this exception.</param>
            public DuplicateModuleRegionMappingException(string moduleName, string message)
                : base(moduleName, message)
            {

            }

            /// <summary>
            /// Creates a new instance of the <see cref="DuplicateModuleRegionMappingException"/>.
            /// </summary>
            /// <param name="moduleName">The name of the Module.</param>
            /// <param name="message">The message that explains this exception.</param>
            /// <param name="innerException">The exception that caused the current exception.</param>
            public DuplicateModuleRegionMappingException(string moduleName, string message, Exception innerException)
                : base(moduleName, message, innerException)
            {

            }
    }


    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		LoadModuleCompletedEventArgs
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Event args class for LoadModuleCompleted event handler
    /// </summary>
    ///
    internal class LoadModuleCompletedEventArgs : EventArgs
    {
        /// <summary>
            /// Initializes an instance of the <see cref="LoadModuleCompletedEventArgs"/> class.
            /// </summary>
            /// <param name="moduleInfo">The module that was dowloaded.</param>
            /// <param name="error">Any error that occured during the dowload, if any.</param>
            public LoadModuleCompletedEventArgs(ModuleInfo moduleInfo, Exception error)
            {
                // The module is required. Error may be null.
                if (moduleInfo == null)
                {
                    throw new ArgumentNullException("moduleInfo");
                }

                this.ModuleInfo = moduleInfo;
                // A null error means the load finished without failure. IsErrorHandled starts
                // false, so an error counts as unhandled unless a handler sets it.
                this.Error = error;
            }

            /// <summary>
            /// Gets the module that was dowloaded.
            /// </summary>
            /// <value>An instance of <see cref="ModuleInfo"/> representing the module that was dowloaded.</value>
            public ModuleInfo ModuleInfo { get; private set; }

            /// <summary>
            /// Gets a value that represents any error that may have occurred during the dowload, if any.
            /// </summary>
            public Exception Error { get; private set; }

            /// <summary>
            /// Gets or sets a value indicating whether any error was handled by the event handler.
            /// </summary>
            /// <value><c>true</c> if the error is handled; <c>false</c> if the error has not been handled and should throw.</value>
            public bool IsErrorHandled { get; set; }

    }


    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ModuleInitializationInfo
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Implements IModuleInitializationInfo. Returns module-specific initialization info.
    /// </summary>
    ///
    internal class ModuleInitializationInfo : IModuleInitializationInfo
    {
        private readonly ZALDETIA.CustomUIFramework.Events.IEventAggregator m_oGlobalEventAggregator;
        private readonly object m_oModuleInitializationArgs;
        private readonly ZALDETIA.CustomUIFramework.Events.IEventAggregator m_oRegionEventAggregator;

        /// <summary>
            /// Sets global and region event aggregators and module initialization args that module can use to initialize.
            /// </summary>
            /// <param name="globalEventAggregator">Global event aggregator.</param>
            /// <param name="regionEventAggregator">Region based event aggregator.</param>
            /// <param name="moduleInitializationArgs">Any additional initialization args for module.</param>
            public ModuleInitializationInfo(ZALDETIA.CustomUIFramework.Events.IEventAggregator globalEventAggregator, ZALDETIA.CustomUIFramework.Events.IEventAggregator regionEventAggregator, object moduleInitializationArgs)
            {
                // Both aggregators are required, because modules read them directly from this
                // object.
                if (globalEventAggregator == null)
                {
                    throw new ArgumentNullException("globalEventAggregator");
                }

                if (regionEventAggregator == null)
                {
                    throw new ArgumentNullException("regionEventAggregator");
                }

                this.m_oGlobalEventAggregator = globalEventAggregator;
                this.m_oRegionEventAggregator = regionEventAggregator;
                // Initialization args are optional, may be null and are handed to modules as
                // given.
                this.m_oModuleInitializationArgs = moduleInitializationArgs;
            }

            /// <summary>
            /// Returns Global Event Aggregator.
            /// </summary>
            public ZALDETIA.CustomUIFramework.Events.IEventAggregator GlobalEventAggregator
            {
                get { return this.m_oGlobalEventAggregator; }
            }

            /// <summary>
            /// Returns Region event aggregator.
            /// </summary>
            public ZALDETIA.CustomUIFramework.Events.IEventAggregator RegionEventAggregator
            {
                get { return this.m_oRegionEventAggregator; }
            }

            /// <summary>
            /// Returns any additional initialization arguments passed to module initialization framework
            /// specifically so these can be passed on to modules.
            /// </summary>
            public object ModuleInitializationArgs
            {
                get { return this.m_oModuleInitializationArgs; }
            }

    }


    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ModularityException
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Base exception class for any module or modularity-related exceptions
    /// </summary>
    ///
    public class ModularityException : Exception
    {
        /// <summary>
            /// Creates a new instance of the <see cref="ModularityException"/> class.
            /// </summary>
            public ModularityException()
                : this(null)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModularityException"/> class.
            /// </summary>
            /// <paramref name="message">Message that describes exception.</paramref>
            public ModularityException(string message) 
                : this (null, message)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModularityException"/> class.
            /// </summary>
            /// <paramref name="message">Message that describes exception.</paramref>
            /// <paramref name="innerException">Inner exception.</paramref>
            public ModularityException(string message, Exception innerException)
                : this(null, message, innerException)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModularityException"/> class.
            /// </summary>
            /// <paramref name="moduleName">Module name.</paramref>
            /// <paramref name="message">Message that describes exception.</paramref>
            public ModularityException(string moduleName, string message) 
                : this(moduleName, message, null)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModularityException"/> class.
            /// </summary>
            /// <paramref name="moduleName">Module name.</paramref>
            /// <paramref name="message">Message that describes exception.</paramref>
            /// <paramref name="innerException">Inner exception.</paramref>
            public ModularityException(string moduleName, string message, Exception innerException)
                : base(message, innerException)
            {
                // Constructors that take no module name leave ModuleName null. The parameterless
                // constructor also passes a null message, so the base Exception supplies its
                // default text.
                ModuleName = moduleName;
            }

            /// <summary>
            /// Gets/Sets the module name.
            /// </summary>
            public string ModuleName { get; set; }
    }


    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ModuleInitializeException
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Exception class for any problems relating to modules
    /// </summary>
    ///
    public class ModuleInitializeException : ModularityException
    {
        /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            public ModuleInitializeException()
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            /// <paramref name="message">Message that describes exception.</paramref>
            public ModuleInitializeException(string message)
                : base(message)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            /// <paramref name="message">Message that describes exception.</paramref>
            /// <paramref name="innerException">Inner exception.</paramref>
            public ModuleInitializeException(string message, Exception innerException)
                : base(message, innerException)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            /// <paramref name="moduleName">Module name.</paramref>
            /// <paramref name="moduleAssembly">Assembly containing the module.</paramref>
            /// <paramref name="message">Message that describes exception.</paramref>
            public ModuleInitializeException(string moduleName, string moduleAssembly, string message)
                : this(moduleName, moduleAssembly, message, null)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            /// <paramref name="moduleName">Module name.</paramref>
            /// <paramref name="moduleAssembly">Assembly containing the module.</paramref>
            /// <paramref name="message">Message that describes exception.</paramref>
            /// <paramref name="innerException">InnerException.</paramref>
            public ModuleInitializeException(string moduleName, string moduleAssembly, string message, Exception innerException)
                : base(moduleName, String.Format(CultureInfo.CurrentCulture, Properties.Resources.FailedToLoadModule, moduleName, moduleAssembly, message), innerException)
            {
            }

            /// <summary>
            /// Creates a new instance of the <see cref="ModuleInitializeException"/> class.
            /// </summary>
            /// <paramref name="moduleName">Module name.</paramref>
            /// <paramref name="message">Message that describes exception.</paramref>
            /// <paramref name="innerException">Inner exception.</paramref>
            public ModuleInitializeException(string moduleName, string message, Exception innerException) 
                : base(moduleName, String.Format(CultureInfo.CurrentCulture, Properties.Resources.FailedToLoadModuleNoAssemblyInfo, moduleName, message), innerException)
            {
            }
    }


    ///////////////////////////////////////////////////////////////////////////////
    /// Class:		ModuleRegionMapCatalog
    /// Assembly:	CustomUIFramework.dll
    /// Namespace:	ZALDETIA.CustomUIFramework.Modularity
    /// 
    /// <summary>
    /// Implementation of IModuleRegionMapCatalog that keeps track of the module to region 
    /// mapping for the intial set of modules in the application
    /// </summary>
    ///
    internal class ModuleRegionMapCatalog : IModuleRegionMapCatalog
    {
        /// <summary>
        /// Mappings are kept in the order they were added.
        /// </summary>
        private readonly List<ModuleRegionMap> m_lMapping = new List<ModuleRegionMap>();

            /// <summary>
            /// Returns the collection of <see cref="ModuleRegionMap"/> stored in the catalog.
            /// </summary>  
            public IEnumerable<ModuleRegionMap> Mappings
            {
                // This returns the catalog's own list rather than a snapshot. Later additions are
                // visible through it, and enumerating it while AddMapping runs throws.
                get { return m_lMapping; }
            }

            /// <summary>
            ///  Adds a new <see cref="ModuleRegionMap"/> object to the <see cref="ModuleRegionMapCatalog"/>.
            /// </summary>
            /// <param name="mapping"></param>
            public void AddMapping(ModuleRegionMap mapping)
            {
                // A null mapping is rejected before validation, which dereferences its RegionName
                // and ModuleInfo.
                if (mapping == null)
                    throw new ArgumentNullException("mapping");

                // ValidateUniqueMappings never returns false. It either returns true or throws
                // DuplicateModuleRegionMappingException, so a mapping is either added or the call
                // ends with the exception and the catalog is left unchanged.
                if (ValidateUniqueMappings(mapping))
                {
                    m_lMapping.Add(mapping);
                }
            }

            /// <summary>
            /// Validates if the mapping is unique in the application
            /// </summary>
            /// <param name="mappingtoAdd"></param>
            /// <returns></returns>
            /// <exception cref="DuplicateModuleRegionMappingException"></exception>
            private bool ValidateUniqueMappings(ModuleRegionMap mappingtoAdd)
            {
                // A new mapping with a null RegionName matches nothing here. A stored mapping with
                // a null RegionName makes the filter throw NullReferenceException.
                var regionName = mappingtoAdd.RegionName;
                // Region names are matched with case-sensitive Equals, but module names below are
                // matched ignoring case. For example, after module "Shell" is mapped to region
                // "Main", adding "SHELL" to "Main" is a duplicate, while "Shell" to "main" is
                // accepted as a different region. The same module may map to any number of
                // different regions.
                foreach (var currentModuleLoaded in m_lMapping.Where(map => map.RegionName.Equals(regionName))
                                                              .Select(map => map.ModuleInfo))
                {
                    if (string.Equals(currentModuleLoaded.ModuleName, mappingtoAdd.ModuleInfo.ModuleName,
                                      StringComparison.OrdinalIgnoreCase))
                    {
                        // The module name in the exception and in its message is taken from the
                        // mapping already in the catalog, so it keeps that entry's casing rather
                        // than the casing of the one being added.
                        throw new DuplicateModuleRegionMappingException(currentModuleLoaded.ModuleName,
                                                                        string.Format(CultureInfo.CurrentCulture,
                                                                                      Properties.Resources.
                                                                                          DuplicateModuleRegionMapping,
                                                                                      currentModuleLoaded.ModuleName,
                                                                                      regionName));
                    }
                }

                return true;
            }
    }
}
#endregion namespace Modularity
