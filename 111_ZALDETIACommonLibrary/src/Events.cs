namespace ZALDETIA.CommonLibrary
{
    // Events for the Workflow Class 
    public delegate void WorkflowEventHandler(object sender, WorkflowEventArgs args);
}
