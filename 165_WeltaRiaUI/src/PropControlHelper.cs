using System.Collections;

using WeltaRia.BusinessLogic;
using DorroTo.PropControl;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.UI
{
	/// <summary>
	/// Converts between the property grid's answer objects and business-layer answers, and fills
	/// the grid's choice lists for questions and dimensions.
	/// </summary>
	public class PropControlHelper
	{
		public static PropChangedAnswer GetPropChangedAnswer(PropChangeEventArgs e)
		{
			PropListAnswer PCListAnswer=null;
			PropChangedAnswer PCAnswer;

			// The list-answer check comes first because it carries an ID, an integer ID and a
			// display name; any answer type not matched below yields an empty PropChangedAnswer
			// rather than null.
			PCListAnswer = e.Answer as PropListAnswer;
			if (PCListAnswer != null)
			{
				PCAnswer = new PropChangedAnswer(PCListAnswer.ID, PCListAnswer.IntID, PCListAnswer.DisplayName);
			}
			else if (e.Answer is string)
			{
				PCAnswer = new PropChangedAnswer((string)e.Answer);
			}
			else if (e.Answer is Standard)
			{
				PCAnswer = new PropChangedAnswer((Standard)e.Answer);
			}
			else if (e.Answer is WindowCallSizeAnswer)
			{
				PCAnswer = new PropChangedAnswer((WindowCallSizeAnswer)e.Answer);
			}
			else
			{
				PCAnswer = new PropChangedAnswer();
			}
			return PCAnswer;
		}

		/// <summary>
		/// Returns the business-layer answer text and sets attrType to match the question type.
		/// allAnswers may be null when only the text is wanted; otherwise only visible answers are
		/// appended, so hidden answers never reach the drop-down.
		/// </summary>
		public static string GetQuestionAnswerString(Question question, string mixedAnswerLabel, bool common, ArrayList allAnswers, ref PropAttributeType attrType, ref bool invalidQuestionType, NumericDisplayParameters numericDisplayParameters)
		{
			string sValue = BusinessLogicQandA.GetQuestionAnswerString(question, mixedAnswerLabel, common, ref invalidQuestionType, numericDisplayParameters);

			// Continuous sets attrType but adds no list entries; any other type leaves attrType as
			// the caller passed it.
			switch (question.QuestionType)
			{
				case QuestionTypes.MultiChoiceNumeric:
					attrType = PropAttributeType.DropList;
					if (allAnswers != null)
					{
						foreach (Answer answ in question.Answers)
						{
							if (answ.Visible)
							{
								PropListAnswer PCAnswer = new PropListAnswer();
								//because of the library updates, need to convert measurement value to display value before 
								//passing it to property control
								PCAnswer.DisplayName = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, question.UOMConversion, numericDisplayParameters.FractionTolerance, answ.DisplayName);
								PCAnswer.ID = answ.ID;
								allAnswers.Add(PCAnswer);
							}
						}
					}
					break;
				// Text answers go to the list with their display names unconverted, unlike
				// numeric ones.
				case QuestionTypes.MultiChoiceText:
					attrType = PropAttributeType.DropList;
					if (allAnswers != null)
					{
						foreach (Answer answ in question.Answers)
						{
							if (answ.Visible)
							{
								PropListAnswer PCAnswer = new PropListAnswer();
								PCAnswer.DisplayName = answ.DisplayName;
								PCAnswer.ID = answ.ID;
								allAnswers.Add(PCAnswer);
							}
						}
					}
					break;
				case QuestionTypes.Continuous:
					attrType = PropAttributeType.DropList;
					break;
				default:
					break;
			}

			return sValue;
		}


		/// <summary>
		/// Same as the question version, but every type except MultiChoiceText becomes a drop-down,
		/// so attrType is always set here.
		/// </summary>
		public static string GetDimensionAnswerString(Dimension dimension, string mixedAnswerLabel, bool common, ArrayList allAnswers, ref PropAttributeType attrType, ref bool invalidQuestionType, NumericDisplayParameters numericDisplayParameters)
		{
			string sValue = BusinessLogicQandA.GetDimensionAnswerString(dimension, mixedAnswerLabel, common, ref invalidQuestionType, numericDisplayParameters);

			switch (dimension.QuestionType)
			{
				case QuestionTypes.MultiChoiceNumeric:
					attrType = PropAttributeType.DropList;
					if (allAnswers != null)
					{
						foreach (Answer answ in dimension.Answers)
						{
							if (answ.Visible)
							{
								PropListAnswer PCAnswer = new PropListAnswer();
								//because of the library updates, need to convert measurement value to display value before
								//passing it to property control
								PCAnswer.DisplayName = GeneralMath.DoFrontEndConversion(numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, dimension.ConvertUOM, numericDisplayParameters.FractionTolerance, answ.DisplayName);
								PCAnswer.ID = answ.ID;
								allAnswers.Add(PCAnswer);
							}
						}
					}
					break;
				case QuestionTypes.MultiChoiceText:
					attrType = PropAttributeType.DropDownCheckBox;
					break;
				default:
					attrType = PropAttributeType.DropList;
					break;
			}

			return sValue;
		}
	}
}
