using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Before Insert Line Item Program Point Wrapper Class
	/// </summary>
	public class BeforeInsertLineItemParam : BaseLineItemMasterProgrammingPointParams
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="appObject"></param>
		/// <param name="quote"></param>
		/// <param name="selectedLIM"></param>
		public BeforeInsertLineItemParam(clsApplicationObject appObject, clsQuotation quote, clsLineItemMaster selectedLIM)
			: base(appObject, quote,selectedLIM) {  }
	}
}
