/*
 * Carries the fields of an add-machine request and converts them to and from a small XML document.
 * The root is AddMachineInfoInputParams, with one child element per property. GetSerialization
 * writes all six values as element text. LoadSerialization reads them back by the same element
 * names, so the two methods must keep their names in step.
 */
using System;
using System.Xml.Linq;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class AddMachineInfoInputParams
    {
        public AddMachineInfoInputParams()
        {
        }

        public int CacheRole { get; set; }
        public Guid MachineID { get; set; }
        public Guid UserID {get; set;}
        public string MachineName { get; set; }
        public string MachineInfo { get; set; }
        public string InternalIPAddress { get; set; }

        /// <summary>
        /// Guids are written in their default hyphenated form and CacheRole as a decimal integer,
        /// which are the forms LoadSerialization parses back. A null string property becomes an
        /// empty element and so reads back as an empty string.
        /// </summary>
        public string GetSerialization()
        {
            XDocument doc = new XDocument();

            doc.Add(
                new XElement("AddMachineInfoInputParams", new XElement("UserID", this.UserID), new XElement("MachineID", this.MachineID),
                    new XElement("MachineName", this.MachineName), new XElement("MachineInfo", this.MachineInfo), new XElement("InternalIPAddress", this.InternalIPAddress),
                    new XElement("CacheRole", this.CacheRole))
                );

            return doc.ToString();
        }

        public void LoadSerialization(string text)
        {
            // Null or empty input leaves every property unchanged. Otherwise all six child
            // elements must exist, UserID and MachineID must hold Guid text and CacheRole must
            // hold an integer, or the call throws.
            if (string.IsNullOrEmpty(text))
                return;

            XDocument doc = XDocument.Parse(text);
            this.UserID = new Guid(doc.Element("AddMachineInfoInputParams").Element("UserID").Value);
            this.MachineID = new Guid(doc.Element("AddMachineInfoInputParams").Element("MachineID").Value);
            this.MachineName = doc.Element("AddMachineInfoInputParams").Element("MachineName").Value;
            this.MachineInfo = doc.Element("AddMachineInfoInputParams").Element("MachineInfo").Value;
            this.InternalIPAddress = doc.Element("AddMachineInfoInputParams").Element("InternalIPAddress").Value;
            this.CacheRole = Int32.Parse(doc.Element("AddMachineInfoInputParams").Element("CacheRole").Value);
        }
    }
}
