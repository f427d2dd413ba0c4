/*
 * Building a Testing object creates a ThreadedTask, which shows its dialog. It then gives the task
 * a thread running ATask with empty and zero arguments and the same task object, and starts that
 * thread.
 */
using System.Threading;

namespace ZALDETIA.BOMGenerator.Logic
{
    public class Testing
    {
        private delegate void ATaskDelegate(string sParamOne, int iParamTwo, ThreadedTask AssignedThreadedTask);

        public Testing()
        {
            ThreadedTask oTask = new ThreadedTask();
            oTask.WorkerThread = new System.Threading.Thread(() => ATask("", 0, oTask));
            oTask.StartTask();
        }

        private void ATask(string sParamOne, int iParamTwo, ThreadedTask AssignedThreadedTask)
        {
            ATaskDelegate MethodCall = new ATaskDelegate(this.ATask);
        }
    }
}
