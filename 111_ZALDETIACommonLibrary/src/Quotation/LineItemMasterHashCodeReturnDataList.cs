/*
 * Binary-serializable list of LineItemMasterHashCodeReturnData records; it only tells the base
 * class that its format version is 1 and which child type to create.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterHashCodeReturnDataList : WELLERIABinarySerializationList<LineItemMasterHashCodeReturnData>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(LineItemMasterHashCodeReturnData);
            }
        }
    }
}
