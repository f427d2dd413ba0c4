namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    ///  Enumeration for WorkflowStatus types column in Workflow table
    /// </summary>
    public enum WorkflowStatusType
    {
        // Statuses DB table values
        None = 0, // Default value.  None is used for transactional statuses that were not imported from the Workflow table
        /// <summary>
        /// Values match the Workflow status column; Final statuses only allow one per user.
        /// </summary>
        Default = 1, // Statuses are "Floating."  These can be referenced at anytime
        Final = 2, // Status that files are in.  Statuses are transactional; users can only be assigned a single final status 
        Remove = 3, // These statuses were removed from the table 
        FirstStep = 4,
        InProgress = 5,
        // A status that follows a workflow group (the helper classes' verification check names it).
        Workflow = 6
    }
}
