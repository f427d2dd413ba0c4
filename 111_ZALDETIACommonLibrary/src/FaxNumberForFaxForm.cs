/*
 * Holds one fax destination that can be offered for selection: a number, name, role, type and
 * default flag. It converts to and from the shared binary format, and the list class in the next
 * file uses it as its child type. Construction, Clone and the setters only fill the five fields.
 * GetBinarySerialization and LoadBinarySerialization must keep the same field order after a
 * leading version number.
 */
using WeltaRia.WebCommon;
using System;


namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This Class stacks fax numbers. 
	/// This information is sent to the client so that can select a fax number before the fax is sent.
	/// </summary>
	public  class FaxNumberForFaxForm : WELLERIABinarySerialization
	{
		string m_sFaxNumber;
		string m_sName, m_sRole;
		FaxNumberForFaxFormType m_Type;
		bool m_bDefaultFax;

		/// <summary>
		/// Delegates to the full constructor, so a parameterless instance has empty strings rather
		/// than null, type Client and no default flag.
		/// </summary>
		public FaxNumberForFaxForm():this("","","",FaxNumberForFaxFormType.Client,false)
		{
		}

        /// <summary>
        /// Written first on save and compared on load; a stored number different from this one
        /// makes the load throw before any field is read.
        /// </summary>
        int m_iBinarySerializeVersion = 1;

		public FaxNumberForFaxForm(string sFax, string sName, string sRole, FaxNumberForFaxFormType eType, bool bDefault)
		{
			m_sFaxNumber = sFax;
			m_sName = sName;
			m_sRole = sRole;
			m_Type = eType;
			m_bDefaultFax = bDefault;
		}

		/// <summary>
		/// Copies the five values into a new object; strings are immutable and the rest are value
		/// types, so nothing changed on the copy reaches the original.
		/// </summary>
		public FaxNumberForFaxForm Clone()
		{
			return new FaxNumberForFaxForm
				{
					FaxNumber = this.FaxNumber,
					Name = this.Name,
					Role = this.Role,
					Type = this.Type,
					DefaultFax = this.DefaultFax
				};
		}

		public string FaxNumber
		{
			get{return m_sFaxNumber;}
			set{m_sFaxNumber = value;}
		}

		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}

		public string Role
		{
			get{return m_sRole;}
			set{m_sRole = value;}
		}

		public FaxNumberForFaxFormType Type
		{
			get{return m_Type;}
			set{m_Type = value;}
		}

		public bool DefaultFax
		{
			get{return m_bDefaultFax;}
			set{m_bDefaultFax = value;}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(FaxNumber);
			writer.Write(Name);
			writer.Write(Role);
			// The enum is written as its integer value and cast back on load without a range
			// check, so an unknown number becomes an undefined enum value.
			writer.WriteOptimized(Convert.ToInt32(Type));
			writer.Write(DefaultFax);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

			FaxNumber = reader.ReadString();
			Name = reader.ReadString();
			Role = reader.ReadString();
			Type = (FaxNumberForFaxFormType) reader.ReadOptimizedInt32();
			DefaultFax = reader.ReadBoolean();

			// The reader is closed only for a standalone load; when CalledFromParent is true it
			// stays open for the caller to keep reading.
			if (!CalledFromParent)
				reader.Close();					
		}
	}
}
