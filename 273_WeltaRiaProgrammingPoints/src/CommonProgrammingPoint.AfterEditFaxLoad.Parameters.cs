using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.AfterEditFaxLoad"/> programming point.
    /// </summary>
    public class AfterEditFaxLoadParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// constructor for the <see cref="AfterEditFaxLoadParameters"/> class
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="appObject"></param>
        public AfterEditFaxLoadParameters(clsQuotation quote, clsApplicationObject appObject) : base(appObject, quote)
        { }
    }

    /// <summary>
    /// Class that is used as a result of invoking the <see cref="CommonProgrammingPointID.AfterEditFaxLoad"/> programming point.
    /// </summary>
    public class AfterEditFaxLoadResults
    {
        /// <summary>
        /// Override the To: email address
        /// </summary>
        public string EmailTo { get; set; }

        /// <summary>
        /// Override the max email body length
        /// </summary>
        public int MaxEmailBodyLength { get; set; }

        /// <summary>
        /// Specify the email body contents
        /// </summary>
        public string EmailBody { get; set; }

        /// <summary>
        /// Hide the email body text box
        /// </summary>
        public bool HideEmailBody { get; set; }

        /// <summary>
        /// Appends the text to the subject if provided
        /// </summary>
        public string AppendSubject { get; set; }
    }
}
