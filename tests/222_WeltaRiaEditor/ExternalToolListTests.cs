/*
 * Writes an ExternalToolList to an XML file through GenerateXMLNode and reads it back with
 * LoadFromXML, checking names, paths and order. The tool made without a path must come back with
 * an empty path, not null.
 */
using System;
using System.IO;
using System.Xml;
using WeltaRiaEditor;
using Xunit;

namespace Suite.Tests
{
    public class ExternalToolListTests
    {
        [Fact]
        public void TheEditorsExternalToolsAreSavedAndReadBack()
        {
            ExternalToolList tools = new ExternalToolList();
            tools.Add(new ExternalTool("Notepad", @"C:\Windows\notepad.exe"));
            tools.Add(new ExternalTool("Blank"));
            XmlDocument doc = new XmlDocument();
            // GenerateXMLNode builds the list's element inside the given document. It is appended
            // here as the document's root.
            doc.AppendChild(tools.GenerateXMLNode(doc));
            string path = Path.Combine(Path.GetTempPath(), "tools-" + Guid.NewGuid().ToString("N") + ".xml");
            doc.Save(path);
            try
            {
                ExternalToolList read = new ExternalToolList();
                read.LoadFromXML(path);
                Assert.Equal(2, read.Count);
                Assert.Equal("Notepad", read[0].Name);
                Assert.Equal(@"C:\Windows\notepad.exe", read[0].Path);
                Assert.Equal("Blank", read[1].Name);
                Assert.Equal("", read[1].Path);
            }
            finally { File.Delete(path); }
        }
    }
}
