// Stand-in for Polly.Contrib.Simmy (not served by NuGet): only the behaviour-injection policies that
// FENMERO.ParadigmSqlRetry builds, written from its callers.
using System;
using System.Threading;
using System.Threading.Tasks;
using Polly.Contrib.Simmy.Behavior;

namespace Polly.Contrib.Simmy
{
    public static class MonkeyPolicy
    {
        private static readonly Random Random = new Random();

        /// <summary>True with the probability injectionRate (0 to 1).</summary>
        internal static bool Roll(double injectionRate)
        {
            lock (Random) return Random.NextDouble() < injectionRate;
        }

        public static InjectBehaviourPolicy InjectBehaviour(Action<Context, CancellationToken> behaviour, double injectionRate, Func<Context, CancellationToken, bool> enabled)
        {
            return new InjectBehaviourPolicy(behaviour, injectionRate, enabled);
        }

        public static AsyncInjectBehaviourPolicy InjectBehaviourAsync(Func<Context, CancellationToken, Task> behaviour, double injectionRate, Func<Context, CancellationToken, Task<bool>> enabled)
        {
            return new AsyncInjectBehaviourPolicy(behaviour, injectionRate, enabled);
        }
    }
}
