using System;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Xml;
using SharedExternal;
using WeltaRiaEditor.Parts;
using Xunit;

namespace Suite.Tests
{
    public class PartsImportTests
    {
        // The parts import reads its file as PartsImport.Import does: the first row names the columns, upper-cased.
        private static XmlDocument ReadImportFile(string csv)
        {
            string path = Path.Combine(Path.GetTempPath(), "parts-" + Guid.NewGuid().ToString("N") + ".csv");
            File.WriteAllText(path, csv);
            try
            {
                using (XmlCsvReader xmlReader = new XmlCsvReader(new Uri(path), new NameTable()))
                {
                    xmlReader.FirstRowHasColumnNames = true;
                    xmlReader.ForceColumnsToUpperCase = true;
                    XmlDocument doc = new XmlDocument();
                    doc.Load(xmlReader);
                    return doc;
                }
            }
            finally { File.Delete(path); }
        }

        [Fact]
        public void AnImportRowBecomesAPart()
        {
            XmlDocument doc = ReadImportFile(
                "ID,PartNumber,PartExtendedDescription,PartDescription,PartStatus,PricingUnitOfMeasureSource,CutLengthUnitOfMeasure,NodeString\n" +
                "12,P-100,Vinyl sill,\"Sill, vinyl\",1,2,FT,Parts|Sills\n");
            Part part = new Part();
            string error;
            Assert.True(part.LoadFromImportXML(doc.DocumentElement.ChildNodes[0], out error), error);
            Assert.Equal(12, part.ID);
            Assert.Equal("P-100", part.PartNumber);
            Assert.Equal("Sill, vinyl", part.PartDescription);
            Assert.True(part.PartStatus);
            Assert.Equal(ZALDETIA.CommonLibrary.PartUnitOfMeasureSource.CutLength, part.PricingUnitOfMeasureSource);
            Assert.Equal("Parts|Sills", part.NodeString);
        }

        [Fact]
        public void ABrokenRowIsRefusedWithEachReason()
        {
            XmlDocument doc = ReadImportFile(
                "ID,PartStatus,PricingUnitOfMeasureSource,NodeString\n" +
                ",maybe,2,Parts||Sills\n");
            string error;
            Assert.False(new Part().LoadFromImportXML(doc.DocumentElement.ChildNodes[0], out error));
            Assert.Contains("Column ID is required and has no value.", error);
            Assert.Contains("Column PartStatus", error);
            Assert.Contains("Cut length unit of measure must be specified.", error);
            Assert.Contains("Node 2 in the node string has no name.", error);
        }

        // The edit form needs a parts database to open, so its Form part is built alone and a stored Part put in.
        [Fact]
        public void TrackPointKeepsAStoredPartActiveAvailableAndNotConfigurable()
        {
            const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Instance;
            PartEditForm form = (PartEditForm)FormatterServices.GetUninitializedObject(typeof(PartEditForm));
            typeof(Form).GetConstructor(Type.EmptyTypes).Invoke(form, null);
            try
            {
                typeof(PartEditForm).GetMethod("InitializeComponent", Any).Invoke(form, null);
                typeof(PartEditForm).GetMethod("PopulateListPriceUnits", Any).Invoke(form, null);
                Part stored = new Part { ID = 7, PartStatus = true, AvailableForPartsOnlyDealer = false, Configurable = true };
                typeof(PartEditForm).GetField("m_LoadedPart", Any).SetValue(form, stored);
                form.InitializeFromTrackPoint("9402", "Sill", 12.5f, 3f, "EA", "", null, "", "", DateTime.MinValue);
                Func<string, bool> isChecked = name => ((CheckBox)typeof(PartEditForm).GetField(name, Any).GetValue(form)).Checked;
                Assert.True(isChecked("chkActive"));
                Assert.True(isChecked("chkAvail"));
                Assert.False(isChecked("chkConfigurable"));
            }
            finally { form.Dispose(); }
        }
    }
}
