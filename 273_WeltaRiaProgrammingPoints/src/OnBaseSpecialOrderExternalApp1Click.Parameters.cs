using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Represents the input parameters to the <see cref="CommonProgrammingPointID.OnBaseSpecialOrderExternalApp1Click"/> programming point.
    /// </summary>
    public class OnBaseSpecialOrderExternalApp1ClickParameters : BaseLineItemProgrammingPointParams
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="OnBaseSpecialOrderExternalApp1ClickParameters"/> class.
        /// </summary>
        /// <param name="appObject">An initialized <see cref="clsApplicationObject"/> object.</param>
        /// <param name="quote">The quote to which the specified line belongs.</param>
        /// <param name="li">The line item for which special order request is being initiated.</param>
        public OnBaseSpecialOrderExternalApp1ClickParameters(clsApplicationObject appObject, clsQuotation quote, clsLineItem li)
            : base(appObject, quote, li)
        {
        }

        /// <summary>
        /// Indicates if the external option ordering application option is available.
        /// </summary>
        public bool IsExternalApp1Available { get; set; }
    }

    /// <summary>
    /// Represents the result object from the <see cref="CommonProgrammingPointID.OnBaseSpecialOrderExternalApp1Click"/> programming point.
    /// </summary>
    public class OnBaseSpecialOrderExternalApp1ClickResults
    {
        /// <summary>
        /// Indicates if the external app1 should be launched.
        /// </summary>
        public bool LaunchExternalApp { get; set; }
    }
}
