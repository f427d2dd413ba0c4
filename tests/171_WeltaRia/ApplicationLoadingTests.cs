using System;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class ApplicationLoadingTests
    {
        private static T WaitFor<T>(Func<T> probe) where T : class
        {
            for (int i = 0; i < 200; i++)
            {
                T found = probe();
                if (found != null) return found;
                Thread.Sleep(50);
            }
            return null;
        }

        // The loading splash the program shows while it starts: it opens on its own thread with the "please wait"
        // text for the application, ignores a close from outside, and CloseForm closes it.
        [Fact]
        public void ShowSplashScreenOpensTheLoadingWindowAndCloseFormClosesIt()
        {
            ApplicationLoading.ShowSplashScreen(SystemIcons.Application, "Centerpoint", true);
            Form splash = WaitFor(() => Application.OpenForms.OfType<ApplicationLoading>().FirstOrDefault(f => f.Visible));
            Assert.NotNull(splash);
            string expected = string.Format(SplashResources.Strings.PleaseWaitLoadingSplashText, "Centerpoint");
            Assert.Contains(splash.Controls.Cast<Control>().SelectMany(c => c.Controls.Cast<Control>()), c => c.Text == expected);

            splash.Invoke(new Action(splash.Close));
            Assert.False(splash.IsDisposed);

            ApplicationLoading.CloseForm();
            Assert.NotNull(WaitFor(() => splash.IsDisposed ? splash : null));
        }

        // A login that failed for the network offers the connectivity tests: the splash screen's launcher loads them from
        // the folder of the calling assembly (whose path has no backslash under Mono), and they ask the user, who answers No.
        [Fact]
        public void AfterANetworkFailure_TheConnectivityTestsAreOffered()
        {
            bool asked = false;
            using (var user = new System.Windows.Forms.Timer { Interval = 200 })
            {
                user.Tick += (s, e) =>
                {
                    Form question = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Text == "Centerpoint");
                    asked |= question != null;
                    question?.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == "No").PerformClick();
                };
                user.Start();
                WeltaRia.SplashScreen.FENMEROConnectivityTestsLauncher.TryPromptToRunTests("Centerpoint", "dealer", "s3cret", true);
            }
            Assert.True(asked);
        }
    }
}
