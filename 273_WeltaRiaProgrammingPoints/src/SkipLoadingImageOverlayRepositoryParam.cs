using ZALDETIA.CommonLibrary.Quotation;
namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// param class for checking whether or not to skip loading image
	/// overlay repository.
	/// </summary>
	public class SkipLoadingImageOverlayRepositoryParam
	{
		/// <summary>
		/// clsQuotation object
		/// </summary>
		public clsQuotation Quote { get; private set; }

		/// <summary>
		/// The quote cannot be replaced after construction.
		/// </summary>
		public SkipLoadingImageOverlayRepositoryParam(clsQuotation quote)
		{
			Quote = quote;
		}
	}
}
