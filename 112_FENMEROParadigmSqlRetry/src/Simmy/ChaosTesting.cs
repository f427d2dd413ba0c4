/*
 * Injects fake SQL Server failures into the policies built by CreatePolicy, so the retry path can
 * be exercised without a failing database. Simmy policies run Behaviour at the configured rate
 * whenever Enabled allows it. Behaviour counts its faults in the Polly Context and throws a
 * SqlException, built by reflection, that carries a randomly chosen error number. With
 * FailAtMostOnce set, that count stops injection for the rest of the execution, so the next retry
 * reaches the real work.
 */
using FENMERO.ParadigmSqlRetry.Policy;
using Polly;
using Polly.Contrib.Simmy;
using Polly.Contrib.Simmy.Behavior;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;

namespace FENMERO.ParadigmSqlRetry.Simmy
{
    internal class ChaosTesting
    {
        readonly ChaosConfiguration _configuration;
        /// <summary>
        /// Filled once in the static constructor and only read afterwards.
        /// </summary>
        private static readonly List<int> ErrorNumbersForChaos;
        /// <summary>
        /// System.Random is not thread-safe, so every draw from this shared instance is taken under
        /// Locker.
        /// </summary>
        private static readonly Random Random;
        private static readonly object Locker;

        static ChaosTesting()
        {
            ErrorNumbersForChaos = new List<int>();
            Random = new Random();
            Locker = new object();


            //Add Chaos error Numbers here
            //https://www.mssqltips.com/sqlservertutorial/3242/handling-errors-in-sql-server/
            ErrorNumbersForChaos.Add(49920);
            ErrorNumbersForChaos.Add(49919);
            ErrorNumbersForChaos.Add(49918);
            ErrorNumbersForChaos.Add(41839);
            ErrorNumbersForChaos.Add(41325); 
            ErrorNumbersForChaos.Add(41305);
        }
        public ChaosTesting(ChaosConfiguration configuration)
        {
            _configuration = configuration;
        }

        public InjectBehaviourPolicy CreateRetryChaos()
        {
            return MonkeyPolicy.InjectBehaviour(Behaviour, InjectionRate(), Enabled);
        }

        public AsyncInjectBehaviourPolicy CreateRetryChaosAsync()
        {
            return MonkeyPolicy.InjectBehaviourAsync(BehaviourAsync, InjectionRate(), EnabledAsync);
        }



        private void Behaviour(Context context, CancellationToken token)
        {
            // The Context lives for one Execute call across all its retry attempts, so FailCount
            // totals the injected faults of that execution.
            if (context.ContainsKey("FailCount"))
                context["FailCount"] = Convert.ToInt32(context["FailCount"]) + 1;
            else
            {
                context.Add("FailCount", 1);
            }

            // These SqlClient types have no public constructors, so non-public ones are invoked.
            // The argument lists must match those constructors, or creation throws.
            SqlError sqlError = CreateInstance<SqlError>(GetRandomErrorNumberForChaos(), null, null, null, null, null, null);
            SqlErrorCollection collection = CreateInstance<SqlErrorCollection>();
            // The error is appended straight to the collection's private errors list, because the
            // collection offers no public way to add one.
            collection.GetPrivateFieldValue<ArrayList>("errors").Add(sqlError);
            var exception = CreateInstance<SqlException>(string.Empty, collection, null, Guid.NewGuid());

            throw exception;
        }

        private Task BehaviourAsync(Context context, CancellationToken token)
        {
            if (context.ContainsKey("FailCount"))
                context["FailCount"] = Convert.ToInt32(context["FailCount"]) + 1;
            else
            {
                context.Add("FailCount", 1);
            }

            SqlError sqlError = CreateInstance<SqlError>(GetRandomErrorNumberForChaos(), null, null, null, null, null, null);
            SqlErrorCollection collection = CreateInstance<SqlErrorCollection>();
            collection.GetPrivateFieldValue<ArrayList>("errors").Add(sqlError);
            var exception = CreateInstance<SqlException>(string.Empty, collection, null, Guid.NewGuid());

            throw exception;
        }

        private bool Enabled(Context context, CancellationToken token)
        {
            if (_configuration.Enabled)
            {
                // Example with FailAtMostOnce set: the first attempt finds no FailCount and may
                // inject. After one injection FailCount is 1, so every later attempt returns
                // false.
                if (_configuration.FailAtMostOnce && context.ContainsKey("FailCount") && Convert.ToInt32(context["FailCount"]) > 0)
                    return false;
                else
                    return true;
            }
            else
                return false;
        }

        private async Task<bool> EnabledAsync(Context context, CancellationToken token)
        {
            if (_configuration.Enabled)
            {
                if (_configuration.FailAtMostOnce && context.ContainsKey("FailCount") && Convert.ToInt32(context["FailCount"]) > 0)
                    return await Task.FromResult(false);
                else
                    return await Task.FromResult(true);
            }
            else
                return await Task.FromResult(false);
        }
        private double InjectionRate()
        {
            return _configuration.Rate;
        }
        private static T CreateInstance<T>(params object[] args)
        {
            var type = typeof(T);
            var instance = type.Assembly.CreateInstance(
                type.FullName, true,
                BindingFlags.Instance | BindingFlags.NonPublic,
                null, args, null, null);
            return (T)instance;
        }
        /// <summary>
        /// Next's upper bound is exclusive, so the index stays within 0 to Count - 1. Only the draw
        /// is locked, because the list is never changed after construction.
        /// </summary>
        public static int GetRandomErrorNumberForChaos()
        {

            int chaosRandomIndex = 0;
            lock (Locker)
            {
                chaosRandomIndex = Random.Next(0, ErrorNumbersForChaos.Count);
            }

            return ErrorNumbersForChaos[chaosRandomIndex];
        }
    }
}
