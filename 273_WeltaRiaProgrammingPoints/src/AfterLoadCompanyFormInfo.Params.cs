using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.AfterLoadCompanyFormInfo"/> programming point.
    /// </summary>
    public class AfterLoadCompanyFormInfo : BaseProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the Integration ID 2 value
        /// </summary>
        public string IntegrationID2 { get; set; }

        /// <summary>
        /// Gets or sets the read only flag
        /// </summary>
        public bool IntegrationID2ReadOnly { get; set; }

        /// <summary>
        /// Constructor <see cref="AfterLoadCompanyFormInfo"/> class
        /// </summary>
        /// <param name="appObject"></param>
        public AfterLoadCompanyFormInfo(clsApplicationObject appObject)
            : base(appObject) {}
    }

    /// <summary>
    /// Class that is used as a result of the <see cref="CommonProgrammingPointID.AfterLoadCompanyFormInfo"/> programming point.
    /// Use the <see cref="AfterLoadCompanyFormResult"/> to specify if the IntegrationId2 field is read-only 
    /// for each particular customer that is being loaded.
    /// </summary>
    public class AfterLoadCompanyFormResult
    {
        /// <summary>
        /// If this value is set to true or false, Configurator will set the readOnly attribute of the the Integration Id2 textbox field in the company information screen.
        /// </summary>
        public bool? IntegrationID2IsReadOnly { get; set; }

        /// <summary>
        /// If this value is set to true, Configurator will hide the Two-Step Pricing Mode and Markup Values tab from the company information screen.
        /// </summary>
        public bool HideTwoStepMarkupGroupBox { get; set; }
    }
}
