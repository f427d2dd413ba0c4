/*
 * Tests the retry wrappers without any database by counting how often each delegate runs.
 * DbConnectionRetry is given a stub DbConnection type to use, and SqlServerRetry an
 * OnDemandConnection around a null connection. A retryCount of 1 allows at most two attempts, and
 * each retried error goes to the callback passed in, either a list or a counter. The last test
 * throws one exception instance across two separate calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.DbConnection;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;
using Xunit;

namespace Suite.Tests
{
    public class SqlRetryTests
    {
        // No SQL Server here: DbConnectionRetry takes any DbConnection type, so this one opens nothing.
        public class NoServerConnection : DbConnection
        {
            /// <summary>
            /// The property is settable so the wrapper can hand in its connection string; the
            /// delegate checks that it arrives.
            /// </summary>
            public override string ConnectionString { get; set; }
            public override string Database => "";
            public override string DataSource => "";
            public override string ServerVersion => "";
            /// <summary>
            /// The stub always reports Open and opens nothing, so no network access happens.
            /// </summary>
            public override ConnectionState State => ConnectionState.Open;
            public override void ChangeDatabase(string databaseName) { }
            public override void Close() { }
            public override void Open() { }
            /// <summary>
            /// Transactions and commands throw because no test here runs SQL.
            /// </summary>
            protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => throw new NotSupportedException();
            protected override DbCommand CreateDbCommand() => throw new NotSupportedException();
        }

        // chaosfailAtMostOnce only makes the first wait zero here: chaos itself stays off.
        [Fact]
        public void DbConnectionRetry_RetriesTransientFailure_GivesUpOnInvalidOperation()
        {
            var retries = new List<RetryError>();
            // retries.Add is the callback, so the list records each error that led to a retry.
            var retry = new DbConnectionRetry("Server=test", retries.Add, retryCount: 1, enableChaos: false, chaosRate: 0, chaosfailAtMostOnce: true);

            int calls = 0;
            string result = retry.ExecuteWithRetry<string, NoServerConnection>(conn =>
            {
                Assert.Equal("Server=test", conn.ConnectionString);
                // The first call throws a timeout, which is retried: the second call returns ok
                // and exactly one error is recorded.
                if (++calls == 1) throw new TimeoutException("dropped");
                return "ok";
            });
            Assert.Equal("ok", result);
            Assert.Equal(2, calls);
            Assert.IsType<TimeoutException>(Assert.Single(retries).Error);

            calls = 0;
            // An InvalidOperationException is not retried: the delegate runs once and the list
            // still holds only the earlier timeout.
            Assert.Throws<InvalidOperationException>(() => retry.ExecuteWithRetry<string, NoServerConnection>(conn => { calls++; throw new InvalidOperationException(); }));
            Assert.Equal(1, calls);
            Assert.Single(retries);
        }

        [Fact]
        public void SqlServerRetry_OnlyRetriesTransientErrors()
        {
            int retries = 0;
            // With retryAllExceptions off, only errors the wrapper counts as transient are
            // retried.
            var retry = new SqlServerRetry("Server=test", e => retries++, retryAllExceptions: false, retryCount: 1, enableChaos: false, chaosRate: 0, chaosfailAtMostOnce: true);
            // The null connection is never touched, because every delegate throws before using c.
            var conn = new OnDemandConnection((IDbConnection)null);

            // Not a transient SQL error, and retryAllExceptions is off: one attempt only.
            int calls = 0;
            Assert.Throws<ArgumentException>(() => retry.ExecuteWithRetry(conn, c => { calls++; throw new ArgumentException(); }));
            Assert.Equal(1, calls);

            calls = 0;
            // A timeout is retried once, so the delegate runs twice and the counter goes up once.
            Assert.Throws<TimeoutException>(() => retry.ExecuteWithRetry(conn, c => { calls++; throw new TimeoutException(); }));
            Assert.Equal(2, calls);
            Assert.Equal(1, retries);
        }

        [Fact]
        public void ExceptionThatAlreadyExhaustedItsRetries_IsNotRetriedAgain()
        {
            // The callback is null, so retries happen without anything being notified.
            var retry = new DbConnectionRetry("Server=test", null, retryCount: 1, enableChaos: false, chaosRate: 0, chaosfailAtMostOnce: true);
            var error = new ArgumentException();
            int calls = 0;
            Func<NoServerConnection, int> fail = conn => { calls++; throw error; };

            // Under DbConnectionRetry an ArgumentException is retried, giving two calls.
            Assert.Throws<ArgumentException>(() => retry.ExecuteWithRetry(fail));
            Assert.Equal(2, calls);
            calls = 0;
            // The same exception instance is thrown again, and the wrapper is expected to
            // recognise that it already used up its retries, so it runs only once.
            Assert.Throws<ArgumentException>(() => retry.ExecuteWithRetry(fail));
            Assert.Equal(1, calls);
        }
    }
}
