/*
 * Declares run context values and two callback signatures that pass line item master IDs after a
 * series or global change run.
 */
namespace ZALDETIA.GlobalChanges
{
    using System;
    using System.Collections.Generic;

    public enum GlobalChangesContext
    {
        CenterPoint,
        TestHarness,
        OldParadigm,
        ClientLocal
    }

    public delegate void AfterRunSeriesChanges(List<Guid> AffectedLineItemMasters);
    public delegate void AfterRunGlobalChanges(Guid[] affectedLineItemMasterIDs, bool productChange);
}
