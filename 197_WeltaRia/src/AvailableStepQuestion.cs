namespace WeltaRia
{
	using System;

	/// <summary>
	/// A Question object as defined by the AvailableStep ZALDETIA for brand updating
	/// </summary>
	public class AvailableStepQuestion
	{
		/// <summary>
		/// Initializes a new instance of the AvailableStepQuestion class.
		/// </summary>
		/// <param name="questionID">the ID of this Question</param>
		/// <param name="questionType">the Type of this Question</param>
		/// <param name="displayName">the Display Name of this Question</param>
		/// <param name="displayOrder">the Display Order</param>
		public AvailableStepQuestion(string questionID, AvailableStepQuestionTypes questionType, string displayName, int displayOrder)
		{
			// QuestionID and QuestionType become the dictionary keys in AddQuestionToStep;
			// changing them after adding does not move the question.
			this.QuestionID = questionID;
			this.QuestionType = questionType;
			this.DisplayName = displayName;
			this.DisplayOrder = displayOrder;
		}

		/// <summary>
		/// Gets or sets the Question ID
		/// </summary>
		public string QuestionID
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the Question Type
		/// </summary>
		public AvailableStepQuestionTypes QuestionType
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the Display Name (tag) of this Question
		/// </summary>
		public string DisplayName
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the Display Order
		/// </summary>
		public int DisplayOrder
		{
			get;
			set;
		}
	}
}
