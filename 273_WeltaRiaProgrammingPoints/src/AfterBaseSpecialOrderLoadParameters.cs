using ZALDETIA.ApplicationObject;


namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterBaseSpecialOrderLoad"/> programming point.
    /// </summary>
    public class AfterBaseSpecialOrderLoadParameters : BaseProgrammingPointParams
    {
        /// <summary>
        /// Constructor for the <see cref="AfterBaseSpecialOrderLoadParameters"/> class.
        /// </summary>
        /// <param name="appObject">A <see cref="clsApplicationObject"/> object.</param>
        public AfterBaseSpecialOrderLoadParameters(clsApplicationObject appObject)
            : base(appObject)
        {
        }
    }

    /// <summary>
    /// Input Parameter for the <see cref="CommonProgrammingPointID.AfterBaseSpecialOrderLoad"/> programming point.
    /// </summary>
    /// <remarks>
    /// <para>
    /// Various controls on the Line Item Master Form related to Special Order may be toggle on/off. To provide a hook to programmatically toggle
    /// those controls, the <see cref="CommonProgrammingPointID.AfterBaseSpecialOrderLoad"/> programming point is invoked just before the line
    /// item master form is loaded, if the active config has been customized to hook up to this programming point. On program point invocation
    /// <see cref="AfterBaseSpecialOrderLoadResults"/> object is always required for programatic control over the special order controls visibility.
    /// </para>
    /// <para>
    /// To toggle visibility, set the appropriate visibility property in the result object. For example, if you are required to toggle the visibility 
    /// of the External App 1 controls, set the <see cref="ShowExternalApp1"/> property accordingly. To set the External App caption, set the 
    /// <see cref="ExternalApp1Caption"/> property.
    /// </para>
    /// </remarks>
    public class AfterBaseSpecialOrderLoadResults
    {
        /// <summary>
        /// Determines if the External App 1 group of controls will be displayed on the line item master form.
        /// </summary>
        /// <remarks>
        /// This value is generally edited in the <see cref="CommonProgrammingPointID.AfterBaseSpecialOrderLoad"/> programming point. Set
        /// the value to true for hose the external App 1 controls on the specal orders panel to be shown on the line item master form.
        /// </remarks>
        public bool? ShowExternalApp1 { get; set; }

        /// <summary>
        /// Holds the caption to be displayed alongside the External App 1 group box controls.
        /// </summary>
        public string ExternalApp1Caption { get; set; }
    }
}
