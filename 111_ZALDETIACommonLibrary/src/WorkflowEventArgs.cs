// WorkflowEventArgs: missing from the first commit; named only by the WorkflowEventHandler delegate (Events.cs), and
// no code reads a member of it, so it adds none to EventArgs.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowEventArgs : EventArgs
    {
    }
}
