/*
 * Builds the ErrorHandler dialog from an exception that has an inner one, and reads its controls
 * directly. The single Label holds the outer message. The single TextBox holds a report that names
 * both exception types and the inner message.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.Errorhandler;

namespace Suite.Tests
{
    public class ErrorHandlerTests
    {
        // The error dialog shows the message and a report of the exception and its inner one.
        [Fact]
        public void ShowsTheMessageAndTheReportOfAnExceptionAndItsInnerOne()
        {
            var error = new InvalidOperationException("outer fault", new ArgumentException("inner fault"));
            using (var dialog = new ErrorHandler(error))
            {
                // OfType looks only at the dialog's direct controls, and Single fails unless
                // exactly one TextBox is among them.
                string report = dialog.Controls.OfType<TextBox>().Single().Text;

                Assert.Equal("outer fault", dialog.Controls.OfType<Label>().Single().Text);
                Assert.Contains("System.InvalidOperationException", report);
                Assert.Contains("System.ArgumentException", report);
                Assert.Contains("inner fault", report);
            }
        }
    }
}
