// ArchiveApplicationErrorList, used by 121.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ArchiveApplicationErrorList : ZALDETIA.CommonLibrary.WELLERIABinarySerializationList<ArchiveApplicationError>
    {
        /// <summary>
        /// The list's own format version, kept apart from the element class's
        /// m_iBinarySerializeVersion, although both are 1 here.
        /// </summary>
        protected override short BinarySerializeVersion { get { return 1; } }
        protected override Type ChildObjectType { get { return typeof(ArchiveApplicationError); } }
    }
}
