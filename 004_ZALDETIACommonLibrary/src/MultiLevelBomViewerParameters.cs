/*
 * Settings bag handed to the MultilevelBomViewer form, which reads Editable,
 * ShowApplyToWorkOrderButton and LockedWorkOrders from it before passing the whole object on to
 * the embedded viewer control.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class MultiLevelBomViewerParameters
    {
        public bool Editable = false;
        public List<MultilevelBomWrapper> Wrappers= new List<MultilevelBomWrapper>();
        public string SchedulerConnectionString = string.Empty;
        public string RootNodeName = string.Empty;
        public bool InternalUser = false;
        public bool ShowApplyToWorkOrderButton = false;
        public int PkBrandID {get; set;}
        public IEnumerable<string> LockedWorkOrders = new List<string>();
        /// <summary>
        /// These four lookups are static, so a delegate assigned here is shared by every instance
        /// and every viewer.
        /// </summary>
        public static Func<int, string[]> GetAssemblyNames;
        public static Func<int, string[]> GetAssemblyInstructionNames;
        public static Func<int, string[]> GetPartNames;
        public static Func<int, string[]> GetPartInstructionNames;
    }
}
