using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// AfterLoadProjectQuote Program Point Arguments Class
	/// </summary>
	public class AfterLoadProjectQuoteParameters : BaseProgrammingPointParams
	{
		/// <summary>
		/// Project Quote Collection
		/// </summary>
		public ProjectGridDisplayQuoteInfoList ProjectQuotes { get; set; }

		/// <summary>
		/// Field Meta Data List with display labels for the fields
		/// </summary>
		public DisplayFieldMetaDataList FieldMetaData { get; set; }

		/// <summary>
		/// contructor
		/// </summary>
		/// <param name="projectQutoes"></param>
		/// <param name="appObject"></param>
		/// <param name="fieldMetaData"></param>
		public AfterLoadProjectQuoteParameters(ProjectGridDisplayQuoteInfoList projectQutoes, clsApplicationObject appObject, DisplayFieldMetaDataList fieldMetaData)
			: base(appObject)
		{
			// Both lists are stored as given, so hook edits reach the caller's lists.
			ProjectQuotes = projectQutoes;
			FieldMetaData = fieldMetaData;
		}
	}
}
