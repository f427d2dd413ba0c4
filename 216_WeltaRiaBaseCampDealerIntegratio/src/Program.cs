/*
 * Runs as a command-line helper that takes a client directory and a credentials server ID. It
 * hooks assembly resolution so that dependencies are copied from the client directory next to this
 * executable and loaded from there. It then reads credentials over named pipes and passes
 * Inputs.xml to a quote processor. When at least two arguments are given, it writes the return
 * code and error text to Outputs.xml in the executable's directory, plus
 * StandardQuoteSerialization.xml when one was produced. The configuration class turns XML into
 * custom-field lists, extra data field names and optional line item options.
 */
using ZALDETIA.AutoloaderLib.Credentials;
using System;
using System.IO;
using System.Reflection;
using System.Xml;

namespace WeltaRia.BaseCampDealerIntegration
{
    /// <summary>
    /// Supplies assemblies that normal probing cannot find by copying them from the client
    /// directory into the executable's directory.
    /// </summary>
    public class AssemblyResolver {
        /// <summary>
        /// Static so Main can read the directories after construction; every new instance
        /// overwrites both values.
        /// </summary>
        internal static string ClientDirectory;
        internal static string CurrentDirectory;

        /// <summary>
        /// Each construction adds another handler to the AssemblyResolve event, so it should happen
        /// once, before any code that needs client assemblies runs.
        /// </summary>
        public AssemblyResolver(string MainClientDirectory) {
            ClientDirectory = MainClientDirectory;
            CurrentDirectory = new FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName;
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve;
        }

        private Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            string name = args.Name;
            int commaIndex = name.IndexOf(",");
            if (commaIndex >= 0) {
                name = name.Substring(0, commaIndex);
            }

            // A .dll match wins over an .exe of the same name; returning null lets the runtime
            // report the load failure.
            Assembly assembly = TryProcessAssembly(name, ".dll");
            if (assembly == null) {
                assembly = TryProcessAssembly(name, ".exe");
            }

            return assembly;
        }

        Assembly TryProcessAssembly(string AssemblyNameWithoutExtension, string Extension) {
            Assembly assembly = null;

            string assemblyFileName = AssemblyNameWithoutExtension + Extension;
            // Search order is the bitness folder (x64 in a 64-bit process, x86 otherwise), then
            // the client root, then the other first-level subdirectories.
            assembly = TryProcessAssemblyForFolder(assemblyFileName, Path.Combine(ClientDirectory, Environment.Is64BitProcess ? "x64" : "x86"));
            if (assembly == null) {
                assembly = TryProcessAssemblyForFolder(assemblyFileName, ClientDirectory);
            }

            if (assembly == null) {
                // Looks only one level deep and stops at the first folder holding the file.
                // GetDirectories throws if ClientDirectory does not exist.
                foreach (var subDirectory in new DirectoryInfo(ClientDirectory).GetDirectories()) {
                    var capsDirName = subDirectory.Name.ToUpper();
                    // Upper-casing makes the exclusion check case-insensitive, so "Images" and
                    // "images" are both skipped.
                    if (capsDirName != "X86" && capsDirName != "X64" && 
                        capsDirName != "BASECAMPFILES" && capsDirName != "CONFIGURATORS" &&
                        capsDirName != "IMAGES" && capsDirName != "LOCALIZATIONS" && capsDirName != "SAVE") {
                        assembly = TryProcessAssemblyForFolder(assemblyFileName, subDirectory.FullName);
                        if (assembly != null) break;
                    }
                }
            }

            return assembly;
        }

        Assembly TryProcessAssemblyForFolder(string AssemblyFileName, string FolderLocation) {
            Assembly assembly = null;

            string sourceFileLocation = Path.Combine(FolderLocation, AssemblyFileName);
            if (File.Exists(sourceFileLocation)) {
                string targetFileLocation = Path.Combine(CurrentDirectory, AssemblyFileName);
                // A file already present in the executable's directory is never overwritten; that
                // existing copy is loaded even if the source differs.
                if (!File.Exists(targetFileLocation)) {
                    File.Copy(sourceFileLocation, targetFileLocation);

                    //Try to copy the pdb file if it exists
                    try {
                        // Swaps the last three characters for "pdb", so "Foo.dll" becomes
                        // "Foo.pdb". Any failure copying symbols is swallowed so it cannot block
                        // the assembly load.
                        string pdbFileName = AssemblyFileName.Substring(0, AssemblyFileName.Length - 3) + "pdb";
                        string pdbFileLocation = Path.Combine(FolderLocation, pdbFileName);
                        if (File.Exists(pdbFileLocation)) {
                            File.Copy(pdbFileLocation, Path.Combine(CurrentDirectory, pdbFileName));
                        }
                    } catch { }
                }

                // Loads the copy in the executable's directory, not the source file.
                assembly = Assembly.LoadFrom(targetFileLocation);
            }

            return assembly;
        }
    }

    /// <summary>
    /// Parsed from XML once in the constructor. Lists start empty and LineItemOptionsConfiguration
    /// stays null unless its element is present and requested.
    /// </summary>
    class BaseCampDealerIntegrationConfiguration
    {
        public WeltaRia.LineItemOptions.LineItemOptionsConfig LineItemOptionsConfiguration;
        public System.Collections.Generic.List<string> LineItemExtraDataFields = new System.Collections.Generic.List<string>();
        public System.Collections.Generic.List<BaseCampDealerIntegrationCustomField> QuoteCustomFields = new System.Collections.Generic.List<BaseCampDealerIntegrationCustomField>();
        public System.Collections.Generic.List<BaseCampDealerIntegrationCustomField> LineItemCustomFields = new System.Collections.Generic.List<BaseCampDealerIntegrationCustomField>();

        /// <summary>
        /// Null or empty XML leaves every member at its default. Malformed XML makes LoadXml throw
        /// out of the constructor.
        /// </summary>
        public BaseCampDealerIntegrationConfiguration(string configurationXML, bool includeLineItemOptions, 
            bool includeLineItemExtraDataFields)
        {
            if (!string.IsNullOrEmpty(configurationXML))
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.LoadXml(configurationXML);

                // Only direct element children of the root are examined. Unknown names are
                // ignored, and a repeated LineItemOptionsConfiguration replaces the earlier one.
                foreach (System.Xml.XmlNode childNode in doc.DocumentElement.ChildNodes)
                {
                    if (childNode.NodeType == System.Xml.XmlNodeType.Element)
                    {
                        switch (childNode.Name)
                        {
                            case "CustomFields":
                                ProcessCustomFields(childNode);
                                break;
                            case "LineItemExtraDataFields":
                                if (includeLineItemExtraDataFields) ProcessLineItemExtraDataFields(childNode);
                                break;
                            case "LineItemOptionsConfiguration":
                                if (includeLineItemOptions)
                                {
                                    this.LineItemOptionsConfiguration = new WeltaRia.LineItemOptions.LineItemOptionsConfig(null, true, true);
                                    this.LineItemOptionsConfiguration.ProcessConfigXML(childNode);
                                }
                                break;
                        }
                    }
                }
            }
        }

        private void ProcessLineItemExtraDataFields(System.Xml.XmlNode topLevelNode)
        {
            // Collects the inner text of each child element in document order; element names are
            // not checked and duplicates are kept.
            foreach (System.Xml.XmlNode converterNode in topLevelNode.ChildNodes)
            {
                if (converterNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    this.LineItemExtraDataFields.Add(converterNode.InnerText);
                }
            }
        }

        private void ProcessCustomFields(System.Xml.XmlNode topLevelNode)
        {
            foreach (System.Xml.XmlNode converterNode in topLevelNode.ChildNodes)
            {
                if (converterNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    string nodeName = converterNode.Name;
                    BaseCampDealerIntegrationCustomFieldTypes fieldType = BaseCampDealerIntegrationCustomFieldTypes.None;
                    int index = -1;

                    // The first digit splits the name into an enum prefix and an index.
                    // "LineItemField3" gives LineItemField with index 3. "LineItemField3a" fails
                    // TryParse, and a name without digits never sets fieldType, so both end as
                    // None. A leading digit leaves an empty prefix, which Enum.Parse rejects.
                    for (int i = 0; i < nodeName.Length; i++)
                    {
                        if (char.IsDigit(nodeName[i]))
                        {
                            if (!int.TryParse(nodeName.Substring(i), out index))
                            {
                                fieldType = BaseCampDealerIntegrationCustomFieldTypes.None;
                                break;
                            }
                            try
                            {
                                // Enum.Parse here is case-sensitive, so "lineitemfield2" falls
                                // into the catch and the element is skipped.
                                fieldType = (BaseCampDealerIntegrationCustomFieldTypes)Enum.Parse(typeof(BaseCampDealerIntegrationCustomFieldTypes), nodeName.Substring(0, i));
                                break;
                            }
                            catch
                            {
                                fieldType = BaseCampDealerIntegrationCustomFieldTypes.None;
                                break;
                            }
                        }
                    }

                    // None marks an unusable element; such elements are dropped silently,
                    // including names whose prefix literally parses to None.
                    if (fieldType != BaseCampDealerIntegrationCustomFieldTypes.None)
                    {
                        BaseCampDealerIntegrationCustomField currentCustomField = new BaseCampDealerIntegrationCustomField();
                        currentCustomField.FieldType = fieldType;
                        currentCustomField.Index = index;

                        // LineItemField and LineItemNotes entries go to the line item list; every
                        // other parsed type goes to the quote list. Duplicate type and index pairs
                        // are both kept.
                        if (fieldType == BaseCampDealerIntegrationCustomFieldTypes.LineItemField || fieldType == BaseCampDealerIntegrationCustomFieldTypes.LineItemNotes)
                        {
                            LineItemCustomFields.Add(currentCustomField);
                        }
                        else
                        {
                            QuoteCustomFields.Add(currentCustomField);
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Plain holder pairing a field type with the number parsed from its element name.
    /// </summary>
    class BaseCampDealerIntegrationCustomField
    {
        public BaseCampDealerIntegrationCustomFieldTypes FieldType;
        public int Index;
    }
    
    public class Program
    {
        /// <summary>
        /// With fewer than two arguments nothing runs and no Outputs.xml is written. args[0] is the
        /// client directory and args[1] the credentials server ID.
        /// </summary>
        public static void Main(string[] args)
        {
            if (args != null && args.Length >= 2)
            {
                // Starts at 1 so that any early exception is reported as failure.
                int returnCode = 1;
                string error = string.Empty;
                string standardQuoteSerialization = string.Empty;

                // The instance is not stored; the event subscription is what keeps the handler
                // working.
                new AssemblyResolver(args[0]);

                // Read before the try so the finally block can still write outputs if DoMainLogic
                // throws.
                var cd = AssemblyResolver.CurrentDirectory;
                try
                {
                    DoMainLogic(cd, args[1], out returnCode, out error, out standardQuoteSerialization);
                }
                catch (Exception ex)
                {
                    returnCode = 1;
                    // The full exception text, including the stack trace, becomes the Error
                    // attribute.
                    error = ex.ToString();
                }
                finally
                {
                    // Failures while writing outputs are swallowed, so a caller that finds no
                    // Outputs.xml has no other report.
                    try
                    {
                        XmlDocument doc = new XmlDocument();
                        XmlElement outputsNode = doc.CreateElement("Outputs");
                        XmlAttribute returnCodeAttribute = doc.CreateAttribute("ReturnCode");
                        returnCodeAttribute.Value = returnCode.ToString();
                        outputsNode.Attributes.Append(returnCodeAttribute);

                        returnCodeAttribute = doc.CreateAttribute("Error");
                        returnCodeAttribute.Value = error;
                        outputsNode.Attributes.Append(returnCodeAttribute);

                        doc.AppendChild(outputsNode);

                        // Produces a single element such as <Outputs ReturnCode="1" Error="..."/>
                        // with no child nodes.
                        System.IO.File.WriteAllText(Path.Combine(cd, "Outputs.xml"), doc.OuterXml);

                        // Written only when non-empty; an existing file from an earlier run is
                        // left in place.
                        if (!string.IsNullOrEmpty(standardQuoteSerialization))
                        {
                            System.IO.File.WriteAllText(Path.Combine(cd, "StandardQuoteSerialization.xml"), standardQuoteSerialization);
                        }
                    }
                    catch { }
                }
            }
        }

        public static void DoMainLogic(string currentDirectory, string serverIDForUserCredentials, out int returnCode, out string error, out string standardQuoteSerialization)
        {
            // Credentials are fetched over named pipes using the server ID passed as args[1].
            UserInfo UserInfo = new NamedPipesCredentialsExchangeClient().ReadData(serverIDForUserCredentials, 10000);

            // Inputs.xml is read from the executable's directory, not the client directory.
            QuoteProcessor processor = new QuoteProcessor(System.IO.File.ReadAllText(Path.Combine(currentDirectory,"Inputs.xml")), UserInfo.UserName, UserInfo.Password);
            // Convert.ToInt32 turns the processor's ReturnCode into the integer written to
            // Outputs.xml.
            returnCode = Convert.ToInt32(processor.ReturnCode);
            error = processor.Error;
            standardQuoteSerialization = processor.StandardQuoteSerialization;
        }
    }
}
