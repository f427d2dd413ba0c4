/*
 * Pairs a worker thread with a status dialog. Every constructor first creates and shows a
 * frmThreadedTaskDialog, then may set its detail level or the thread. The thread can also be
 * supplied later through WorkerThread and must be set before StartTask, which marks it as a
 * background thread and starts it. UpdateStatusDialog forwards a level, range, current value and
 * message to the form's UpdateStatus.
 */
using System;

using System.Threading;

namespace ZALDETIA.BOMGenerator.Logic
{
    public class ThreadedTask
    {
        #region Private Members

        private Thread         oMainThread;  // This is the template function we want to run
        private frmThreadedTaskDialog oDialogForm;
        #endregion

        #region Constructors
        public ThreadedTask()
        {
            this.oDialogForm = new frmThreadedTaskDialog();
            this.oDialogForm.Show();
        }
        public ThreadedTask(TaskDialogDetail NewDetailLevel) : this()
        {
            this.oDialogForm.DetailLevel = NewDetailLevel;
        }
        public ThreadedTask(Thread NewThread) : this()
        {
            this.oMainThread = NewThread;
        }
        public ThreadedTask(Thread NewThread, TaskDialogDetail NewDetailLevel) : this(NewThread)
        {
            this.oDialogForm.DetailLevel = NewDetailLevel;
        }
        #endregion

        public void StartTask()
        {
            // A background thread does not keep the process running once all foreground threads
            // have ended.
            oMainThread.IsBackground = true;
            oMainThread.Start();
        }

        #region "Public Methods"
        public void UpdateStatusDialog(StatusLevel TargetStatusLevel, int MinimumValue, int MaximumValue, int CurrentValue, String Message)
        {
            this.oDialogForm.UpdateStatus(MinimumValue, MaximumValue, CurrentValue, Message, TargetStatusLevel);
        }
        #endregion

        #region "Public Properties"
        public Thread WorkerThread
        {
            get { return this.oMainThread; }
            set { this.oMainThread = value; }
        }

        public frmThreadedTaskDialog StatusDialog
        {
            get { return this.oDialogForm; }
        }
        #endregion "Public Properties"
    }
}
