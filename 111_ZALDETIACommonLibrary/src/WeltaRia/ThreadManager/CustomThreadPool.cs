/*
 * Declares the thread pool's callback types. There are hooks before a work item runs (a ref flag
 * cancels it), after it runs, and on an exception (a ref flag marks it handled), plus progress,
 * controlled-start and general exception callbacks.
 */
using System;

namespace WeltaRia.ThreadManager
{
    public delegate void BeforeWorkItemHandler(CustomThreadPool pool, ThreadPoolWorkItem workItem, ref bool cancel);
    public delegate void AfterWorkItemHandler(CustomThreadPool pool, ThreadPoolWorkItem workItem);
    public delegate void ThreadPoolExceptionHandler(CustomThreadPool pool, ThreadPoolWorkItem workItem, Exception e, ref bool handled);
    public delegate void ThreadProgress(object sender);
    public delegate void ControlledThreadStart(ThreadController controller, object state);
    public delegate void ExceptionHandler(object sender, Exception e);
}
