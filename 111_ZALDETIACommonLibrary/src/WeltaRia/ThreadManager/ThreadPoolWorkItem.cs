namespace WeltaRia.ThreadManager
{
    using System;
    using System.Threading;

    /// <summary>
    /// Holds a delegate and its arguments to run later, with an optional ID and a priority for
    /// whatever queues it.
    /// </summary>
    public class ThreadPoolWorkItem
    {
        private const int _PRIORITY_DEFAULT = 0;

        private System.Delegate target;
        private System.Object[] parameters;
        private int priority;
        private bool preserveParameters;
        private object id;

        /// <summary>
        /// Gets the target of the ThreadPoolWorkItem.
        /// </summary>
        public System.Delegate Target
        {
            get
            {
                return this.target;
            }
        }

        /// <summary>
        /// Gets the parameters of the ThreadPoolWorkItem.
        /// </summary>
        public System.Object[] Parameters
        {
            get
            {
                return this.parameters;
            }
        }

        /// <summary>
        /// Gets the priority of the ThreadPoolWorkItem.
        /// </summary>
        public int Priority
        {
            get
            {
                return this.priority;
            }
        }

        /// <summary>
        /// Indicates whether to preserve the parameters of the ThreadPoolWorkItem
        /// after invocation.
        /// </summary>
        public bool PreserveParameters
        {
            get
            {
                return this.preserveParameters;
            }
        }

        public object ID
        {
            get
            {
                return this.id;
            }
        }

        public ThreadPoolWorkItem(
            object id,
            bool preserveParameters,
            bool cloneParameters,
            int priority,
            System.Delegate target,
            params object[] parameters)
        {
            if (target == null)
            {
                throw new ArgumentNullException("target");
            }

            this.id = id;
            this.priority = priority;
            this.preserveParameters = preserveParameters;
            this.target = target;

            if (parameters != null)
            {
                // Clone copies only the array, so replacing slots in the caller's array afterwards
                // does not change these arguments, but the argument objects themselves are shared.
                // A null array leaves parameters null.
                this.parameters = cloneParameters ? (object[]) parameters.Clone() : parameters;
            }
        }

        /// <summary>
        /// Defaults are no ID, priority 0, and arguments copied and kept after invocation.
        /// </summary>
        public ThreadPoolWorkItem(System.Delegate target, params System.Object[] parameters)
            : this(id: null, preserveParameters: true, cloneParameters: true, priority: _PRIORITY_DEFAULT, target: target, parameters: parameters)
        {
        }

        internal void Invoke()
        {
            // Taken before the field is cleared so this call still gets its arguments. Without
            // preserveParameters, a second Invoke passes null.
            System.Object[] tempParameters = this.parameters;
            if (!this.preserveParameters)
            {
                // Don't prohibit garbage collection, just in case someone
                // maintains a reference to this WorkItem (like
                // ThreadSafePriorityQueue).
                this.parameters = null;
            }

            // A ThreadStart is called directly and any parameters are ignored.
            if (this.target is ThreadStart)
            {
                ((ThreadStart) this.target)();
                return;
            }

            // The ThreadPool(System.DynamicInvoke(System.Object[] args)) method expects
            // an array of arguments even if they is no arguments.  Passing args = null will result the exception
            // "TargetParameterCountException: Parameter count mismatch.".
            target.DynamicInvoke(tempParameters);
        }
    }
}
