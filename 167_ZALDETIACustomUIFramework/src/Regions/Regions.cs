// The region contracts and the adapter base that the framework's files use and no file held.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using ZALDETIA.CustomUIFramework.Events;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>What a region stores for one view.</summary>
    public interface IItemMetadata
    {
        object Item { get; set; }
        string Name { get; set; }
        bool IsActive { get; set; }
        event EventHandler MetadataChanged;
        void InvokeMetadataChanged();
    }

    /// <summary>The views of a region; adapters follow its changes.</summary>
    public interface IViewsCollection : IEnumerable<IItemMetadata>, INotifyCollectionChanged
    {
        void AddItem(IItemMetadata metadata);
        bool RemoveItem(IItemMetadata metadata);
        bool Contains(object value);
    }

    /// <summary>A view handed to a region: its item, its name within the region and whether it starts active.</summary>
    public interface IViewWrapper
    {
        object Item { get; set; }
        string Name { get; set; }
        bool IsActive { get; set; }
    }

    /// <summary>What the host keeps of a loaded custom region: the region's own event aggregator.</summary>
    public interface IRegionWrapper
    {
        IEventAggregator RegionEventAggregator { get; }
    }

    public interface IRegionBehaviorCollection
    {
        bool ContainsKey(string key);
    }

    /// <summary>The default region behaviors the bootstrapper hands to its adapters.</summary>
    public interface IRegionBehaviorFactory
    {
    }

    internal class RegionBehaviorFactory : IRegionBehaviorFactory
    {
    }

    public interface IRegion
    {
        string Name { get; set; }
        object Context { get; set; }
        IRegionManager RegionManager { get; set; }
        IRegionBehaviorCollection Behaviors { get; }
        IViewsCollection Views { get; }
        IViewsCollection ActiveViews { get; }
        IEventAggregator RegionEventAggregator { get; }
        IRegionManager Add(IViewWrapper view);
        void Remove(object view);
        void Activate(object view);
        void Deactivate(object view);
        object GetView(string viewName);
    }

    public interface IRegionManager
    {
        IRegion AddRegion(object targetElement, string regionName);
    }

    public interface IRegionAdapter
    {
        IRegion Initialize(object regionTarget, string regionName, IRegionManager regionManager);
    }

    public interface IRegionAdapterMappings
    {
        void RegisterMapping(Type controlType, IRegionAdapter adapter);
        IRegionAdapter GetMapping(Type controlType);
    }

    /// <summary>
    /// Makes a region for a control of type T: the subclass creates the kind of region and ties the control to its views.
    /// </summary>
    internal abstract class RegionAdapterBase<T> : IRegionAdapter where T : class
    {
        protected RegionAdapterBase(IRegionBehaviorFactory regionBehaviorFactory)
        {
            RegionBehaviorFactory = regionBehaviorFactory;
        }

        protected IRegionBehaviorFactory RegionBehaviorFactory { get; private set; }

        public IRegion Initialize(object regionTarget, string regionName, IRegionManager regionManager)
        {
            var oTarget = regionTarget as T;
            if (oTarget == null)
                throw new InvalidOperationException(string.Format("The region target must be a {0}.", typeof(T).Name));

            IRegion oRegion = CreateRegion(regionManager);
            oRegion.Name = regionName;
            Adapt(oRegion, oTarget);
            return oRegion;
        }

        protected abstract void Adapt(IRegion region, T regionTarget);

        protected abstract IRegion CreateRegion(IRegionManager regionManager);
    }
}
