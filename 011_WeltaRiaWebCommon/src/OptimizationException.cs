using System;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Class that represents a container for optimization errors.
	/// </summary>
	public class OptimizationException : System.Exception
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="message"></param>
		public OptimizationException(String message) :
			base(message)
		{ }
    }
}
