using System;
using System.Data.SqlClient;
using System.Security.Cryptography;
using WeltaRia.WebCommon;



namespace ZALDETIA.CommonLibrary.NameValue
{
	/// <summary>
	/// Description: Basic Name, GUID object.
	/// </summary>
	public class GuidName : WELLERIABinarySerialization
	{
		#region Class level serialization variables
		const int m_iBinarySerializeVersion = 1;	// if this is ever changed it's likel i should change the binary serialize/deserialize code
		#endregion
	
		private Guid m_gID;
		private string m_sName;

		#region Public Functions
		public string Name
		{
			get { return m_sName; }
			set { m_sName = value; }
		}
		public Guid ID
		{
			get { return m_gID; }
			set { m_gID = value; }
		}
		public override string ToString()
		{
			// Falls back to the type name when no name is set, so list displays never get null.
			if (Name != null)
				return Name;
			else
				return base.ToString();
		}
		#endregion

		#region Binary Serialization Implementation
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version goes first, then ID and Name in the order LoadBinarySerialization reads
			// them.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(ID);
			writer.Write(Name);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Read in the version and check against the constant.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			// Read order must match the write order above: Guid, then string.
			ID = reader.ReadGuid();
			Name = reader.ReadString();

			// Only a standalone load closes the reader, since a parent list keeps reading from it.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
	}
}
