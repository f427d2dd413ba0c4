using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Security.Cryptography;
using WeltaRia.WebCommon;




namespace ZALDETIA.CommonLibrary.NameValue
{
	/// <summary>
	/// Description: Basic GuidName Class List.
	/// </summary>
	public class GuidNameList : WELLERIABinarySerializationList<GuidName>
	{
		#region Class level serialization variables
		const short m_iBinarySerializeVersion = 1;	// if this is ever changed it's likel i should change the binary serialize/deserialize code
		#endregion
	
		#region Get Internal Objects for Serialization
		/// <summary>
		/// The base list uses this version and child type to write and rebuild its GuidName
		/// entries. Changing either breaks existing data.
		/// </summary>
		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}
		protected override Type ChildObjectType
		{
			get { return typeof(GuidName); }
		}
		#endregion
	}
}
