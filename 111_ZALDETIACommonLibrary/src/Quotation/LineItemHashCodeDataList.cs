/*
 * Binary-serializable list of LineItemHashCodeData entries, supplying only format version 1 and
 * the child type the base class reads back.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemHashCodeDataList : WELLERIABinarySerializationList<LineItemHashCodeData>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
        protected override Type ChildObjectType { get { return typeof(LineItemHashCodeData); } }
    }
}
