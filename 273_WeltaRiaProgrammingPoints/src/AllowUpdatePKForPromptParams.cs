/*
 * Defines two parameter types that pass an application object and a quote to the base quote
 * parameters. One also records whether the call concerns a copy.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class AllowUpdatePKForPromptParams : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Only the constructor sets this, so handlers can read the flag but not change it.
		/// </summary>
		public bool ForCopy { get; private set; }

		public AllowUpdatePKForPromptParams(clsApplicationObject appObject, clsQuotation quote, bool forCopy)
			: base(appObject, quote)
		{
			this.ForCopy = forCopy;
		}	
	}

	public class NewPKHasBeenReleasedForLineItemsParams : BaseQuoteProgrammingPointParams
	{
		public NewPKHasBeenReleasedForLineItemsParams(clsApplicationObject appObject, clsQuotation quote)
			: base(appObject, quote)
		{
		}
	}
}
