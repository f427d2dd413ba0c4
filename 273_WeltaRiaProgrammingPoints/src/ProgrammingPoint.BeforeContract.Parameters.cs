using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of contract validation programming duriong <see cref="CommonProgrammingPointID.BeforeContract"/>
    /// </summary>
    public class BeforeContractResult
    {
        /// <summary>
        /// Cosntant Programming Point result that specifies wether the contract can be performed or
        /// not.
        /// </summary>
        public bool Result { get; set; }

        /// <summary>
        /// Indicates if a Quote Consistency Check should be run as part of the contracting process.
        /// </summary>
        public bool RunConsistencyCheck { get; set; }

        /// <summary>
        /// Default constructor;
        /// </summary>
        public BeforeContractResult()
        {
            // Defaults to allowing the contract, so a hook that does nothing does not block
            // contracting.
            this.Result = true;
            // The consistency check is off unless the hook sets it to true.
            this.RunConsistencyCheck = false;
        }
    }

    /// <summary>
    /// Parameter for the programming point <see cref="CommonProgrammingPointID.BeforeContract"/>
    /// </summary>
    public class BeforeContractParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Constructor for the parameters for the programming point.
        /// <see cref="CommonProgrammingPointID.BeforeContract"/>
        /// </summary>
        /// <param name="quote">Active quote tha will be evaluated for contracting.</param>
        /// <param name="appObject">An active <see cref="clsApplicationObject"/> object representing the current session.</param>
        public BeforeContractParam(clsQuotation quote, clsApplicationObject appObject)
            : base(appObject, quote)
        {
        }
    }
}
