/*
 * Defines log display records for remoting messages and their binary format, along with plain log
 * and detail holders. Each derived display record writes its own field first and then calls the
 * base record with CalledFromParent true, so the base appends a version number and the shared
 * fields to the same writer; loading reads in that same order. Passing true downward keeps the
 * base from closing the reader, which leaves the close to the outermost call made with false. The
 * list types pair each record type with a generic binary list at version 1. DetailData and
 * DetailDataList add a size measure that is summed over the items.
 */
#region Using Statements

using System;

using System.Xml.Serialization;
using WeltaRia.WebCommon;
using CommonLibraryResources;
#endregion

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Binary list of function log records; the two overrides below give the generic base list its
	/// version number and its element type.
	/// </summary>
	public class FunctionRemotingMessageLogDisplayList : WELLERIABinarySerializationList<FunctionRemotingMessageLogDisplay>

	{
		private const short m_iBinarySerializeVersion = 1;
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
				return typeof(FunctionRemotingMessageLogDisplay);
			}
		}
	}

	public class ExceptionRemotingMessageLogDisplayList : WELLERIABinarySerializationList<ExceptionRemotingMessageLogDisplay>
	{
		private const short m_iBinarySerializeVersion = 1;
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
				return typeof(ExceptionRemotingMessageLogDisplay);
			}
		}
	}

	public class ExceptionRemotingMessageLogDisplay : BaseRemotingMessageLogDisplay
	{
		private string m_sErrorMessage;
		public string ErrorMessage
		{
			get
			{
				return m_sErrorMessage;
			}
			set
			{
				m_sErrorMessage = value;
			}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The error text comes before the base block in the stream, so LoadBinarySerialization
			// must read it before calling the base; swapping the order on either side misaligns
			// every later field.
			writer.Write(m_sErrorMessage);
			// Passing true keeps the base from closing the reader on load and marks the base call
			// as nested inside this one.
			base.GetBinarySerialization(writer, true);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			m_sErrorMessage = reader.ReadString();
			base.LoadBinarySerialization(reader, true);

			// Only the outermost load closes the reader; nested calls pass true and leave it open
			// for their caller.
			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}
	}

	public class FunctionRemotingMessageLogDisplay : BaseRemotingMessageLogDisplay
	{
		private string m_sMethodName;
		public string MethodName
		{
			get
			{
				return m_sMethodName;
			}
			set
			{
				m_sMethodName = value;
			}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// Same layout as the exception record: the method name first, then the base block.
			writer.Write(m_sMethodName);
			base.GetBinarySerialization(writer, true);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			m_sMethodName = reader.ReadString();
			base.LoadBinarySerialization(reader, true);

			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}
	}

	public class AuditRemotingMessageLogDisplayList : WELLERIABinarySerializationList<AuditRemotingMessageLogDisplay>

	{
		private const short m_iBinarySerializeVersion = 1;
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
				return typeof(AuditRemotingMessageLogDisplay);
			}
		}
	}

	/// <summary>
	/// Adds no fields, so its binary form is exactly the base record's layout.
	/// </summary>
	public class TokenRemotingMessageLogDisplay : BaseRemotingMessageLogDisplay
	{  }

	public class TokenRemotingMessageLogDisplayList : WELLERIABinarySerializationList<TokenRemotingMessageLogDisplay>
	{
		private const short m_iBinarySerializeVersion = 1;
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
				return typeof(TokenRemotingMessageLogDisplay);
			}
		}
	}

	public class AuditRemotingMessageLogDisplay : BaseRemotingMessageLogDisplay
	{
		private int m_iEvent;
		public int Event
		{
			get
			{
				return m_iEvent;
			}
			set
			{
				m_iEvent = value;
			}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The event code uses the optimized integer form, so the load side must read it with
			// ReadOptimizedInt32 rather than ReadInt32.
			writer.WriteOptimized(m_iEvent);
			base.GetBinarySerialization(writer, true);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			m_iEvent = reader.ReadOptimizedInt32();
			base.LoadBinarySerialization(reader, true);

			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}
	}

	public class BaseRemotingMessageLogDisplay : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		private int m_ID;
		private long m_iTokenID;
		private string m_sUserName;
		private string m_sMachineName;
		private DateTime m_dtEntryDate;

		public int ID
		{
			get
			{
				return m_ID;
			}
			set
			{
				m_ID = value;
			}
		}
		public long TokenID
		{
			get
			{
				return m_iTokenID;
			}
			set
			{
				m_iTokenID = value;
			}
		}
		public string UserName
		{
			get
			{
				return m_sUserName;
			}
			set
			{
				m_sUserName = value;
			}
		}
		public string MachineName
		{
			get
			{
				return m_sMachineName;
			}
			set
			{
				m_sMachineName = value;
			}
		}
		public DateTime EntryDate
		{
			get
			{
				return m_dtEntryDate;
			}
			set
			{
				m_dtEntryDate = value;
			}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version is written ahead of the shared fields; in a derived record it follows
			// that record's own field rather than opening the stream.
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(EntryDate);
			// These use the plain Write overloads, so LoadBinarySerialization must use the
			// matching fixed-width readers in the same order: date, ID, machine, token, user.
			writer.Write(ID);
			writer.Write(MachineName);
			writer.Write(TokenID);
			writer.Write(UserName);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// A stored version other than 1 throws before any shared field is assigned, so those
			// fields keep their current values.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			EntryDate = reader.ReadDateTime();
			ID = reader.ReadInt32();
			MachineName = reader.ReadString();
			TokenID = reader.ReadInt64();
			UserName = reader.ReadString();
			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}


	}

	/// <summary>
	/// Plain property holder with no serialization of its own; it carries user and machine GUIDs
	/// where the display records carry names.
	/// </summary>
	public class BaseRemotingMessageLog
	{
		private long m_iTokenID;
		public long TokenID
		{
			get
			{
				return m_iTokenID;
			}
			set
			{
				m_iTokenID = value;
			}
		}
		private Guid m_gUserID;
		public Guid UserID
		{
			get
			{
				return m_gUserID;
			}
			set
			{
				m_gUserID = value;
			}
		}
		private Guid m_gMachineID;
		public Guid MachineID
		{
			get
			{
				return m_gMachineID;
			}
			set
			{
				m_gMachineID = value;
			}
		}
		private string m_sMethodName;
		public string MethodName
		{
			get
			{
				return m_sMethodName;
			}
			set
			{
				m_sMethodName = value;
			}
		}
	}

	public class RemotingMessageLogDetail
	{
		private int m_iRemoteSQLAccessFunctionAuditKey;
		private DetailDataList m_oDetailData;
		private RemotingMessageLogTypes m_eRemotingMessageLogType;

		/// <summary>
		/// Starts with an empty detail list, so DetailData is not null unless a caller assigns null
		/// through the setter.
		/// </summary>
		public RemotingMessageLogDetail()
		{
			m_oDetailData = new DetailDataList();
		}

		public int RemoteSQLAccessFunctionAuditKey
		{
			get
			{
				return m_iRemoteSQLAccessFunctionAuditKey;
			}
			set
			{
				m_iRemoteSQLAccessFunctionAuditKey = value;
			}
		}

		public DetailDataList DetailData
		{
			get
			{
				return m_oDetailData;
			}
			set
			{
				m_oDetailData = value;
			}
		}

		public RemotingMessageLogTypes RemotingMessageLogType
		{
			get
			{
				return m_eRemotingMessageLogType;
			}
			set
			{
				m_eRemotingMessageLogType = value;
			}
		}
	}

	public class DetailDataList : WELLERIABinarySerializationList<DetailData>
	{
		private const short m_iBinarySerializeVersion = 1;
		/// <summary>
		/// Sum of each item's Size; an empty list gives 0. Example: one item with Value "abc" and
		/// no ByteSize (3) plus one with ByteSize 10 gives 13.
		/// </summary>
		public int Size
		{
			get
			{
				int iRet = 0;
				foreach(DetailData oDetailData in this)
				{
					iRet += oDetailData.Size;
				}

				return iRet;
			}
		}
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
				return typeof(DetailData);
			}
		}
	}


	public class DetailData : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		public DetailData()
		{
			// -1 marks ByteSize as unset, which makes Size fall back to the length of Value.
			m_iByteSize = -1;
		}

		private string m_sName;
		public string Name
		{
			get
			{
				return m_sName;
			}
			set
			{
				m_sName = value;
			}
		}

		private string m_sValue;
		public string Value
		{
			get
			{
				return m_sValue;
			}
			set
			{
				m_sValue = value;
			}
		}

		private int m_iByteSize;
		public int ByteSize
		{
			get
			{
				return m_iByteSize;
			}
			set
			{
				m_iByteSize = value;
			}
		}

		/// <summary>
		/// An explicit ByteSize of 0 or more wins; otherwise Size is the character count of Value,
		/// or 0 when Value is null. Example: ByteSize -1 with Value "abcd" gives 4, while ByteSize
		/// 0 with the same Value gives 0.
		/// </summary>
		public int Size
		{
			get
			{
				if(ByteSize > -1)
				{
					return m_iByteSize;
				}
				else if(Value != null)
				{
					return Value.Length;
				}

				return 0;
			}
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			// ByteSize is written even when it is -1, so an unset size survives a round trip and
			// Size keeps falling back to Value.
			writer.Write(ByteSize);
			writer.Write(Name);
			writer.Write(Value);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			ByteSize =	reader.ReadInt32();
			Name = reader.ReadString();
			Value = reader.ReadString();
			
			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}
	}
}
