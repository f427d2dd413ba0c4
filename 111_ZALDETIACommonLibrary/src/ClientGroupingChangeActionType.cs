// ClientGroupingChangeActionType: missing from the first commit; written from its callers. The changes one client grouping log entry records: bit flags, tested one by one with &.
using System;

namespace ZALDETIA.CommonLibrary
{
    [Flags]
    public enum ClientGroupingChangeActionType
    {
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
        ChangedGroupVersion = 512
    }
}
