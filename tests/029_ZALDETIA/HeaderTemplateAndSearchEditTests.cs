using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Moq;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class HeaderTemplateAndSearchEditTests
    {
        static clsApplicationObject App(string settings = "")
        {
            string dir = Path.Combine(Path.GetTempPath(), "ge-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid(), settings);
        }

        // Answers every message box the steps open (Yes where it asks), and counts them.
        static int Answering(Action steps)
        {
            int shown = 0;
            var dialogs = new Timer { Interval = 100 };
            dialogs.Tick += delegate
            {
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f is ZALDETIAMessageBox || f.GetType().Name == "MessageBoxForm").ToArray())
                {
                    shown++;
                    if (box is ZALDETIAMessageBox)
                        box.DialogResult = DialogResult.Yes;
                    else
                        box.Close();
                }
            };
            dialogs.Start();
            try { steps(); }
            finally { dialogs.Stop(); }
            return shown;
        }

        // The quote print headers: a saved header selected in the list, with only its address changed, saves under its
        // own name (Submit asks the control) and is not refused as a name that exists already.
        [Fact]
        public void ASavedHeaderWithANewAddressSavesUnderItsOwnName()
        {
            clsApplicationObject app = App();
            var me = new UserDataMgt { UserID = app.User.UserID, UserName = "Dana" };
            var header = new QuotePrintHeader { QuotePrintHeaderID = Guid.NewGuid(), RealName = "Main", FormattedAddressInfomation = "1 Elm St",
                AssignedUserID = me.UserID, UserID = me.UserID, RelatedUsers = new System.Collections.Generic.List<Guid> { me.UserID } };
            using (var form = new Form())
            using (var control = new QuotePrintHeaderControl())
            {
                form.Controls.Add(control);
                form.Show();
                control.Initialize(null, app, new UserDataMgtList { me }, app.User, me, false, false);
                control.QuotePrintHeaders = new QuotePrintHeaderList { header };
                control.Controls.Find("tbAddress", true)[0].Text = "2 Oak Ave";

                bool saved = false;
                Assert.Equal(0, Answering(() => saved = control.CheckUnsavedItem()));
                Assert.True(saved);
                Assert.Equal("2 Oak Ave", header.FormattedAddressInfomation);
                Assert.Equal(QuotePrintHeaderAction.Update, header.Action);
            }
        }

        // A configured search class that finds nothing at all (no result): the touch quote search says so, lists no
        // quote and puts the wait cursor back.
        [Fact]
        public void ASearchWithNoResultListsNothingAndRestoresTheCursor()
        {
            clsApplicationObject app = App("<config AdvancedSearchAssembly=\"Suite.Tests\"/><config AdvancedSearchClass=\"Suite.Tests.SearchFindingNothing\"/>");
            using (var form = new Form())
            using (var search = new TQQuoteSearch())
            {
                form.Controls.Add(search);
                form.Show();
                search.Initialize(app.DataAccess, app, false, false);

                Assert.Equal(2, Answering(() => search.FindButton.PerformClick()));   // the empty search's warning, then "no results"
                ListView list = search.Controls.Find("listView1", true).OfType<ListView>().Single();
                Assert.Equal(new[] { ZALDETIA.GeneralUI.GeneralUIResources.Strings.NoResultMsg }, list.Items.Cast<ListViewItem>().Select(i => i.Text));
                Assert.Equal(Cursors.Default, search.Cursor);
            }
        }

        // The template's information on a template quote: typing a new name or description, or ticking Active, marks
        // the quote as changed (QuoteSetDirty); loading the template does not.
        [Theory]
        [InlineData("textBoxTemplateName")]
        [InlineData("textBoxTemplateDescription")]
        [InlineData("checkBoxActive")]
        public void EditingTheTemplateMarksTheQuoteChanged(string field)
        {
            clsApplicationObject app = App();
            using (var info = new ctlTemplateInfo())
            {
                int dirty = 0;
                info.QuoteSetDirty += heavy => dirty++;
                Assert.True(info.Initialize(app, new clsTemplate { Name = "Kitchen", Description = "Standard kitchen" }, true));
                Assert.Equal(0, dirty);

                Control edited = info.Controls.Find(field, true)[0];
                if (edited is CheckBox)
                    ((CheckBox)edited).Checked = !((CheckBox)edited).Checked;
                else
                    edited.Text = "Kitchen 2";
                Assert.Equal(1, dirty);
            }
        }

        // Select client with "Restrict by parent": the user picks a parent (its own window lists parent clients only)
        // and searches; the search asks for that parent's children.
        [Fact]
        public void AChosenParentRestrictsTheClientSearch()
        {
            string dir = Path.Combine(Path.GetTempPath(), "sc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var parent = new ClientSearchInformation { ClientID = Guid.NewGuid(), ClientName = "Harbor Group", IntegrationID = "H" };
            var asked = new System.Collections.Generic.List<ClientSearchOptions>();
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            data.Setup(d => d.AreParentChildClientRelationshipsUsed()).Returns(true);
            data.Setup(d => d.GetClientSearchResults(It.IsAny<ClientSearchOptions>()))
                .Returns((ClientSearchOptions o) => { asked.Add(o); return new ClientSearchInformationList { parent }; });

            using (var form = new frmSelectClient(new clsApplicationConfiguration(dir), null, data.Object, true, false, false))
            {
                form.Show();
                var picker = new Timer { Interval = 100 };
                picker.Tick += delegate
                {
                    foreach (frmSelectClient parents in Application.OpenForms.OfType<frmSelectClient>().Where(f => f != form).ToArray())
                    {
                        parents.Controls.Find("txtClientName", true)[0].Text = "Harbor*";
                        ((Button)parents.Controls.Find("btnSearch", true)[0]).PerformClick();
                        ListView found = parents.Controls.Find("lvClients", true).OfType<ListView>().Single();
                        found.Items[0].Selected = true;
                        ((Button)parents.Controls.Find("btnSelect", true)[0]).PerformClick();
                    }
                };
                picker.Start();
                ((Button)form.Controls.Find("btnSelectParentClient", true)[0]).PerformClick();
                picker.Stop();
                Assert.Equal("Harbor Group", form.Controls.Find("txtParentClient", true)[0].Text);

                ((Button)form.Controls.Find("btnSearch", true)[0]).PerformClick();
                Assert.Equal(2, asked.Count);
                Assert.True(asked[0].OnlyParentClients);
                Assert.False(asked[1].OnlyParentClients);
                Assert.Equal(parent.ClientID, asked[1].RestrictByParentClient);
            }
        }
    }

    // A search class as the configuration names one (AdvancedSearchAssembly, AdvancedSearchClass) that returns no result.
    public class SearchFindingNothing : ZALDETIA.AdvancedSearch.BaseAdvancedSearch
    {
        public SearchFindingNothing(Guid userID, bool isManufacturer, bool isWebServiceEnable, IDataAccess dataAccess, clsApplicationObject app)
            : base(userID, isManufacturer, isWebServiceEnable, dataAccess, app) { }

        public override SearchResult DoSearch()
        {
            return null;
        }
    }
}
