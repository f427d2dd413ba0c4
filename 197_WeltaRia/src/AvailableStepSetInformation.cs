namespace WeltaRia
{
	using System;
	using System.Collections.Generic;
	using System.Linq;

	/// <summary>
	/// An object representing an Available Step Set
	/// </summary>
	public class AvailableStepSetInformation
	{
		/// <summary>
		/// Initializes a new instance of the AvailableStepSetInformation class.
		/// </summary>
		public AvailableStepSetInformation()
		{
			// Starts empty rather than null, so AddQuestionToStep and GetSortedSteps can be called
			// on a new set; assigning null to Steps later makes both throw.
			Steps = new Dictionary<int, AvailableStepInformation>();
		}

		/// <summary>
		/// Initializes a new instance of the AvailableStepSetInformation class.
		/// </summary>
		/// <param name="id">the ID of this step set</param>
		/// <param name="displayName">the display name of this step set</param>
		public AvailableStepSetInformation(int id, string displayName) : this()
		{
			this.ID = id;
			this.DisplayName = displayName;
			// -1 marks a set not yet tied to a brand; the parameterless constructor leaves BrandID
			// at 0 instead.
			this.BrandID = -1;
		}

		/// <summary>
		/// Gets or sets the Available Step Set ID
		/// </summary>
		public int ID
		{
			get;
			set;
		}

        /// <summary>
        /// Gets or sets the brand's ID that this sets is set up for
        /// </summary>
        public int BrandID
        {
            get;
            set;
        }

		/// <summary>
		/// Gets or sets the Display Name (tag) of the Available Step Set
		/// </summary>
		public string DisplayName
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets a value indicating whether this is the default Available Step Set for new data
		/// </summary>
		public bool IsDefault
		{
			get;
			set;
		}

		/// <summary>
		/// Returns the Step in this Step Set that matches the provided Question ID and Type
		/// </summary>
		/// <param name="questionID">The Question ID to the search for</param>
		/// <param name="questionType">The Question Type to search for</param>
		/// <returns>The Step that this Step Set contains in the provided Question ID</returns>
		public AvailableStepInformation GetStepByQuestionIDAndType(string questionID, AvailableStepQuestionTypes questionType)
		{
			AvailableStepInformation step = null;

			// With a null or empty Steps dictionary the loop is skipped and null is returned.
			if (this.Steps != null && this.Steps.Values.Count > 0)
			{
				// There is no break, so when several steps hold the same question the last one
				// enumerated wins, and dictionary enumeration order is not guaranteed.
				foreach (AvailableStepInformation iter in this.Steps.Values)
				{
					// Question IDs match ignoring case only when the inner dictionary was created
					// by AddQuestionToStep; an inner dictionary assigned from outside keeps its
					// own comparer.
					if (iter.Questions.ContainsKey(questionType) && iter.Questions[questionType].ContainsKey(questionID))
					{
						step = iter;
					}
				}
			}

			return (step);
		}
        
		/// <summary>
		/// Adds a Question to this Set, placing it in the provided question type on the provided Step
		/// </summary>
		/// <param name="question">The Question To add</param>
		/// <param name="stepID">The Step to add the Question to</param>
		public void AddQuestionToStep(AvailableStepQuestion question, int stepID)
		{
			AvailableStepInformation step = null;

			// An unknown stepID is ignored silently; the question is not added anywhere.
			if (this.Steps.TryGetValue(stepID, out step))
			{
				if (!step.Questions.ContainsKey(question.QuestionType))
				{
					// The inner dictionary ignores case, so IDs "ab" and "AB" count as the same
					// question.
					step.Questions.Add(question.QuestionType, new Dictionary<string, AvailableStepQuestion>(StringComparer.OrdinalIgnoreCase));
				}

				// A duplicate question ID keeps the first question added; the later one is dropped
				// without notice.
				if (!step.Questions[question.QuestionType].ContainsKey(question.QuestionID))
				{
					step.Questions[question.QuestionType].Add(question.QuestionID, question);
				}
			}
		}
        
		/// <summary>
		/// Gets or sets a Dictionary containing all the Steps that this Set defines.
		/// </summary>
		public Dictionary<int, AvailableStepInformation> Steps
		{
			get;
			set;
		}

		/// <summary>
		/// Get a sorted list of Steps for display (vs the dictionary where sorting
		/// in a foreach is not guaranted).
		/// </summary>
		/// <returns>A Sorted List of Available Steps</returns>
		public List<AvailableStepInformation> GetSortedSteps()
		{
			// OrderBy is a stable sort, so steps with equal DisplayOrder keep the dictionary's
			// enumeration order.
			return (this.Steps.Values.OrderBy(x => x.DisplayOrder).ToList());
		}

		/// <summary>
		/// Return a string representation of the Step Set
		/// </summary>
		/// <returns>The string representation of the object</returns>
		public override string ToString()
		{
			return (this.DisplayName);
		}
	}
}
