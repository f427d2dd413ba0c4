using System;
using System.Runtime.Serialization;
using Moq;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.QuoteManagement;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class NewQuoteSharedTests
    {
        // Naming the project of a new quote: a project the server knows by that name is taken with its stored data; the same
        // name again leaves the quote's project as it is.
        [Fact]
        public void AKnownProjectNameBringsTheStoredProject()
        {
            var stored = new ProjectData(12) { ProjectName = "Harbor View", OpportunityID = "OPP-7" };
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetProjectID("Harbor View", string.Empty, false)).Returns(12);
            data.Setup(d => d.LoadProject(12)).Returns(stored);
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var user = (clsUser)FormatterServices.GetUninitializedObject(typeof(clsUser));
            user.Manufacturer = true;
            app.User = user;
            app.AppConfig = (clsApplicationConfiguration)FormatterServices.GetUninitializedObject(typeof(clsApplicationConfiguration));
            app.RemoteDataAccessSQL = data.Object;
            var quote = new clsQuotation();

            NewQuoteShared.SetProjectInfo(app, quote, "Harbor View");

            Assert.Equal(12, quote.ProjectID);
            Assert.Same(stored, quote.ProjectInfo);
            NewQuoteShared.SetProjectInfo(app, quote, "Harbor View");
            data.Verify(d => d.LoadProject(12), Times.Once());
        }

        // A dealer's new quote (File > New > New quote's OK): a project the local database doesn't hold is asked of the
        // server, which knows it from a quote saved there, and comes with its data; a name the server doesn't know (the
        // default "Unassigned") leaves the quote without a project id.
        [Fact]
        public void ADealersProjectIsAskedOfTheServer()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                clsQuotation saved = DealerServer.SaveNewQuote(office, "Porch doors");
                saved.ProjectID = 7;
                saved.ProjectInfo = new ProjectData("Jones") { ProjectID = 7, OpportunityID = "OPP-7" };
                string error = "";
                Assert.True(new QuoteServerSave(office).DoServerSave(saved, ref error, true), error);
                clsApplicationObject laptop = server.Installation("laptop");
                var quote = new clsQuotation();

                NewQuoteShared.SetProjectInfo(laptop, quote, "Jones");

                Assert.Equal(7, quote.ProjectID);
                Assert.Equal("OPP-7", quote.ProjectInfo.OpportunityID);
                NewQuoteShared.SetProjectInfo(laptop, quote, "Unassigned");
                Assert.Equal(-1, quote.ProjectID);
            }
        }
    }
}
