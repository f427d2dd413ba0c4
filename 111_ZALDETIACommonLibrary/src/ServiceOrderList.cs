/*
 * Ordered list of ServiceOrder items whose binary serialization is handled by the base list class,
 * using the version number and item type supplied here; it has no XML form.
 */
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ServiceOrderList : WELLERIABinarySerializationList<ServiceOrder>
    {
        #region Constructors

        public ServiceOrderList()
        {

        }

        #endregion Constructors

        private const short m_iBinarySerializeVersion = 1;

        #region Binary Serialization
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override System.Type ChildObjectType
        {
            get
            {
                return typeof(ServiceOrder);
            }
        }
        #endregion Binary Serialization
    }
}
