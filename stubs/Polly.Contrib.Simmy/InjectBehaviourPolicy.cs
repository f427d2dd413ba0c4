// Stand-in for Polly.Contrib.Simmy (not served by NuGet): runs the behaviour before the action when
// enabled says so and a roll falls under the injection rate.
using System;
using System.Threading;
using System.Threading.Tasks;

namespace Polly.Contrib.Simmy.Behavior
{
    public class InjectBehaviourPolicy : Policy
    {
        private readonly Action<Context, CancellationToken> _behaviour;
        private readonly double _injectionRate;
        private readonly Func<Context, CancellationToken, bool> _enabled;

        /// <summary>
        /// Unlike Simmy's constructor, this one does not check behaviour or enabled for null, so a
        /// null delegate fails only when Implementation first calls it.
        /// </summary>
        internal InjectBehaviourPolicy(Action<Context, CancellationToken> behaviour, double injectionRate, Func<Context, CancellationToken, bool> enabled)
        {
            _behaviour = behaviour;
            _injectionRate = injectionRate;
            _enabled = enabled;
        }

        protected override TResult Implementation<TResult>(Func<Context, CancellationToken, TResult> action, Context context, CancellationToken cancellationToken)
        {
            // The rate is not range-checked here, so a rate above 1 always injects and one below 0
            // never does; Simmy throws ArgumentOutOfRangeException for a rate outside 0 to 1.
            if (_enabled(context, cancellationToken) && MonkeyPolicy.Roll(_injectionRate))
                _behaviour(context, cancellationToken);
            return action(context, cancellationToken);
        }
    }

    public class AsyncInjectBehaviourPolicy : AsyncPolicy
    {
        private readonly Func<Context, CancellationToken, Task> _behaviour;
        private readonly double _injectionRate;
        private readonly Func<Context, CancellationToken, Task<bool>> _enabled;

        internal AsyncInjectBehaviourPolicy(Func<Context, CancellationToken, Task> behaviour, double injectionRate, Func<Context, CancellationToken, Task<bool>> enabled)
        {
            _behaviour = behaviour;
            _injectionRate = injectionRate;
            _enabled = enabled;
        }

        protected override async Task<TResult> ImplementationAsync<TResult>(Func<Context, CancellationToken, Task<TResult>> action, Context context, CancellationToken cancellationToken, bool continueOnCapturedContext)
        {
            if (await _enabled(context, cancellationToken).ConfigureAwait(continueOnCapturedContext) && MonkeyPolicy.Roll(_injectionRate))
                await _behaviour(context, cancellationToken).ConfigureAwait(continueOnCapturedContext);
            return await action(context, cancellationToken).ConfigureAwait(continueOnCapturedContext);
        }
    }
}
