using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Programming Point Params received when invoking the <see cref="CommonProgrammingPointID.ValidateCompanyInfo"/> programming point
    /// </summary>
    public class ValidateCompanyInfoParams : BaseProgrammingPointParams
    {
        /// <summary>
        /// Holds details about the changes to important company/customer data fields that the customer is about to save.
        /// Use this information for verification purposes when validating the <see cref="CommonProgrammingPointID.ValidateCompanyInfo"/> programming point.
        /// </summary>
        public CompanyInfoChanges CompanyFieldChanges { get; set; }

        /// <summary>
        /// Collection of Customers that are associated with the Customer that are being updated.
        /// </summary>
        public TwoStepCompanyDataList TwoStepCompanyDataList { get; set; }

        /// <summary>
        /// Constructor <see cref="ValidateCompanyInfoParams"/>
        /// </summary>
        /// <param name="appObject"></param>
        public ValidateCompanyInfoParams(clsApplicationObject appObject)
            : base(appObject) {}
    }

    /// <summary>
    /// Results from the  <see cref="CommonProgrammingPointID.ValidateCompanyInfo"/> programming point.
    /// </summary>
    public class ValidateCompanyInfoResults
    {
        /// <summary>
        /// Holds the company field changes resulting from the programming point.
        /// </summary>
        public CompanyInfoChanges CompanyChangesResult { get; set; }

        /// <summary>
        /// Indicates if the validation was successfull or not. Set this flag to true if the results are valid or false
        /// if the validation failed. 
        /// </summary>
        public bool Success { get; set; }

        /// <summary>
        /// If the success is false, use this to indicate the reason for the failure.
        /// </summary>
        public CompanyInfoInvalidReasons InvalidReason { get; set; }

        /// <summary>
        /// If the validation failed, the programming point can set a custom error message to display instead
        /// of the default message.
        /// </summary>
        public string CustomErrorMessage { get; set; }

        /// <summary>
        /// Constructor <see cref="ValidateCompanyInfoResults"/>
        /// </summary>
        public ValidateCompanyInfoResults()
        {
            // Starts with an empty CompanyInfoChanges so the hook can fill fields without creating
            // it. Success stays false until the hook sets it, so a result that is never set counts
            // as failed.
            CompanyChangesResult = new CompanyInfoChanges();
        }
    }
}
