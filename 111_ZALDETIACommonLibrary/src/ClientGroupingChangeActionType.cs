// ClientGroupingChangeActionType: the changes one client grouping log entry records: bit flags, tested one by one with &.
using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Each base member is its own power of two, so one entry can record several changes at once:
    /// RenamedGroup | AddedStore is 64 + 16 = 80, and (80 &amp; AddedStore) != 0 finds the store
    /// change.
    /// </summary>
    [Flags]
    public enum ClientGroupingChangeActionType
    {
        /// <summary>
        /// None is zero, so testing it with &amp; always gives zero; compare with == None to find
        /// an entry with no changes.
        /// </summary>
        None = 0,
        DeletedGroup = 1,
        AddedBackGroup = 2,
        AddedHierarchyNode = 4,
        DeletedHierarchyNode = 8,
        AddedStore = 16,
        DeletedStore = 32,
        RenamedGroup = 64,
        ChangedExcludeFromVendor = 128,
        ChangedGroupType = 256,
        ChangedGroupVersion = 512,
        Added = 1024,
        Edited = 2048,
        GroupUpdated = 4096,
        GroupList = 8192,
        /// <summary>
        /// From here on every name is an alias that reuses a base bit, so setting or testing
        /// Deleted is the same as DeletedGroup, and OR-ing an alias with its base adds nothing.
        /// </summary>
        Deleted = DeletedGroup,
        StoreAdded = AddedStore,
        StoresAdded = AddedStore,
        StoreDeleted = DeletedStore,
        StoresDeleted = DeletedStore,
        TypeChanged = ChangedGroupType,
        VersionUpdated = ChangedGroupVersion,
        ExcludedFromExport = ChangedExcludeFromVendor,
        ChildGroupsAdded = AddedHierarchyNode,
        ChildGroupsDeleted = DeletedHierarchyNode,
        // Names 214's client grouping editor uses.
        NameChanged = RenamedGroup,
        VersionChanged = ChangedGroupVersion,
        ExcluedFromVendorExport = ChangedExcludeFromVendor,
        AddClientGroupHierarchy = AddedHierarchyNode,
        RemoveClientGroupHierarchy = DeletedHierarchyNode,
        AddStoreGroup = AddedStore,
        RemoveStoreGroup = DeletedStore,
    }
}
