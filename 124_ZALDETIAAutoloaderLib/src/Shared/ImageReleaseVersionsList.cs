/*
 * Keeps a flat list of ImageReleaseVersion records and stores it as XML grouped by zip file name.
 * There is one ImageRelease element per distinct file, each with Release children carrying Version
 * and Type attributes. LoadSerialization flattens that grouping back, copying the file name onto
 * each record it creates.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class ImageReleaseVersionsList : List<ImageReleaseVersion>
    {
        /// <summary>
        /// Groups keep the order in which each file name first appears, and records keep their list
        /// order within a group. Records whose ZipFileName is null form a group with a null key,
        /// which is skipped, so they are not written at all.
        /// </summary>
        public string GetSerialization()
        {
            var sbReleaseVersions = new StringBuilder();
            var settings = new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(sbReleaseVersions, settings))
            {
                writer.WriteStartElement("ImageReleaseVersionsList");

                foreach (var group in from obj in this group obj by obj.ZipFileName)
                {
                    if (group.Key != null)
                    {
                        writer.WriteStartElement("ImageRelease");
                        writer.WriteAttributeString("FileName", group.Key);

                        foreach (var releaseVersion in group)
                        {
                            writer.WriteStartElement("Release");
                            // Version and Type are written in their default ToString form, which
                            // LoadSerialization parses back with int.Parse and byte.Parse.
                            writer.WriteAttributeString("Version", releaseVersion.Version.ToString());
                            writer.WriteAttributeString("Type", releaseVersion.Type.ToString());
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                }
                writer.WriteEndElement();
            }
            return sbReleaseVersions.ToString();
        }

        /// <summary>
        /// Appends to the current contents. Each ImageRelease must have a FileName attribute and
        /// each Release a Version and a Type, or reading throws. For example, an ImageRelease with
        /// FileName a.zip holding one Release with Version 3 and Type 1 adds one record with those
        /// three values.
        /// </summary>
        public void LoadSerialization(string serializedInput)
        {
            if (string.IsNullOrEmpty(serializedInput))
                return;

            XDocument doc = XDocument.Parse(serializedInput);
            if (doc != null)
            {
                foreach (XElement imageReleaseVersions in doc.Element("ImageReleaseVersionsList").Elements("ImageRelease"))
                {
                    string zipFileName = imageReleaseVersions.Attribute("FileName").Value;

                    foreach (XElement imageReleaseVersion in imageReleaseVersions.Elements("Release"))
                    {
                        ImageReleaseVersion ver = new ImageReleaseVersion();
                        ver.ZipFileName = zipFileName;
                        ver.Version = int.Parse(imageReleaseVersion.Attribute("Version").Value);
                        ver.Type = byte.Parse(imageReleaseVersion.Attribute("Type").Value);

                        this.Add(ver);
                    }
                }
            }
        }

    }
}
