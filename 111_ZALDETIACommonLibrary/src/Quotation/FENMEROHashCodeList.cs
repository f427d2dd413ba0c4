/*
 * Binary-serializable list of FENMEROHashCode items; it gives the base class only format version 1
 * and the child type.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class FENMEROHashCodeList : WELLERIABinarySerializationList<FENMEROHashCode>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(FENMEROHashCode); } }
    }
}
