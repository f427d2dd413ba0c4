/*
 * Holds one value with the date it takes effect, plus a list of such values that can add entries,
 * test for an exact value-and-date pair and order them newest first. Both types serialize through
 * the shared binary base. Each item writes a version number, then its date and value, and reads
 * them back in that same order.
 */
using System;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace WeltaRia.Data
{
	/// <summary>
	/// Defines an attribute value with its effective date
	/// </summary>
	public class AttributeData : WELLERIABinarySerialization
	{
		/// <summary>
		/// Written first and checked first on load, so a stream written with any other number is
		/// rejected with an exception instead of being read.
		/// </summary>
		private const short m_iBinarySerializationVersion = 1;

		public string Value { get; set; }
		public DateTime EffectiveDate { get; set; }

		protected override byte[] GetBinarySerialization(SerializationWriter Writer, bool CalledFromParent)
		{
			Writer.WriteOptimized(m_iBinarySerializationVersion);

			Writer.WriteOptimized(EffectiveDate);
			Writer.Write(Value);

			return SerializationWriter.ReturnData(Writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader Reader, bool CalledFromParent)
		{
			if (Reader.ReadOptimizedInt16() != m_iBinarySerializationVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}
			
			EffectiveDate = Reader.ReadOptimizedDateTime();
			Value = Reader.ReadString();

			// Only a top-level load closes the reader; when a parent drives the load, the parent
			// still needs the reader for what follows.
			if (!CalledFromParent)
			{
				Reader.Close();
			}
		}
	}

	/// <summary>
	/// Defines a collection of all AttributeData 
	/// </summary>
	public class AttributeDataList : WELLERIABinarySerializationList<AttributeData>
	{
		private const short m_iBinarySerializeVersion = 1;
		protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }

		protected override Type ChildObjectType
		{
			get { return typeof(AttributeData); }
		}

		public AttributeData AddNew(string Value, DateTime EffectiveDate)
		{
			AttributeData NewRecord = new AttributeData();
			NewRecord.EffectiveDate = EffectiveDate;
			NewRecord.Value = Value;
			Add(NewRecord);
			return NewRecord;
		}

		/// <summary>
		/// A linear scan that matches only when both the exact date and the exact value are equal.
		/// </summary>
		public bool ContainsValues(DateTime EffDate, string Value)
		{
			foreach (AttributeData x in this)
			{
				if (x.EffectiveDate == EffDate && x.Value == Value)
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Compares two instances of Attribute data by Effective Date so they'll sort so that the newest date is first
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		public static int CompareByDate(AttributeData x, AttributeData y)
		{
			if (x == null)
			{
				if (y == null)
				{
					return 0;
				}
				return 1;
			}

			if (y == null)
			{
				return -1;
			}

			// The arguments are swapped, so a later y against an earlier x gives a positive result
			// and x sorts after y, which puts the newest first; null entries sort to the end.
			return y.EffectiveDate.CompareTo(x.EffectiveDate);
		}
	}
}
