/*
 * Collection of ClientDataLimited that adds nothing beyond the binary version number and child
 * type it supplies to the base list class's serialization.
 */
using System;

namespace WeltaRia.WebCommon
{
  public class ClientDataLimitedList : WELLERIAWebServicesCommonBinarySerializationList<ClientDataLimited>
  {
    private const Int16 m_iBinarySerializeVersion = 1;

    #region protected properties and methods: used for fast binary serialization

    protected override Int16 BinarySerializeVersion
    {
      get { return (m_iBinarySerializeVersion); }
    }

    protected override Type ChildObjectType
    {
      get { return (typeof(ClientDataLimited)); }
    }
    #endregion protected properties and methods: used for fast binary serialization


  }
}
