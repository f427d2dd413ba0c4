/*
 * Binary-serializable list of BaseLineData; the two overrides give the base list its format
 * version, 1, and the type of its child objects.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class BaseLineDataList : WELLERIABinarySerializationList<BaseLineData>
    {
        private const Int16 m_BinarySerializeVersion = 1;

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return 1;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(BaseLineData);
            }
        }
    }
}
