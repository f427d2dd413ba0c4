/*
 * Acts as a value key over three parts (question level, Guid id and integer id) so extra fields
 * can be grouped and looked up in dictionaries. Equality and hashing both use all three parts, and
 * a static Empty instance serves as a "no key yet" starting value.
 */
using System;

namespace WeltaRia
{
	/// <summary>
	/// Represents the key used to look up an extra field collection.
	/// </summary>
	internal struct ExtraFieldKey : IEquatable<ExtraFieldKey>
	{
		static ExtraFieldKey() 
        {
            // Empty holds the default level, Guid.Empty and Int32.MinValue, so a real field only
            // matches it if all three parts match those values.
            Empty = new ExtraFieldKey(default(QuestionExtraFieldType), Guid.Empty, Int32.MinValue);
        }

        public ExtraFieldKey(QuestionExtraFieldType questionLevel, Guid guidId, int intId)
            : this()
        {
            QuestionLevel = questionLevel;
            GuidId = guidId;
            IntID = intId;
        }

        public ExtraFieldKey(QuestionExtraField extraField)
            : this(extraField.QuestionExtraFieldType, extraField.QuestionID, extraField.QuestionIntID)
        { }

        public QuestionExtraFieldType QuestionLevel { get; private set; }

        public Guid GuidId { get; private set; }

        public int IntID { get; private set; }

        public static ExtraFieldKey Empty { get; private set; }

		#region [IEquatable<ExtraFieldKey> Implementation]
		public bool Equals(ExtraFieldKey other)
		{
			return QuestionLevel.Equals(other.QuestionLevel) && GuidId.Equals(other.GuidId) && IntID.Equals(other.IntID);
		}
		#endregion
	
		public override bool Equals(object obj)
		{
			if (obj is ExtraFieldKey)
			{
				var key = (ExtraFieldKey) obj;
				return Equals(key);
			}
		
			return false;
		}

		public override int GetHashCode()
		{
			// The hash uses the same three parts as Equals, so equal keys always hash alike.
			return new Tuple<QuestionExtraFieldType, Guid, int>(QuestionLevel, GuidId, IntID).GetHashCode();
		}
	}
}
