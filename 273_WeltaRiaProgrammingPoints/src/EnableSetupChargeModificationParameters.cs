using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Carries the quote and its quote level setup charge, which is null until set.
	/// </summary>
	public class EnableSetupChargeModificationParameters : BaseQuoteProgrammingPointParams
	{
		public EnableSetupChargeModificationParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) { }

		/// <summary>
		/// Setup Charge that has been removed from the line item masters and into the quote level setup charge object
		/// </summary>
		public SetupCharge SetupCharge { get; set; }
	}
}
