namespace WeltaRia
{
	using System.Collections.Generic;

	/// <summary>
	/// A Step object as defined by the Step Set ZALDETIA for brand updating
	/// </summary>
	public class AvailableStepInformation
	{
		/// <summary>
		/// Initializes a new instance of the AvailableStepInformation class.
		/// </summary>
		public AvailableStepInformation()
		{
			// Starts empty so the ContainsKey lookups in AvailableStepSetInformation do not throw
			// on a new step.
			this.Questions = new Dictionary<AvailableStepQuestionTypes, Dictionary<string, AvailableStepQuestion>>();
		}

		/// <summary>
		/// Initializes a new instance of the AvailableStepInformation class.
		/// </summary>
		/// <param name="id">the ID of this step</param>
		/// <param name="displayName">the display name of this step</param>
		public AvailableStepInformation(int id, string displayName) : this()
		{
			this.ID = id;
			this.DisplayName = displayName;
		}

		/// <summary>
		/// Gets or sets the ID of this Step 
		/// </summary>
		public int ID
		{
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the Display Name (tag) of this Step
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
			// Used by GetSortedSteps as the sort key; values need not be unique or contiguous.
			get;
			set;
		}

		/// <summary>
		/// Gets or sets the Questions on the Step, defaults to an empty Dictionary
		/// </summary>
		public Dictionary<AvailableStepQuestionTypes, Dictionary<string, AvailableStepQuestion>> Questions
		{
			// Keyed first by question type, then by question ID, so the same ID may appear once
			// under each type.
			get;
			set;
		}
	}
}
