using System.Threading;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Holds the results of processing
    /// </summary>
    internal class WarmStartProcessingResult
    {
        // 
        // Members
        // 

        private long _processed;
        /// <summary>
        /// These counters are changed only through Interlocked so that parallel loaders can update
        /// them without a lock.
        /// </summary>
        private long _successes;
        private long _errors;
        private long _warnings;

        /// <summary>
        /// This is the total processed and was not skipped
        /// </summary>
        public long Processed
        {
            get
            {
                // Interlocked.Read gives a read of a long that cannot tear on 32-bit processes.
                return Interlocked.Read(ref _processed);
            }
        }

        /// <summary>
        /// Counter for sucesses
        /// </summary>
        public long Successes
        {
            get
            {
                return Interlocked.Read(ref _successes);
            }
        }

        /// <summary>
        /// Counter for warnings
        /// </summary>
        public long Warnings
        {
            get
            {
                return Interlocked.Read(ref _warnings);
            }
        }

        /// <summary>
        /// Counter for errors
        /// </summary>
        public long Errors
        {
            get
            {
                return Interlocked.Read(ref _errors);
            }
        }

        /// <summary>
        /// This will increment the correct counter
        /// </summary>
        public void Increment(WarmStartResults result)
        {
            // Always increment
            Interlocked.Increment(ref _processed);

            // Bump it
            switch (result)
            {
                // Nothing to do
                case WarmStartResults.Unknown:
                    break;

                // Sucess
                case WarmStartResults.Success:
                    Interlocked.Increment(ref _successes);
                    break;

                // Warning
                case WarmStartResults.Warning:
                    Interlocked.Increment(ref _warnings);
                    break;

                // Error
                case WarmStartResults.Error:
                    Interlocked.Increment(ref _errors);
                    break;
            }
        }
    }
}
