/*
 * Holds the chaos settings that SqlServerRetry's constructor passes to CreatePolicy: whether
 * injection is on, its rate, and at-most-once failing.
 */
using Polly;

namespace FENMERO.ParadigmSqlRetry.Simmy
{
    internal class ChaosConfiguration
    {
        public bool Enabled { get; }
        public double Rate { get; }
        public bool FailAtMostOnce { get; }

        public ChaosConfiguration(bool enabled, double rate, bool failAtMostOnce = false)
        {
            this.Enabled = enabled;
            this.Rate = rate;
            this.FailAtMostOnce = failAtMostOnce;
        }
    }
}
