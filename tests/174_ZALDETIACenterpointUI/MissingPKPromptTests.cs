/*
 * Builds the missing-key prompt over an application object from the shared helper. It raises a
 * click on the form itself, not on a button, and checks that the action stays Cancel and the
 * dialog result stays unset.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class MissingPKPromptTests
    {
        // A click on the prompt's background, away from its buttons, chooses nothing: the quote is not opened.
        [Fact]
        public void AClickBesideTheButtonsDoesNotOpenTheQuote()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mpk-" + Guid.NewGuid().ToString("N"));
            try
            {
                clsApplicationObject app = ReportingAndNotesTests.App(dir);
                app.TranslationConfig = new TranslationConfiguration(Application.CurrentCulture.Name);   // as the start sets it
                using (var prompt = new MissingPKPrompt(null, 2, false, true, true, app))
                {
                    // OnClick is protected on Control, so it is invoked through reflection with
                    // empty event args to stand for a click on the background.
                    typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(prompt, new object[] { EventArgs.Empty });

                    Assert.Equal(MissingPKPrompts.Cancel, prompt.Action);
                    Assert.Equal(DialogResult.None, prompt.DialogResult);
                }
            }
            finally
            {
                // Runs in finally, so the folder the helper filled is removed even when an
                // assertion fails.
                Directory.Delete(dir, true);
            }
        }
    }
}
