using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class ApplicationLoadingEarlyCloseTests
    {
        // The program finishes loading before the splash window has appeared: closing it right away still closes it,
        // instead of leaving a "please wait" window that nothing can close.
        [Fact]
        public void CloseFormRightAfterShowSplashScreenClosesTheSplash()
        {
            ApplicationLoading.ShowSplashScreen(SystemIcons.Application, "Centerpoint", true);
            ApplicationLoading.CloseForm();

            Thread.Sleep(2000);
            Assert.DoesNotContain(Application.OpenForms.OfType<ApplicationLoading>().ToList(), f => !f.IsDisposed && f.Visible);
        }
    }
}
