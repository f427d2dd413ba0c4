/*
 * A list of ClientSearchInformation items that gives its binary-serializing base class the list's
 * format version, 1, and the element type through its two overridden properties.
 */
using System;

using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

// ReSharper disable once CheckNamespace
namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class ClientSearchInformationList : WELLERIABinarySerializationList<ClientSearchInformation>
	{
		private const short m_iBinarySerializeVersion = 1;
		protected override Int16 BinarySerializeVersion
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
				return typeof(ClientSearchInformation);
			}
		}
	}
}
