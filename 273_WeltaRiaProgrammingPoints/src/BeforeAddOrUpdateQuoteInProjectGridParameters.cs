using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// value for the BeforeAddOrUpdateQuoteInProjectGrid program point
	/// </summary>
	public class BeforeAddOrUpdateQuoteInProjectGridParameters : BaseProgrammingPointParams
	{
		/// <summary>
		/// quote information being added to the grid
		/// </summary>
		public ProjectGridDisplayQuoteInfo Quote { get; set; }

		/// <summary>
		/// Row that we are adding the quote information to
		/// </summary>
		public object Row { get; set; }

		/// <summary>
		/// Parameter constructor
		/// </summary>
		/// <param name="quote"></param>
		/// <param name="appObject"></param>
		/// <param name="row"></param>
		public BeforeAddOrUpdateQuoteInProjectGridParameters(ProjectGridDisplayQuoteInfo quote, clsApplicationObject appObject, object row)
			: base(appObject)
		{
			// Row is an object, so the hook has to cast it to the grid's row type.
			Quote = quote;
			Row = row;
		}
	}
}
