using System;

namespace WeltaRia
{
	public static class QuestionExtraFieldTypeExtensions
	{
		public static ExtraFieldBaseType ToBaseType(this QuestionExtraFieldType extraFieldType)
		{
			// Values above 100 count as answer types. ConvertBaseType depends on each answer type
			// being its question type plus 100.
			if ((int)extraFieldType > 100)
			{
				return ExtraFieldBaseType.Answer;
			}

			return ExtraFieldBaseType.Question;
		}

		/// <summary>
		/// Attempts to convert the source item to a different base type.  If the resulting conversion
		/// is invalid, QuestionExtraFieldType.None is returned.  If the type is already the desired
		/// base type, the source is returned.
		/// </summary>
		/// <param name="source">
		/// The QuestionExtraFieldType instance to convert.
		/// </param>
		/// <param name="target">
		/// The base type to Convert the source type to.
		/// </param>
		/// <returns>
		/// The converted base type or QuestionExtraFieldType.None if the conversion isn't possible.
		/// </returns>
		public static QuestionExtraFieldType ConvertBaseType(this QuestionExtraFieldType source, ExtraFieldBaseType target)
		{
			// Shifts by 100 toward the target base type. For example, question type 5 becomes 105
			// as an answer type. When the shifted value is not defined in the enum, None is
			// returned.
			if (ToBaseType(source) == target)
			{
				return source;
			}

			int changeBy = 100;

			if (target == ExtraFieldBaseType.Question)
			{
				changeBy *= -1;
			}

			QuestionExtraFieldType result = (QuestionExtraFieldType)((int)source + changeBy);


			if (Enum.IsDefined(typeof(QuestionExtraFieldType), result) == false)
			{
				return QuestionExtraFieldType.None;
			}

			return result;
		}


		public static bool UsesIntId(this QuestionExtraFieldType source)
		{
			if (source == QuestionExtraFieldType.MullExtensibleQuestion ||
				source == QuestionExtraFieldType.MullExtensibleQuestionAnswer)
			{
				return true;
			}

			return false;
		}
	}
}
