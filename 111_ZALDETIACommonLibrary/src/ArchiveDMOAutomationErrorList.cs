// ArchiveDMOAutomationErrorList, used by 121.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ArchiveDMOAutomationErrorList : ZALDETIA.CommonLibrary.WELLERIABinarySerializationList<ArchiveDMOAutomationError>
    {
        /// <summary>
        /// The list's format version, separate from the element's own version number, although both
        /// are 1.
        /// </summary>
        protected override short BinarySerializeVersion { get { return 1; } }
        protected override Type ChildObjectType { get { return typeof(ArchiveDMOAutomationError); } }
    }
}
