using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.ConfiguratorAndEditor
{
    /// <summary>
    /// Summary description for ConfiguratorUtilities.
    /// </summary>
    public class ConfiguratorUtilities
    {
        /// <summary>
        /// This class should not be instantiated since it contains 
        /// a collection of static helper methods for configurators.
        /// </summary>
        private ConfiguratorUtilities()
        {
        }

        /// <summary>
        /// This function checks to see if an xml document that represents a processing response contains
        /// any errors, warnings, or information. You should pass the entire document, not just the message
        /// node of the document.
        /// </summary>
        /// <param name="sXML">The processing response document to check for message nodes.</param>
        public static bool HasMessage( string sXML )
        {
            // MessageCount stops at the first match, so the result is either 0 or 1.
            return ( ConfiguratorUtilities.MessageCount(sXML,null,true) == 1 );
        }
        
        /// <summary>
        /// This function checks to see if an xml document that represents a processing response contains
        /// any errors, warnings, or information. You should pass the entire document, not just the message
        /// node of the document.
        /// </summary>
        /// <param name="sXML">The processing response document to check for message nodes.</param>
        /// <param name="type">The error level to check for within the response.</param>
        public static bool HasMessage( string sXML, PKConversionErrorLevelsCommonLibrary type )
        {
            return (ConfiguratorUtilities.MessageCount(sXML, type, true) == 1 );
        }

        /// <summary>
        /// This function returns the number of message nodes within an XML document that match the
        /// error level passed.
        /// </summary>
        /// <param name="sXML">The processing response document to check for message nodes.</param>
        /// <param name="type">The error level to check for within the response.</param>
        /// <returns>A count of existing message nodes that match the error level passed.</returns>
        public static int MessageCount( string sXML, PKConversionErrorLevelsCommonLibrary type )
        {
            return ConfiguratorUtilities.MessageCount(sXML, type, false );
        }

        public static string GenerateFatalErrorXml(Exception e)
        {
            // A TargetInvocationException just wraps a more interesting exception.  Unwrap it.
            string message = FindMessageIgnoringTargetInvocations(e);
            // The detail keeps the full ToString of the original, still-wrapped exception,
            // including its stack trace.
            string detail = e.ToString();
            return GenerateErrorXml(message, PKConversionErrorLevelsCommonLibrary.FatalError, detail);
        }

        public static string FindMessageIgnoringTargetInvocations(Exception e)
        {
            Exception unwrapped = e;

            // Only TargetInvocationException layers are removed. The loop stops at the first
            // exception of another type or at one without an inner exception.
            while (
                unwrapped.InnerException != null &&
                unwrapped is System.Reflection.TargetInvocationException)
            {
                unwrapped = unwrapped.InnerException;
            }
            return unwrapped.Message;
        }

        public static string GenerateErrorXml(string value, PKConversionErrorLevelsCommonLibrary eLevel, string message)
        {

            StringBuilder sb = new StringBuilder();
            using (XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                xw.WriteStartElement("messages");
                xw.WriteStartElement("message");
                // The attribute order matters: MessageCount reads the error level as the second
                // attribute, by position.
                xw.WriteAttributeString("Value", value);
                xw.WriteAttributeString("ErrorLevel", Convert.ToInt32(eLevel).ToString());
                xw.WriteString(message);
                xw.WriteEndElement();
                xw.WriteEndElement();

                xw.Flush();
            }
            return sb.ToString();
        }

        /// <summary>
        /// A null type counts every child node of the root. When a type is given, each node must
        /// have at least two attributes, the second holding an integer level, or the lookup throws.
        /// </summary>
        private static int MessageCount( string sXML, PKConversionErrorLevelsCommonLibrary? type, bool StopAfterFirstFound )
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(sXML);
            int iResult = 0;

            // Cycle through each node in the Description response to see if a valid
            // level is hit.
            foreach (XmlNode xn in xd.DocumentElement)
            {
                if (type != null)
                {
                    // If the error level indicates a message then return true.
                    if (type ==  (PKConversionErrorLevelsCommonLibrary)Convert.ToInt32(xn.Attributes[1].Value))
                    {
                        if (StopAfterFirstFound)
                            return 1;
                        else
                            iResult++;
                    }
                }
                else if (StopAfterFirstFound)
                {
                    return 1;
                }
                else
                {
                    iResult++;
                }
            }

            return iResult;
        }

        /// <summary>
        /// The output order is: non-generated items at the top three levels, then generated
        /// top-level items, then generated items found below non-generated top-level items,
        /// searched depth-first.
        /// </summary>
        public static string GetMultiLevelBomXml(clsLineItemMaster lineItemMaster)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                xw.WriteStartElement("MultiLevelBillOfMaterials");
                xw.WriteAttributeString("Version", "1");

                xw.WriteStartElement("LineItemBOMs");
                //Page through list twice, one for user-defined, one for PKGenerated
                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    //User-defined first
                    if (!lineItem.IsPKGenerated)
                        xw.WriteRaw(lineItem.BOMXML);

                    // Children are visited only under non-generated product lines. Feature lines
                    // below a generated product line are not written in this pass.
                    foreach (clsLineItem productLine in lineItem.LineItems)
                    {
                        if (!productLine.IsPKGenerated)
                        {
                            xw.WriteRaw(productLine.BOMXML);
                            foreach (clsLineItem featureLine in productLine.LineItems)
                            {
                                if (!featureLine.IsPKGenerated)
                                    xw.WriteRaw(featureLine.BOMXML);
                            }
                        }
                    }
                }

                //Page through again to avoid ordering problems - we need to write the
                //properly ordered line items.
                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    //Then PKGenerated
                    if (lineItem.IsPKGenerated)
                        xw.WriteRaw(lineItem.BOMXML);
                }

                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                {
                    if (!lineItem.IsPKGenerated)
                        //Write child items
                        RecursivelyWritePKGeneratedBOM(lineItem, xw);
                }

                xw.WriteEndElement();//End LineItemBOMs

                xw.WriteEndElement();//End MultiLevelBillOfMaterials
                xw.Flush();
                xw.Close();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Writes the generated children of a line first, then recurses into its non-generated
        /// children. Generated children are never descended into.
        /// </summary>
        private static void RecursivelyWritePKGeneratedBOM(clsLineItem line, XmlWriter myXmlTextWriter)
        {
            //Page through list twice, one to write PKGenerated items, one to
            //recurse down user-defined children items
            foreach (clsLineItem lineItem in line.LineItems)
            {
                if (lineItem.IsPKGenerated)
                    myXmlTextWriter.WriteRaw(lineItem.BOMXML);
            }
            foreach (clsLineItem lineItem in line.LineItems)
            {
                if (!lineItem.IsPKGenerated)
                    RecursivelyWritePKGeneratedBOM(lineItem, myXmlTextWriter);
            }
        }

        /// <summary>
        /// Given a directory from the configuration resource hierarchy, determines if a localized
        /// file exists, and if it does, returns the localized version.  The localized file hierarchy
        /// is under 'Localizations'.
        /// </summary>
        /// <param name="configDir"></param>
        /// <returns></returns>
        public static XmlDocument GetLocalizedConfiguration(DirectoryInfo configDir)
        {
            XmlDocument localizedXmlTree = null;
            bool localizedDirResultFound = false;

            // Only files ending in .config.enc are picked up. The same pattern with the asterisk
            // removed, ".config.enc", is passed on as the suffix.
            string encryptedXmlFilesSearchPattern = "*.config.enc";
            //e.g. "en-US"
            string localizedDir = "Localizations";
            string localizedFilePath = string.Empty;
            string xmlString = string.Empty;

            DirectoryInfo currentDir = configDir;
            DirectoryInfo localizedDirectoryInfo = null;

            //Build up the directory that we'll look in, in reverse order
            List<string> reverseOrder = new List<string>();

            // The current thread culture selects the folder, for example Localizations\en-US.
            localizedDir = Path.Combine(localizedDir, Thread.CurrentThread.CurrentCulture.Name);

            //Loop to find the localized directory, in memory if it exists, determine the path to that localized
            //directory for the working directory
            while (!localizedDirResultFound && currentDir.Parent != null)
            {
                localizedFilePath = Path.Combine(currentDir.FullName, localizedDir);

                if (Directory.Exists(localizedFilePath))
                {
                    localizedDirResultFound = true;
                }
                else
                {
                    //Since we didn't find a directory, save off the directory name and then go up one parent
                    reverseOrder.Add(currentDir.Name);
                    currentDir = currentDir.Parent;
                }
            }

            //If we found a directory, then we'll go ahead and build the appropriate path
            //and copy the localized files into the original files.
            if (localizedDirResultFound)
            {
                // Adds back the names that were climbed past, in their original order. For
                // example, a\b\c with the folder found under a gives Localizations\<culture>\b\c.
                for (int i = reverseOrder.Count - 1; i >= 0; i--)
                {
                    localizedFilePath = Path.Combine(localizedFilePath, reverseOrder[i]);
                }
                localizedDirectoryInfo = new DirectoryInfo(localizedFilePath);

                // Returns null when no localized folder or no mirrored subfolder exists, so the
                // caller keeps the original configuration.
                if (localizedDirectoryInfo.Exists)
                {
                    Encryption encryptionMod = new Encryption();

                    //Just copy the XML - it's expected these are encrypted at the point of the first
                    //update.
                    FileInfo[] localizedFiles = localizedDirectoryInfo.GetFiles(encryptedXmlFilesSearchPattern);
                    xmlString = encryptionMod.DecryptAndUpdateIP(Encryption.GetOrderedConfigFiles(localizedFiles, "configurator", encryptedXmlFilesSearchPattern.Replace("*", "")), new List<FileInfo>());

                    localizedXmlTree = new XmlDocument();
                    localizedXmlTree.LoadXml(xmlString);
                }
            }

            return localizedXmlTree;
        }
    }
}
