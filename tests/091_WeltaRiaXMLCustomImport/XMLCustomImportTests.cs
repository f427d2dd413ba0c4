using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using WeltaRia.CustomImport;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    // The XML EDI import as the main window's Import XML EDI loads it (Form1's CreateXMLImportClass): the assembly and class
    // the settings name (XMLCustomEDIAssembly, XMLCustomEDIClass), run on the client's application object.
    public class XMLCustomImportTests
    {
        private static IEnumerable<Control> All(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                yield return c;
                foreach (Control d in All(c)) yield return d;
            }
        }

        // The user picks the file in the open dialog; the windows shown after it (the import's report) are closed.
        private static Timer AnswerTheDialogs(string file, List<string> shown)
        {
            Timer timer = new Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    ComboBox name = All(form).OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    Button open = All(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == "Open");
                    if (name != null && open != null)
                    {
                        name.Text = file;
                        open.PerformClick();
                    }
                    else
                    {
                        shown.Add(string.Join("\n", All(form).Select(c => c.Text)) + form.Text);
                        form.Close();
                    }
                }
            };
            return timer;
        }

        // The file's quote is made with its line (a line priced by the import, which skips the configurator) and saved
        // through the client's data access; the import hands the saved quote to the project list.
        [Fact]
        public void TheXmlFileTheUserPicksBecomesASavedQuote()
        {
            string dir = Path.Combine(Path.GetTempPath(), "xmledi-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // the client's settings, and the program's folder: the import's own application object reads the settings beside
            // its DLL (the program's, where they are installed; written here where they are not, and removed again)
            string bin = AppDomain.CurrentDomain.BaseDirectory;
            List<string> created = new[] { "Paradigm.config.enc", "paradigmIP.config", "centerpoint.db3" }.Where(f => !File.Exists(Path.Combine(bin, f))).ToList();
            foreach (string folder in created.Contains("Paradigm.config.enc") ? new[] { dir, bin } : new[] { dir })
            {
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/><config XMLCustomEDIAssembly=\"WeltaRia.XMLCustomImport\"/><config XMLCustomEDIClass=\"WeltaRia.XMLCustomImport.clsXMLEDIImportAPI\"/></CONFIGURATION>",
                    Path.Combine(folder, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(folder, "paradigmIP.config"), "<CONFIGURATION/>");
            }
            try
            {
            clsApplicationObject app = new clsApplicationObject(new ApplicationObjectCreationParams { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), User = new clsUser { UserID = Guid.NewGuid() } });
            var server = new Mock<ARemoteDataAccessSQL>();
            clsQuotation saved = null;
            server.Setup(r => r.AddSmartQuote(It.IsAny<clsQuotation>(), Guid.Empty)).Callback<clsQuotation, Guid>((q, u) => saved = q).Returns(true);
            List<clsLineItemMaster> lines = new List<clsLineItemMaster>();
            server.Setup(r => r.AddSmartLineItemMaster(It.IsAny<Guid>(), It.IsAny<clsLineItemMaster>())).Callback<Guid, clsLineItemMaster>((q, m) => lines.Add(m)).Returns(true);
            app.RemoteDataAccessSQL = server.Object;
            string file = Path.Combine(dir, "order.xml");
            File.WriteAllText(file, "<Orders><Order><Quote><PONumber Value=\"PO-881\"/><QuoteName Value=\"Porch\"/><LineItems><Line>" +
                "<LineQty Value=\"2\"/><Comment Value=\"Porch\"/><ConfiguratorType Value=\"" + (int)ZALDETIA.CommonLibrary.ConfiguratorTypes.EDI + "\"/>" +
                "<DealerPrice Value=\"150\"/><ProductCode Value=\"SKU-9\"/><Description Value=\"Storm door\"/></Line></LineItems></Quote></Order></Orders>");
            List<string> shown = new List<string>();

            ACustomEDIImport import = (ACustomEDIImport)Assembly.Load(app.AppConfig.XMLCustomEDIAssembly).CreateInstance(app.AppConfig.XMLCustomEDIClass, true);
            using (Timer dialogs = AnswerTheDialogs(file, shown))
            {
                dialogs.Start();
                import.Run(app);
            }

            Assert.NotNull(saved);
            Assert.Equal(new object[] { saved.QuotationID }, import.QuoteIDs.ToArray());
            Assert.Equal("PO-881", saved.PONumber);
            clsLineItem line = (clsLineItem)Assert.Single(lines).LineItems[0];
            Assert.Equal(new object[] { "SKU-9", "Storm door", 150d, 2f }, new object[] { line.ProductCode, line.Description, line.DealerPrice, line.Quantity });
            Assert.Contains(shown, s => s.EndsWith("XML EDI Import"));   // the report was shown
            server.Verify(r => r.AddSmartLineItemMaster(saved.QuotationID, It.IsAny<clsLineItemMaster>()), Times.Once());
            }
            finally
            {
                foreach (string f in created)
                    File.Delete(Path.Combine(bin, f));
                Directory.Delete(dir, true);
            }
        }

        // An import file saved and loaded again keeps the IDs of its questions and their answers.
        [Fact]
        public void ASavedImportFileKeepsItsQuestionAndAnswerIDs()
        {
            var answer = new WeltaRia.XMLCustomImport.Answer { BackendName = "WHITE", InputName = "White" };
            var question = new WeltaRia.XMLCustomImport.Question { BackendName = "COLOR" };
            question.AnswerList.Add(answer);
            var field = new WeltaRia.XMLCustomImport.Field();
            field.Questions.Add(question);
            var file = new WeltaRia.XMLCustomImport.ImportFile("Orders");
            file.FieldList.Add(field);

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(file.GetSerialization());
            var read = new WeltaRia.XMLCustomImport.ImportFile();
            read.LoadSerialization(doc.DocumentElement);

            WeltaRia.XMLCustomImport.Question readQuestion = read.FieldList[0].Questions[0];
            Assert.Equal(new[] { question.ID, answer.ID }, new[] { readQuestion.ID, readQuestion.AnswerList[0].ID });
        }
    }
}
