/*
 * Round-trips an error report through internal types of the error handler assembly, reached by
 * reflection. One ErrorInformation is initialized from a thrown exception and serialized. A second
 * is initialized from that text and serialized again, and the exception's message must survive the
 * trip.
 */
using System;
using System.Reflection;
using Xunit;
using ZALDETIA.Errorhandler;

namespace Suite.Tests
{
    public class ErrorReportLoadTests
    {
        // A filtered error report (written without its assembly list) loads back with its exception.
        [Fact]
        public void AFilteredErrorReportLoadsBack()
        {
            Assembly errorHandler = typeof(ErrorHandler).Assembly;
            Type informationType = errorHandler.GetType("ZALDETIA.Errorhandler.ErrorInformation", true);
            // The true argument lets Activator use a non-public constructor of ErrorConfig.
            object config = Activator.CreateInstance(errorHandler.GetType("ZALDETIA.Errorhandler.ErrorConfig", true), true);
            object written = Activator.CreateInstance(informationType, config, null, AppDomain.CurrentDomain.BaseDirectory);
            Exception error;
            // The exception is thrown and caught so it carries a stack trace.
            try { throw new InvalidOperationException("door order failed"); }
            catch (Exception e) { error = e; }
            informationType.GetMethod("Initialize", new[] { typeof(Exception), typeof(Assembly) }).Invoke(written, new object[] { error, typeof(ErrorReportLoadTests).Assembly });
            string report = (string)informationType.GetMethod("GetSerialization", new[] { typeof(bool) }).Invoke(written, new object[] { true });

            object read = Activator.CreateInstance(informationType, config, null, AppDomain.CurrentDomain.BaseDirectory);
            informationType.GetMethod("Initialize", new[] { typeof(string) }).Invoke(read, new object[] { report });

            Assert.Contains("door order failed", (string)informationType.GetMethod("GetSerialization", new[] { typeof(bool) }).Invoke(read, new object[] { true }));
        }
    }
}
