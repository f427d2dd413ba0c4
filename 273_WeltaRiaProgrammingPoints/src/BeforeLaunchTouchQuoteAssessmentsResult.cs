namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Class for the result of the BeforeLaunchTouchQuoteAssessmentsResult program point
	/// </summary>
	public class BeforeLaunchTouchQuoteAssessmentsResult
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="success"></param>
		public BeforeLaunchTouchQuoteAssessmentsResult(bool success)
		{
			// Success can only be set here, so the outcome is fixed once the result is built.
			Success = success;
		}

		/// <summary>
		/// True, if the BeforeLaunchTouchQuoteAssessmentsResult program point was succesfully executed.
		/// </summary>
		public bool Success { get; private set; }
	}
}
