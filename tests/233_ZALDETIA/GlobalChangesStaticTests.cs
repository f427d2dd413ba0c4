/*
 * Runs the three static entry points for global, series and alternate global changes. The
 * programming points are mocked so their before-hooks refuse. The test records, in order, each
 * request for the quote's unsaved edits and each hook call. Each entry point must return false and
 * leave its list of changed IDs null, and no after-hook may run. The application object comes from
 * a temporary folder with an encrypted configuration, no local data access and a plain user.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.GlobalChanges;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class GlobalChangesStaticTests
    {
        // Global and series changes from the quote window (and those made on a new alternate) first take the window's
        // unsaved edits into the quote; a programming point that refuses then stops them before any window, with no lines
        // changed and no after-hook.
        [Fact]
        public void ARefusingProgrammingPointStopsGlobalAndSeriesChangesAfterTheEditsAreTaken()
        {
            string dir = Path.Combine(Path.GetTempPath(), "gc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                    { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true, User = new clsUser { UserName = "ann" } });
                var quote = new clsQuotation { QuotationID = Guid.NewGuid() };
                // One shared log in call order, filled by the event handler and by both hooks.
                var taken = new List<string>();
                // This handler fires whenever a change run asks for the window's unsaved edits.
                app.FireAcquireDirtyQuoteData += q => taken.Add("edits");
                var points = new Mock<AProgrammingPoints> { CallBase = true };
                // The hook logs itself and then returns false, which refuses the change.
                points.Setup(p => p.BeforeGlobalChanges(quote, app)).Returns(() => { taken.Add("before"); return false; });
                points.Setup(p => p.BeforeGlobalSeriesChanges(quote, app)).Returns(() => { taken.Add("before series"); return false; });

                using (Form window = new Form())
                {
                    Assert.False(GlobalChangesStatic.RunGlobalChanges(false, false, false, out List<Guid> changed, false, points.Object, quote, app, null,
                        window, true, null, -1));
                    Assert.Null(changed);
                    Assert.False(SeriesChangesStatic.RunSeriesChanges(false, out List<Guid> seriesChanged, false, points.Object, quote, app, null,
                        window, true, -1));
                    Assert.Null(seriesChanged);
                    // Starts as a non-null list so the later assertion shows that the call set it
                    // to null.
                    List<Guid> alternateChanged = new List<Guid>();
                    Assert.False(GlobalChangesStatic.RunGlobalChangesForAlternate(ref alternateChanged, points.Object, quote, app, window, null,
                        new GlobalChangeOptions()));
                    Assert.Null(alternateChanged);
                }
                // Each run logs the edits before its hook: global, then series, then alternate.
                // The alternate run uses the global before-hook.
                Assert.Equal(new[] { "edits", "before", "edits", "before series", "edits", "before" }, taken);
                // Times.Never fails the test if either after-hook ran with any arguments.
                points.Verify(p => p.AfterGlobalChanges(It.IsAny<clsQuotation>(), It.IsAny<clsApplicationObject>()), Times.Never());
                points.Verify(p => p.AfterGlobalSeriesChanges(It.IsAny<AfterGlobalSeriesChangesInfo>()), Times.Never());
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
