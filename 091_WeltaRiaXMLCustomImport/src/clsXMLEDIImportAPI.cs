/*
 * Reads quotations from an XML file, turns their lines into line item masters through the quoting
 * library, and saves each quote that ends up with lines through the application object's remote
 * data access. It can also build a single line item master's BOM from a unit configuration string.
 * The constructor hooks assembly resolution so that missing dependencies load from the resolved
 * application path, creates the application object, and sets the shared unit configuration data
 * access if none is set yet. ImportXMLQuote first parses the whole file into quotes with their
 * line lists, keeping extra per-line data in a dictionary keyed by LineItemMasterID. The
 * dictionary-based ProcessInputData then routes each line to either the custom-line path or
 * CallConfigurator, adds it to its quote, and saves the quotes. Report lines go into lReport,
 * which Initialize or Run must create before an import, and saved quote IDs collect in lQuoteIDs
 * for the whole life of the instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;

namespace WeltaRia.XMLCustomImport
{
    /// <summary>
    /// Each instance keeps run state in its fields (the report, the saved IDs and the per-line
    /// extra data), so one instance carries results across several imports.
    /// </summary>
    [Serializable]
    public class clsXMLEDIImportAPI : WeltaRia.CustomImport.ACustomEDIImport
    {
        #region Fields
        /// <summary>
        /// Directory used both by the assembly-resolve handler and by the application object. It is
        /// empty when the override path was unusable and the assembly location could not be read.
        /// </summary>
        string m_sApplicationPath;
        /// <summary>
        /// Created by the constructor and replaced by Run with the caller's object. Every data
        /// access, the user, and the configuration values are read from here.
        /// </summary>
        ApplicationObject.clsApplicationObject oAppObject;

        /// <summary>
        /// IDs of quotes whose header and every line saved. The list is never cleared, so it grows
        /// over the life of the instance.
        /// </summary>
        List<Guid> lQuoteIDs;
        /// <summary>
        /// Null until Initialize or Run creates it. ImportXMLQuote and ProcessInputData add to it
        /// and read it without a null check.
        /// </summary>
        List<string> lReport;
        /// <summary>
        /// Keyed by the LineItemMasterID of the master built while parsing. ProcessInputData copies
        /// that ID onto the master it populates, so the later steps can look the extra data up
        /// again. Entries are never removed, and a repeated key makes Add throw ArgumentException.
        /// </summary>
        Dictionary<Guid, LineItemMasterExtraData> m_alLineItemMasterExtraData;
        #endregion
        #region Constructors
        /// <summary>
        /// The resolve handler is attached before the application object and the unit configuration
        /// data access are built, so the dependencies they pull in can be found under the
        /// application path.
        /// </summary>
        public clsXMLEDIImportAPI(string applicationPath) {
            // in order to use Paradigm in a "let's pretend its a regular DLL" way, we need to override the assembly resolve for the 
            // current app domain so that any GAC or local dependencies are loaded from the Paradigm directory.
            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);
            //so first determine the path of the currently executing code.
            m_sApplicationPath = ResolveApplicationPath(applicationPath);

            // Created here rather than in Initialize, so saved IDs survive a re-initialization.
            this.lQuoteIDs = new List<Guid>();

            // next pass it to the paradigm application object so that when the object
            // creates the unit configuration data access it isn't "looking in the wrong place"
            if (!String.IsNullOrEmpty(m_sApplicationPath)) {
                this.oAppObject = new ApplicationObject.clsApplicationObject(m_sApplicationPath);
            }
            else
            {
                // Reached only when ResolveApplicationPath returned empty, that is, when the
                // fallback lookup of the assembly location threw.
                this.oAppObject = new ApplicationObject.clsApplicationObject();
            }

            // This is a static shared by every instance in the process. Only the first instance
            // whose constructor finds it null configures it, using that instance's local user
            // database and PO setting.
            if (clsLineItemMaster.UnitConfigurationDataAccess == null) {
                clsLineItemMaster.UnitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess(new LocalUnitConfigurationDataAccessConfiguration(this.oAppObject.AppConfig.LocalUserDatabase, oAppObject.AppConfig.EnablePOFunctionality));
            }

            // Dictionary is per instance, unlike the static data access above.
            m_alLineItemMasterExtraData = new Dictionary<Guid, LineItemMasterExtraData>();

            // Default bounding box for imported line images. SetLineItemData resizes to these
            // values, and callers may change them after construction.
            ImportedImageWidth = 300;
            ImportedImageHeight = 300;
        }

        /// <summary>
        /// This method should be used to supply the path to the local dependency library files that this service required.
        /// </summary>
        /// <param name="overridePath"></param>
        /// <returns></returns>
        string ResolveApplicationPath(string overridePath) {
            string applicationPath = string.Empty;

            // The override is used only when it is non-empty and names an existing directory. A
            // path that does not exist falls back to the assembly's own folder without any error.
            if (!string.IsNullOrEmpty(overridePath) && System.IO.Directory.Exists(overridePath)) {
                applicationPath = overridePath;
            }
            else {
                // this is used in cases where a consumer of the API DLL does not use Environment.SetCurrentDirectory and instead is counting on the CLR to infer the
                // application path from the entry point assembly. In this case passing nothing to this constructor should cause the API to use the
                // location of the DLL itself.
                try
                {
                    // Folder holding the file of the assembly that defines this class. An assembly
                    // loaded without a file location has an empty Location, and FileInfo then
                    // throws into the catch below.
                    applicationPath = new FileInfo(System.Reflection.Assembly.GetAssembly(typeof(clsXMLEDIImportAPI)).Location).DirectoryName;
                }
                catch
                {
                    // Any failure gives an empty path, which the constructor treats as no path
                    // supplied.
                    applicationPath = string.Empty;
                }
            }

            return applicationPath;
        }

        /// <summary>
        /// This method is used to resolve any Paradigm/ZALDETIA assemblies loaded by the service. In the cases of assemblies
        /// where the GAC does not have a copy, we return the Paradigm file from the Paradigm install directory, otherwise the GAC
        /// copy is used. In this way the application does not need to set the current directory to Paradigm.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args) {
            // Returning null tells the runtime this handler did not find the assembly, so the load
            // goes on to fail or to other handlers.
            Assembly assemblyToLoad = null;
            string assemblyPath = new AssemblyName(args.Name).Name + ".dll";
            // The application folder itself is probed first.
            string localDependencyPath = System.IO.Path.Combine(m_sApplicationPath, assemblyPath);

            if (System.IO.File.Exists(localDependencyPath)) {
                // everything will boil down to this path, but just in case we can call this function again if the app domain Paradigm output setting
                // is enabled to enable loading from ../[dll]/assembly.dll as well.
                assemblyToLoad = Assembly.LoadFrom(localDependencyPath);
            }
            else {
                // if the above failed (meaning a DLL doesn't exist) then maybe the developer tried a 'new clsXMLEDIImportAPI()' without
                // specifying a ApplicationPath in the constructor, or telling the CLR where to fine referenced DLL assemblies.
                // At this point we can attempt to use the app domain configuration for paradigm (App.config) but instead of relying
                // on Paradigm being in the current directory, we can try combining the ApplicationPath (which will be the assembly path instead)
                // with the values in the paradigm relative probing list.
                foreach (string relativePath in (AppDomain.CurrentDomain.RelativeSearchPath ?? string.Empty).Split(';')) {
                    // Each entry of the domain's relative search path is tried under the
                    // application path. For example, "bin;lib" tries app\bin\X.dll and then
                    // app\lib\X.dll. A null search path yields one empty entry, which re-probes
                    // the application folder itself.
                    localDependencyPath = System.IO.Path.Combine(m_sApplicationPath, System.IO.Path.Combine(relativePath, assemblyPath));
                    if (System.IO.File.Exists(localDependencyPath)) {
                        assemblyToLoad = Assembly.LoadFrom(localDependencyPath);
                        // First matching file wins, and the remaining entries are not checked.
                        break;
                    }
                }
            }

            return assemblyToLoad;
        }

        /// <summary>
        /// Empty path makes ResolveApplicationPath fall back to the folder of this assembly.
        /// </summary>
        public clsXMLEDIImportAPI() :this(string.Empty) { }
        #endregion

        #region ACustomEDIImport
        /// <summary>
        /// The client's XML EDI import (its XMLCustomEDIAssembly and XMLCustomEDIClass): the user picks the XML file, its
        /// quotes are made with the client's own application object and saved, and the import's report is shown.
        /// </summary>
        public override void Run(ApplicationObject.clsApplicationObject AppObject)
        {
            // Caller's application object replaces the one built in the constructor, although the
            // static unit configuration data access was set from the constructor's object.
            this.oAppObject = AppObject;
            // The using block disposes the dialog after the import finishes or is cancelled.
            using (System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog { Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*" })
            {
                // Cancelling returns before lReport is reset or any quote is touched.
                if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                    return;
                // the client is logged in: its data access stays; an application object without one gets it here
                if (this.oAppObject.RemoteDataAccessSQL == null)
                    this.Initialize();
                else
                    this.lReport = new List<string>();
                // Shows the report returned by ImportXMLQuote. Parse or save exceptions propagate
                // out of Run, so nothing is shown in that case.
                System.Windows.Forms.MessageBox.Show(this.ImportXMLQuote(dialog.FileName), "XML EDI Import");
            }
        }

        /// <summary>The quotes the import saved.</summary>
        public override ArrayList QuoteIDs
        {
            // A fresh ArrayList is returned on each call, so callers cannot change the internal
            // list; it holds every quote this instance has saved.
            get { return new ArrayList(this.lQuoteIDs); }
        }
        #endregion

        #region Internal Classes
        /// <summary>
        /// Per-line values taken from the XML that are kept outside clsLineItemMaster here. They
        /// drive the routing in ProcessInputData and the prices and image applied in
        /// SetLineItemData.
        /// </summary>
        private class LineItemMasterExtraData
        {
            #region constructors

            /// <summary>
            /// The -1 values are sentinels: prices stay unapplied, and PKVersion -1 means no fixed
            /// version, because ProcessInputData checks for values above zero. ConfigurableOnly
            /// with SkipConfigurator false routes a line through the configurator.
            /// </summary>
            public LineItemMasterExtraData() {
                //default to -1 indicating that we don't want to set a price
                this.ListPrice = -1d;
                this.DealerPrice = -1d;
                this.CustomerPrice = -1d;
                this.ConfiguratorType = ZALDETIA.CommonLibrary.ConfiguratorTypes.ConfigurableOnly;
                this.SkipConfigurator = false;
                this.PKVersion = -1;
            }
            #endregion

            #region Public properties

            /// <summary>
            /// Any value above -1 counts, so a dealer price of 0 reports true. The flag is handed
            /// to UpdatePKToLatest.
            /// </summary>
            public bool HasOverriddenDealerPrice {
                get {
                    return this.DealerPrice > -1d;
                }
            }

            public bool HasOverriddenCustomerPrice {
                get {
                    return this.CustomerPrice > -1d;
                }
            }

            public double ListPrice { get; set; }

            public double DealerPrice { get; set; }

            public double CustomerPrice { get; set; }

            /// <summary>
            /// Matched by numeric value against the configurator list, and also decides which
            /// processing path the line takes.
            /// </summary>
            public ZALDETIA.CommonLibrary.ConfiguratorTypes ConfiguratorType { get; set; }

            public bool SkipConfigurator { get; set; }

            public int PKVersion { get; set; }

            public string ProductCode { get; set; }

            /// <summary>
            /// Decoded from the base64 text of the line's Image element.
            /// </summary>
            public Image Image { get; set; }

            public string Description { get; set; }

            #endregion
        }
        /// <summary>
        /// PK Conversion error levels
        /// </summary>
        enum PKConversionErrorLevels
        {
            /// <summary>
            /// MessageCount compares these values with the second attribute of each conversion
            /// message. Error or FatalError messages keep a line out of its quote, while Warning
            /// messages do not.
            /// </summary>
            Error = 0,
            Warning = 1,
            FatalError = 2
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Width and height are passed with a true flag to ImageHelpers.ResizeImage.
        /// </summary>
        public int ImportedImageWidth { get; set; }

        public int ImportedImageHeight { get; set; }

        #endregion

        #region Private Methods

        /// <summary>
        /// Picks the attribute by position, not by name, so index 0 is whatever attribute comes
        /// first in the element. An index past the end makes Item return null and the Value read
        /// throws NullReferenceException.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count) {
            return node.Attributes.Item(Count).Value;
        }
        
        #endregion

        #region Public Methods

        /// <summary>
        /// Must run before ImportXMLQuote unless Run was used, because it creates the report list
        /// and the remote SQL access that saving and the client lookup rely on. The machine ID is
        /// copied only when local data access exists.
        /// </summary>
        public void Initialize() {
            this.lReport = new List<string>();

            this.oAppObject.CreateRemoteDataAccessSQL(true);
            if (this.oAppObject.LocalDataAccess != null)
            {
                this.oAppObject.RemoteDataAccessSQL.MachineID = this.oAppObject.LocalDataAccess.GetMID();
            }
        }

        /// <summary>
        /// If the file is missing, parsing and saving are skipped and only the existing report
        /// lines come back. When there is no Initialize in between, repeated calls return the lines
        /// of earlier calls too.
        /// </summary>
        public string ImportXMLQuote(string FileName) {
            
            if (File.Exists(FileName))
            {
                XmlDocument xmlDocument = new XmlDocument();
                // A malformed file throws XmlException from Load before any quote is created.
                xmlDocument.Load(FileName);
                XmlNode node;

                clsQuotation cpq = null;

                IFormatProvider invariantCultureInfo = CultureInfo.InvariantCulture;
                // Maps each quote to the line item masters parsed for it. Nothing is processed or
                // saved until the whole file has been read.
                Dictionary<clsQuotation, LineItemMasterList> qolist = new Dictionary<clsQuotation, LineItemMasterList>();

                // Every child of the root becomes one quote. For example,
                // <Quotes><Batch>…</Batch><Batch>…</Batch></Quotes> gives two, even when a batch
                // has no Quote element; such a quote has no lines and is skipped at save.
                foreach (XmlNode baseNode in xmlDocument.DocumentElement)
                {
                    // Quote is created per batch, before its Quote elements are read. Several
                    // Quote elements in one batch write into this same object, with later values
                    // overwriting earlier ones and lines appending.
                    cpq = GetNewQuote();
                    cpq.XMLEDIImport = true;
                    qolist.Add(cpq, new LineItemMasterList());
                    
                    // Matches only direct child elements named exactly "Quote", because XPath
                    // names are case-sensitive.
                    foreach (XmlNode quoteNode in baseNode.SelectNodes("Quote"))
                    {
                        //PONumber
                        node = quoteNode.SelectSingleNode("PONumber");
                        if (node != null)
                        {
                            // This element carries its value in a "Value" attribute. If the
                            // attribute is missing, the read throws NullReferenceException and the
                            // whole import stops before anything is saved.
                            cpq.PONumber = node.Attributes["Value"].Value;
                        }

                        //Quote Name
                        node = quoteNode.SelectSingleNode("QuoteName");
                        if (node != null)
                        {
                            cpq.QuotationName = node.Attributes["Value"].Value;
                        }

                        //Project Name
                        node = quoteNode.SelectSingleNode("ProjectName");
                        if (node != null)
                        {
                            cpq.ProjectName = node.Attributes["Value"].Value;
                        }

                        //Token
                        node = quoteNode.SelectSingleNode("token");
                        if (node != null)
                        {
                            // Token is read from the element's text, not from an attribute. Each
                            // element below uses one of three forms (text, "Value" attribute or
                            // first attribute), and changing the form breaks existing files.
                            cpq.Token = node.InnerText;
                        }

                        //Customer Delivery Date
                        node = quoteNode.SelectSingleNode("CustomerDeliveryDate");
                        if (node != null)
                        {
                            // The text must be a four-digit year, two-digit month and two-digit
                            // day joined by hyphens. Any other text throws FormatException.
                            cpq.CustomerDeliveryDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd", invariantCultureInfo);
                        }

                        node = quoteNode.SelectSingleNode("userquotenumber");
                        if (node != null)
                        {
                            // Taken from the first attribute, whatever its name.
                            cpq.UserQuoteNumber = GetAttrValue(node, 0);
                        }
                        //If ID is specified.
                        node = quoteNode.SelectSingleNode("id");
                        if (node != null)
                        {
                            // Replaces the ID the quote got in GetNewQuote, and that ID is what
                            // lQuoteIDs later records. Text that is not a valid GUID throws
                            // FormatException.
                            cpq.QuotationID = new Guid(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("twostepcompanyid");
                        if (node != null)
                        {
                            cpq.TwoStepCompanyID = new Guid(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("canceled");
                        if (node != null)
                        {
                            // Integer text is cast straight to the enum. A number the enum does
                            // not define is still accepted without error.
                            cpq.Cancled = (ZALDETIA.CommonLibrary.Quotation.CanceledStatus)int.Parse(node.InnerText);
                        }

                        node = quoteNode.SelectSingleNode("childtype");
                        if (node != null)
                        {
                            cpq.ChildType = (ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes)int.Parse(node.InnerText);
                        }

                        node = quoteNode.SelectSingleNode("clientid");
                        if (node != null)
                        {
                            // Sets ClientID directly. An IntegrationID element read later replaces
                            // it with the result of a database lookup.
                            cpq.ClientID = new Guid(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("integrationid");
                        if (node != null)
                        {
                            // Lowercase "integrationid" fills IntegrationID from the first
                            // attribute. "IntegrationID" and "QuoteIntegrationID" further down are
                            // separate elements because names are case-sensitive, and
                            // QuoteIntegrationID, if present, overwrites this value.
                            cpq.IntegrationID = GetAttrValue(node, 0);
                        }

                        node = quoteNode.SelectSingleNode("parentclientid");
                        if (node != null)
                        {
                            cpq.ParentClientID = new Guid(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("ClientTaxCodeID");
                        if (node != null)
                        {
                            // Int32.Parse uses the current culture and throws on empty or
                            // non-numeric text.
                            cpq.ClientTaxCodeID = Int32.Parse(node.InnerText);
                        }

                        node = quoteNode.SelectSingleNode("CustomerPaymentTermsID");
                        if (node != null)
                        {
                            cpq.CustomerPaymentTermsID = Int32.Parse(node.InnerText);
                        }                        

                        node = quoteNode.SelectSingleNode("nextitemid");
                        if (node != null)
                        {
                            cpq.NextItemID = Int32.Parse(node.InnerText);
                        }
                        node = quoteNode.SelectSingleNode("nextchildnumber");
                        if (node != null)
                        {
                            cpq.NextChildNumber = Convert.ToInt32(node.InnerText);
                        }

                        node = quoteNode.SelectSingleNode("isinvoiced");
                        if (node != null)
                        {
                            // Convert.ToBoolean accepts "true" or "false" in any letter case, but
                            // throws on "1" or "yes".
                            cpq.IsInvoiced = Convert.ToBoolean(node.InnerText);
                        }
                        node = quoteNode.SelectSingleNode("HasNoManufacturerLines");
                        if (node != null)
                        {
                            cpq.HasNoManufacturerLines = Convert.ToBoolean(node.InnerText);
                        }
                        node = quoteNode.SelectSingleNode("quotedataversion");
                        if (node != null)
                        {
                            cpq.QuoteDataVersion = Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("location");
                        if (node != null)
                        {
                            // First attribute is read as an integer and cast to QuoteLocations.
                            // fob, quotetype, quoteerror and quoteflag below follow the same
                            // pattern.
                            cpq.Location = (QuoteLocations)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("fob");
                        if (node != null)
                        {
                            cpq.FOB = (FOB)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("quotetype");
                        if (node != null)
                        {
                            cpq.QuoteType = (QuoteTypes)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("shippingzoneid");
                        if (node != null)
                        {
                            cpq.ShippingZoneID = new Guid(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("dropnumber");
                        if (node != null)
                        {
                            cpq.DropNumber = GetAttrValue(node, 0);
                        }

                        node = quoteNode.SelectSingleNode("depositrequired");
                        if (node != null)
                        {
                            // Boolean.Parse throws on an empty attribute here. The rush, Hold and
                            // skipcredithold elements below check the length first.
                            cpq.DepositRequired = Boolean.Parse(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("depositreceived");
                        if (node != null)
                        {
                            cpq.DepositReceived = Boolean.Parse(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("preferences");
                        if (node != null)
                        {
                            cpq.Preferences = node.InnerText;
                        }
                        node = quoteNode.SelectSingleNode("quoteerror");
                        if (node != null)
                        {
                            cpq.QuoteError = (QuoteErrors)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("quoteerrormessage");
                        if (node != null)
                        {
                            cpq.QuoteErrorMessage = node.InnerText;
                        }
                        node = quoteNode.SelectSingleNode("quoteflag");
                        if (node != null)
                        {
                            cpq.QuoteFlag = (QuoteFlags)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("quoteflagmessage");
                        if (node != null)
                        {
                            cpq.QuoteFlagMessage = node.InnerText;
                        }
                        node = quoteNode.SelectSingleNode("ShipAddr1");
                        if (node != null)
                        {
                            cpq.clientinfo.ShipAddr1 = node.Attributes["Value"].Value;
                        }
                        node = quoteNode.SelectSingleNode("ShipAddr2");
                        if (node != null)
                        {
                            cpq.clientinfo.ShipAddr2 = node.Attributes["Value"].Value;
                        }
                        node = quoteNode.SelectSingleNode("ShipCity");
                        if (node != null)
                        {
                            cpq.clientinfo.ShipCity = node.Attributes["Value"].Value;
                        }
                        node = quoteNode.SelectSingleNode("ShipState");
                        if (node != null)
                        {
                            cpq.clientinfo.ShipState = node.Attributes["Value"].Value;
                        }
                        node = quoteNode.SelectSingleNode("ShipZip");
                        if (node != null)
                        {
                            cpq.clientinfo.ShipZip = node.Attributes["Value"].Value;
                        }
                        node = quoteNode.SelectSingleNode("quoteerror");
                        if (node != null)
                        {
                            cpq.QuoteError = (QuoteErrors)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("quoteerrormessage");
                        if (node != null)
                        {
                            cpq.QuoteErrorMessage = node.InnerText;
                        }
                        node = quoteNode.SelectSingleNode("quoteflag");
                        if (node != null)
                        {
                            cpq.QuoteFlag = (QuoteFlags)Convert.ToInt32(GetAttrValue(node, 0));
                        }
                        node = quoteNode.SelectSingleNode("quoteflagmessage");
                        if (node != null)
                        {
                            cpq.QuoteFlagMessage = node.InnerText;
                        }
                        node = quoteNode.SelectSingleNode("RevisionNumber");
                        if (node != null)
                        {
                            cpq.RevisionNumber = int.Parse(node.InnerText);
                        }
                        node = quoteNode.SelectSingleNode("ChangeOrderNumber");
                        if (node != null)
                        {
                            cpq.ChangeOrderNumber = int.Parse(node.InnerText);
                        }
                        node = quoteNode.SelectSingleNode("status");
                        if (node != null)
                        {
                            // Status is cast first and then checked, so an unsupported value
                            // throws before any line of this quote is read.
                            cpq.Status = (QuoteStatus)Convert.ToInt32(GetAttrValue(node, 0));
                            //only the following statuses are supported.  we don't want to modify their core quote table data without
                            //knowing the full code concequences.
                            switch (cpq.Status)
                            {
                                // Only these four statuses pass. Any other throws a plain
                                // Exception that ends the whole import, and no quote from the file
                                // is saved, because saving happens only after parsing.
                                case QuoteStatus.NeedsInformation:
                                case QuoteStatus.POSent:
                                case QuoteStatus.PostAMATE2Order:
                                case QuoteStatus.Quotation:
                                    break;
                                default:
                                    throw new Exception("Quote Status of " + cpq.Status.ToString() + " is not supported");
                            }
                        }

                        node = quoteNode.SelectSingleNode("CPRNumber");
                        if (node != null)
                        {
                            cpq.CPRNumber = GetAttrValue(node, 0);
                        }

                        node = quoteNode.SelectSingleNode("dealerponumber");
                        if (node != null)
                        {
                            cpq.DealerPONumber = GetAttrValue(node, 0);
                        }

                        node = quoteNode.SelectSingleNode("IntegrationID");
                        if (node != null)
                        {
                            string sIntegartionID = GetAttrValue(node, 0);
                            // Looks up the client through the remote SQL connection string, so
                            // Initialize or Run must have created that access. When no active or
                            // status-less client has the ID, the quote gets Guid.Empty.
                            cpq.ClientID = this.GetClientIDByIntegrationID(sIntegartionID);
                        }

                        node = quoteNode.SelectSingleNode("rush");
                        // An empty attribute leaves the quote's existing value in place instead of
                        // throwing.
                        if (node != null && GetAttrValue(node, 0).Length > 0)
                        {
                            cpq.Rush = Boolean.Parse(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("Hold");
                        if (node != null && GetAttrValue(node, 0).Length > 0)
                        {
                            cpq.Hold = Boolean.Parse(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("skipcredithold");
                        if (node != null && GetAttrValue(node, 0).Length > 0)
                        {
                            cpq.SkipCreditHold = Boolean.Parse(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("POStatusCode");
                        if (node != null)
                        {
                            // POStatusCode is the integer in the element's first attribute.
                            cpq.POStatusCode = int.Parse(GetAttrValue(node, 0));
                        }

                        node = quoteNode.SelectSingleNode("QuoteIntegrationID");
                        if (node != null)
                        {
                            // Read last among the quote fields, so this value wins over the
                            // lowercase integrationid element.
                            cpq.IntegrationID = node.Attributes["Value"].Value;
                        }

                        // LineItems element is required. If it is missing, SelectSingleNode
                        // returns null and reading ChildNodes throws. Every child node of
                        // LineItems, whatever its name, becomes one line.
                        foreach (XmlNode lineNode in quoteNode.SelectSingleNode("LineItems").ChildNodes)
                        {
                            // Only a holder for the parsed values. Its LineItemMasterID is the key
                            // that links it to its extra data and to the master built later in
                            // ProcessInputData.
                            clsLineItemMaster cLIM = new clsLineItemMaster();
                            LineItemMasterExtraData oLIME = new LineItemMasterExtraData();
                            // Registered before the fields are parsed. oLIME is filled below and
                            // is later found again by the same ID.
                            this.m_alLineItemMasterExtraData.Add(cLIM.LineItemMasterID, oLIME);
                            //LINE ITEM IDS ARE HANDLED BELOW

                            //COmments
                            node = lineNode.SelectSingleNode("Comment");
                            if (node != null)
                            {
                                // Comment element's value is stored as the master's Room, and
                                // SetLineItemData later copies it onto the line item.
                                cLIM.Room = node.Attributes["Value"].Value;
                            }
                            //Qty
                            node = lineNode.SelectSingleNode("LineQty");
                            if (node != null)
                            {
                                // Parsed with the current culture, unlike the invariant culture
                                // used for the delivery date, so the decimal separator depends on
                                // the machine.
                                cLIM.Quantity = float.Parse(node.Attributes["Value"].Value);
                            }
                            //ImportXML
                            node = lineNode.SelectSingleNode("ImportXML");
                            if (node != null)
                            {
                                // InnerXml keeps the markup inside ImportXML, so the nested
                                // configuration XML becomes the unit configuration string.
                                cLIM.UnitConfiguration = node.InnerXml;
                            }

                            //LIM Extra data
                            node = lineNode.SelectSingleNode("ListPrice");
                            if (node != null)
                            {
                                // List, dealer and customer prices that are absent stay at -1 and
                                // are not applied later.
                                oLIME.ListPrice = double.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("DealerPrice");
                            if (node != null)
                            {
                                oLIME.DealerPrice = double.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("CustomerPrice");
                            if (node != null)
                            {
                                oLIME.CustomerPrice = double.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("BrandID");
                            if (node != null)
                            {
                                cLIM.BrandID = int.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("ConfiguratorType");
                            if (node != null)
                            {
                                // Numeric value cast to ConfiguratorTypes; ProcessInputData throws
                                // later for types it does not route.
                                oLIME.ConfiguratorType = (ZALDETIA.CommonLibrary.ConfiguratorTypes)int.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("SkipConfigurator");
                            if (node != null)
                            {
                                oLIME.SkipConfigurator = Boolean.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("PKVersion");
                            if (node != null)
                            {
                                // A positive value pins the line to that version's configurator
                                // and stops the upgrade to the latest version.
                                oLIME.PKVersion = int.Parse(node.Attributes["Value"].Value);
                            }
                            node = lineNode.SelectSingleNode("ProductCode");
                            if (node != null)
                            {
                                oLIME.ProductCode = node.Attributes["Value"].Value;
                            }

                            //ImportXML pully base64 encoded image
                            node = lineNode.SelectSingleNode("Image");
                            if (node != null)
                            {
                                // Invalid base64 throws FormatException, which ends the whole
                                // import.
                                byte[] imageBytes = Convert.FromBase64String(node.InnerText);
                                MemoryStream ms = new MemoryStream();
                                ms.Write(imageBytes, 0, imageBytes.Length);
                                // Stream is rewound so Image.FromStream reads from the first byte.
                                // It is left open, as Image.FromStream needs its stream for as
                                // long as the image is used.
                                ms.Position = 0;
                                oLIME.Image = Image.FromStream(ms);
                            }

                            node = lineNode.SelectSingleNode("Description");
                            if (node != null)
                            {
                                oLIME.Description = node.Attributes["Value"].Value;
                            }

                            //load items to a list for further processing.
                            qolist[cpq].Add(cLIM);
                        }
                    }
                }
                // Runs only after the whole file parsed without an exception. Line processing and
                // saving both happen inside this call.
                this.ProcessInputData(qolist);
            }
            // Report is built even when the file did not exist. It then contains only lines added
            // since the report list was last created.
            StringBuilder sb = new StringBuilder();
            foreach (string s in this.lReport)
            {
                sb.AppendLine(s);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Generate Unit BOM
        /// </summary>
        /// <param name="configurationXML"></param>
        /// <param name="lineItemMasterXML"></param>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        public bool GenerateBOM(string configurationXML, out string lineItemMasterXML, out string errorMessage)
        {
            // Exceptions become errorMessage and a false result. A plain false from the
            // configurator leaves errorMessage null, so callers cannot assume a message whenever
            // the result is false.
            bool processedOK = false;
            errorMessage = null;
            lineItemMasterXML = null;

            try {
                processedOK = this.ProcessInputData(configurationXML, out lineItemMasterXML);
            }
            catch (Exception ex) {
                // Message covers up to five exceptions of the inner-exception chain.
                errorMessage = CreateErrorMessage(ex);
                processedOK = false;
            }
            return processedOK;
        }

        /// <summary>
        /// Builds one line item master with quantity 1 from a bare unit configuration, without any
        /// quote, and returns its serialization. LocalDataAccess must not be null.
        /// </summary>
        private bool ProcessInputData(string unitConfiguration, out string lineItemMasterXML)
        {
            var configurators = this.oAppObject.LocalDataAccess.GetAllConfigurators(false, false);

            ConfiguratorStruct oCS = new ConfiguratorStruct();
            foreach (var configurator in configurators)
            {
                if (configurator.ConfiguratorType == 0)
                {
                    // First configurator whose type number is 0 is used. If there is none, oCS
                    // stays a default struct and is still passed to CallConfigurator.
                    oCS = configurator;
                    break;
                }
            }

            var oLIMToPopulate = new clsLineItemMaster();
            oLIMToPopulate.UnitConfiguration = unitConfiguration;
            oLIMToPopulate.Quantity = 1f;


            // No quote and null trailing arguments are passed. Configuration data comes from the
            // local configuration package, located through the application path.
            CallConfigurator cc = new CallConfigurator(oCS, this.oAppObject.User, this.oAppObject.RemoteDataAccessSQL, this.oAppObject.AppConfig, this.oAppObject.VersionIDNoAppDomain, null, null) {
                 DataAccessMode = ConfiguratorDataAccessModes.LocalConfigurationPackage,  
                 CenterPointOverridePath = m_sApplicationPath
            };

            // Passed by ref, so the configurator may hand back a different master. The
            // serialization is taken from whatever oLIMToPopulate holds afterwards.
            var result = cc.GenerateBOMFromUnitConfiguration(ref oLIMToPopulate, Guid.Empty);
            if (result)
            {
                lineItemMasterXML = oLIMToPopulate.GetSerialization();
                return result;
            }
            else
            {
                lineItemMasterXML = null;
                return result;
            }
        }

        /// <summary>
        /// Two phases: every line of every quote is processed first, then each quote that gained
        /// lines is saved. An exception in the first phase therefore stops all saving.
        /// </summary>
        private void ProcessInputData(Dictionary<clsQuotation, LineItemMasterList> oQuoteList)
        {
            ConfiguratorStructList oCSL = null;

            oCSL = this.oAppObject.LocalDataAccess.GetAllConfigurators(false, false);

            foreach (clsQuotation CPQ in oQuoteList.Keys)
            {
                // Each LineItemMasterList is read through an ArrayList cast to enumerate the
                // masters parsed for this quote.
                foreach (clsLineItemMaster CLIM in (ArrayList)oQuoteList[CPQ])
                {
                    // Entry was added during parsing under the same ID. A master without one makes
                    // the indexer throw KeyNotFoundException.
                    LineItemMasterExtraData configuratorExtraData = this.m_alLineItemMasterExtraData[CLIM.LineItemMasterID];
                    ConfiguratorStruct oCS = new ConfiguratorStruct();
                    // Takes the first configurator whose numeric type equals the line's
                    // ConfiguratorType. If none matches, a default struct is used.
                    foreach (ConfiguratorStruct cs in oCSL)
                    {
                        if (cs.ConfiguratorType == (int)configuratorExtraData.ConfiguratorType)
                        {
                            oCS = cs;
                            break;
                        }
                    }

                    // New master numbered from the quote. The parsed fields are copied over,
                    // including LineItemMasterID, so ProcessLineItems and the custom-line path can
                    // still find the extra data.
                    clsLineItemMaster CLIMtoPopulate = new clsLineItemMaster(CPQ.NextLineItemMasterNumber);
                    clsLineItemMaster oLIM = CLIMtoPopulate;
                    oLIM.UnitConfiguration = CLIM.UnitConfiguration;
                    oLIM.Quantity = CLIM.Quantity;
                    oLIM.Room = CLIM.Room;
                    oLIM.BrandID = CLIM.BrandID;
                    oLIM.LineItemMasterID = CLIM.LineItemMasterID;

                    if (configuratorExtraData.PKVersion > 0)
                    {
                        // A pinned PKVersion replaces the type-matched configurator with that
                        // version's record. An empty ConfiguratorID means the version is unknown,
                        // and the exception stops every quote from being saved.
                        oCS = this.oAppObject.LocalDataAccess.GetVersionInfo(this.oAppObject.LocalDataAccess.GetConfiguratorVersionID(configuratorExtraData.PKVersion));
                        if (oCS.ConfiguratorID == Guid.Empty)
                        {
                            throw new Exception("Unable to find a configurator ID for PKVersion: " + configuratorExtraData.PKVersion.ToString());
                        }
                    }

                    // Routing: ConfigurableOnly with SkipConfigurator false goes through the
                    // configurator. ConfigurableOnly with SkipConfigurator true, and EDI or
                    // QuickSpecSelectAmateProductLine whatever the flag, become custom lines. Any
                    // other type throws.
                    if (configuratorExtraData.SkipConfigurator || configuratorExtraData.ConfiguratorType != ZALDETIA.CommonLibrary.ConfiguratorTypes.ConfigurableOnly)
                    {
                        if (configuratorExtraData.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.ConfigurableOnly ||
                            configuratorExtraData.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.EDI ||
                            configuratorExtraData.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.QuickSpecSelectAmateProductLine)
                        {
                            ProcessLineItemsForCustomLines(CLIMtoPopulate, CPQ, this.lReport, configuratorExtraData.ConfiguratorType, oCS);
                        }
                        else
                        {
                            throw new Exception("Unhandled configurator type: " + configuratorExtraData.ConfiguratorType.ToString());
                        }
                    }
                    else
                    {
                        CallConfigurator objCallConfigurator = null;

                        // Current quote is passed here, unlike the standalone BOM path, which
                        // passes no quote.
                        objCallConfigurator = new CallConfigurator(oCS, this.oAppObject.User, this.oAppObject.RemoteDataAccessSQL, this.oAppObject.AppConfig, this.oAppObject.VersionIDNoAppDomain, CPQ, null);

                        if (configuratorExtraData.PKVersion > 0)
                        {
                            // Keeps the configurator on the pinned version instead of the latest
                            // one.
                            objCallConfigurator.UseLatestPK = false;
                        }

                        string pkConversionMessages = "";
                        // On true, the line is kept. On false, pkConversionMessages must be XML
                        // that MessageCount can load, because its levels decide whether the line
                        // is still kept.
                        if (objCallConfigurator.UpdatePKToLatest(ref oLIM, ref pkConversionMessages, configuratorExtraData.HasOverriddenDealerPrice, configuratorExtraData.HasOverriddenCustomerPrice, true, false, -1))
                        {
                            ProcessLineItems(oLIM, CPQ, this.lReport);
                        }
                        else
                        {
                            //otherwise there wasn't a failure so determine the error level
                            if (this.MessageCount(pkConversionMessages, PKConversionErrorLevels.Error) <= 0 && this.MessageCount(pkConversionMessages, PKConversionErrorLevels.FatalError) <= 0)
                            {
                                // Reached when no message node has the Error or FatalError level,
                                // as with warnings only. The line is then kept as if the update
                                // had succeeded.
                                this.ProcessLineItems(oLIM, CPQ, this.lReport);
                            }
                            else
                            {
                                // couldn't upgrade for pk
                                string sMessage = "PO: " + CPQ.PONumber + ", Quote: " + CPQ.QuoteNumber + ", ClientID: " + CPQ.clientinfo.ClientID.ToString();
                                if (oLIM != null)
                                {
                                    sMessage += " Line " + oLIM.Number.ToString();
                                }
                                // Full message XML is appended as it is to the report text.
                                sMessage += " failed. The error message is: \r\n" + pkConversionMessages.ToString();
                                // Failed line is left out of its quote. A quote whose every line
                                // failed therefore has no lines and is not saved.
                                this.lReport.Add(sMessage);
                                this.lReport.Add(Environment.NewLine);
                            }
                        }
                    }
                }
            }

            // Save phase. An empty quote list with an existing report only adds a blank line.
            if (oQuoteList.Count > 0 || this.lReport.Count > 0)
            {
                this.lReport.Add(Environment.NewLine);
                foreach (clsQuotation CPQ in oQuoteList.Keys)
                {
                    // Quotes without lines are skipped without any report line.
                    if (CPQ.LineItemMasterCount() > 0)
                    {
                        // ID is recorded only when the header and every line saved. A failure is
                        // reported with the quote's ClientID.
                        if (this.SaveQuote(CPQ))
                        {
                            this.lReport.Add("PO: " + CPQ.PONumber + ", Quote: " + CPQ.QuoteNumber + ", ClientID: " + CPQ.ClientID.ToString() + " saved");
                            this.lQuoteIDs.Add(CPQ.QuotationID);
                        }
                        else
                        {
                            this.lReport.Add("PO: " + CPQ.PONumber + ", Quote: " + CPQ.QuoteNumber + ", ClientID: " + CPQ.ClientID.ToString() + " error saving lineitem");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds a single line item straight from the extra data, without running the
        /// configurator, then stamps configurator version info, recalculates margins and adds the
        /// master to the quote.
        /// </summary>
        private void ProcessLineItemsForCustomLines(clsLineItemMaster oLIM,
                                                    clsQuotation qo,
                                                   List<string> lReport,
                                                   ZALDETIA.CommonLibrary.ConfiguratorTypes type,
                                                   ZALDETIA.CommonLibrary.ConfiguratorStruct oCS)
        {
            LineItemMasterExtraData configuratorExtraData = this.m_alLineItemMasterExtraData[oLIM.LineItemMasterID];

            clsLineItem oLI = new clsLineItem();
            oLI.MarginPreferencesSet = true;
            oLI.Quantity = oLIM.Quantity;
            //because custom lines are always considered ConfigurableOnly by Paradigm under some conditions the 
            //overrided pent or custom might be lost. use the value passed to the method instead
            oLI.Description = configuratorExtraData.Description;
            oLI.ProductCode = configuratorExtraData.ProductCode;
            // Type comes from the caller, not from the line item master, so it matches the value
            // used for routing.
            oLI.ConfiguratorType = type;
            //we need to validate custom line hashes as well
            if (type == ZALDETIA.CommonLibrary.ConfiguratorTypes.ConfigurableOnly)
            {
                string unitConfiguration = oLIM.UnitConfiguration;
                // Hash and check digit are set only for ConfigurableOnly lines, which reach this
                // method only with SkipConfigurator set. The check digit is just the string
                // length, so a 1200-character configuration gives 1200. The line must have had an
                // ImportXML element, because the configuration is read for its length.
                oLIM.UnitConfigurationHashCode = Hash.CalculateQuoteHashAsText(unitConfiguration, QuoteHashCodeType.UnitConfiguration, qo.HashCodeTypeVersion);
                oLIM.UnitConfigurationHashCheckDigit = unitConfiguration.Length;
            }

            // Added before SetLineItemData, which then writes prices and the image onto this same
            // line item.
            oLIM.AddLineItem(oLI);

            SetLineItemData(oLIM, configuratorExtraData, oLI);

            // Version, ID and PK version come from the chosen configurator struct, which is a
            // default struct if no configurator matched.
            oLIM.ConfiguratorVersion = oCS.Version;
            oLIM.ConfiguratorID = oCS.ConfiguratorID;
            oLIM.ProductKnowledgeVer = oCS.PKVersion;

            // Margins are recalculated with two-step flags read from the user's security XML, in
            // the QuickQuote context. ProcessLineItems makes the same call.
            Pricing.UpdateMargin(oLIM,
                                 qo.CustomerPriceItems,
                                 ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "TwoStepUser"),
                                 ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "TwoStep"),
                                 qo.MarkupType,
                                 qo.QuoteType,
                                 false,
                                 true,
                                 false,
                                 (DiscountCodeList)null,
                                 (DiscountCodeList)null,
                                 false,
                                 UserContexts.QuickQuote,
                                 this.oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines,
                                 qo.TwoStepCompanyMarkupPriceType,
                                 qo.TwoStepCompanyDiscounts,
                                 (CustomerPriceItemList)null);

            // Quote gains the master here, and it is saved only in the save phase of
            // ProcessInputData.
            qo.AddLineItemMaster(oLIM);
        }

        /// <summary>
        /// Applies only prices that are zero or more, so the -1 defaults leave the line's own
        /// prices alone. For example, DealerPrice 42.5 sets DealerPrice and OverriddenDealerPrice
        /// to 42.5 and turns the override flag on. A list price sets both the manufacturer price
        /// and the list price.
        /// </summary>
        private void SetLineItemData(clsLineItemMaster oLIM, LineItemMasterExtraData oLIME, clsLineItem oLI)
        {
            oLI.Room = oLIM.Room;
            if (oLIME.ListPrice >= 0d)
            {
                oLI.ManufacturerPrice = oLIME.ListPrice;
                oLI.ListPrice = oLIME.ListPrice;
            }
            if (oLIME.DealerPrice >= 0d)
            {
                oLI.DealerPrice = oLIME.DealerPrice;
                oLI.OverriddenDealerPrice = oLIME.DealerPrice;
                oLI.OverrideDealerPrice = true;
            }
            if (oLIME.CustomerPrice >= 0d)
            {
                oLI.OverrideCustomerPrice = true;
                oLI.CustomerPrice = oLIME.CustomerPrice;
            }
            if (oLIME.Image != null)
            {
                // Resized to the ImportedImageWidth by ImportedImageHeight box with a true flag.
                Image resizedImage = ImageHelpers.ResizeImage(oLIME.Image, this.ImportedImageWidth, this.ImportedImageHeight, true);
                //Paradigm always uses a Bitmap not an image.
                Bitmap b = new Bitmap(resizedImage);
                // Same Bitmap instance is given to both the master and the line item.
                oLIM.SetImage(b);
                oLI.SetImage(b);
                // Resized image can be disposed because the Bitmap constructor drew its own copy
                // of it.
                resizedImage.Dispose();
            }
        }

        /// <summary>
        /// Finishes a line the configurator has populated: it gives each line item a new ID,
        /// applies the extra data, fixes the unit configuration, recalculates margins and adds the
        /// master to the quote.
        /// </summary>
        private void ProcessLineItems(clsLineItemMaster oLIM, clsQuotation qo, List<string> lReport)
        {
            foreach (clsLineItem LI in oLIM.LineItems)
            {
                // Every line item gets a new ID, replacing whatever the configurator assigned.
                LI.LineItemID = Guid.NewGuid();
                LI.MarginPreferencesSet = true;
            }

            // Only the first line item receives the imported prices and image. Any further items
            // keep the configurator's values.
            if (oLIM.LineItems.Count > 0)
            {
                clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];
                LineItemMasterExtraData configuratorExtraData = this.m_alLineItemMasterExtraData[oLIM.LineItemMasterID];
                this.SetLineItemData(oLIM, configuratorExtraData, oLI);
            }

            string sReasonList = string.Empty;
            bool blnCompressUnitConfiguration = default;

            // FixUnitConfig's return value replaces the configuration. The reason list and
            // compression flag it reports are not used here.
            oLIM.UnitConfiguration = ZALDETIA.CommonLibrary.Hashing.UnitConfigHash.FixUnitConfig(oLIM, oLIM.UnitConfiguration, ref sReasonList, out blnCompressUnitConfiguration);
            //update margin
            Pricing.UpdateMargin(oLIM,
                                 qo.CustomerPriceItems,
                                 ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "TwoStepUser"),
                                 ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "TwoStep"),
                                 qo.MarkupType,
                                 qo.QuoteType,
                                 false,
                                 true,
                                 false,
                                 (DiscountCodeList)null,
                                 (DiscountCodeList)null,
                                 false,
                                 UserContexts.QuickQuote,
                                 this.oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines,
                                 qo.TwoStepCompanyMarkupPriceType,
                                 qo.TwoStepCompanyDiscounts,
                                 (CustomerPriceItemList)null);

            qo.AddLineItemMaster(oLIM);
        }

        /// <summary>
        /// Counts child elements of the message document whose second attribute holds the level
        /// number. For example, &lt;Messages&gt;&lt;M text="a" level="2"/&gt;&lt;M text="b"
        /// level="1"/&gt;&lt;/Messages&gt; with FatalError gives 1. Attribute order matters, not
        /// attribute names.
        /// </summary>
        private int MessageCount(string sXML, PKConversionErrorLevels type)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(sXML);
            int i = 0;
            foreach (XmlNode node in xmlDocument.DocumentElement)
            {
                if (Convert.ToInt32(GetAttrValue(node, 1)) == (int)type)
                {
                    i++;
                }
            }
            return i;
        }

        /// <summary>
        /// Saves the quote header and then each master in turn, stopping at the first master that
        /// fails. A false result can therefore follow a header that was already saved.
        /// </summary>
        private bool SaveQuote(clsQuotation oQuote)
        {
            bool blnSaveQuote = false;
            // Quote header is written first; the masters are added only after it succeeds.
            blnSaveQuote = oAppObject.RemoteDataAccessSQL.AddSmartQuote(oQuote, Guid.Empty);

            if (blnSaveQuote && oQuote.LineItemMasterCount() > 0)
            {
                IEnumerator oLIMs = oQuote.GetEnumerator();
                while (oLIMs.MoveNext())
                {
                    clsLineItemMaster oLIM = (clsLineItemMaster)oLIMs.Current;
                    // Each master is saved against the quote's QuotationID, which may have come
                    // from the id element.
                    blnSaveQuote = oAppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(oQuote.QuotationID, oLIM);
                    if (!blnSaveQuote)
                    {
                        break;
                    }
                }
            }

            return blnSaveQuote;
        }

        /// <summary>
        /// New quote tagged with the current user and machine, with import defaults that the
        /// quote's XML elements may overwrite.
        /// </summary>
        private clsQuotation GetNewQuote()
        {
            ZALDETIA.CommonLibrary.Quotation.PersonalInfoTag Tag;
            Tag.gUserID = oAppObject.User.UserID;
            Tag.gMachineID = oAppObject.User.MachineID;

            clsQuotation cpq = new clsQuotation(Tag);

            cpq.clientinfo = new ClientsStruct();
            // Copied once here, so a later clientid or IntegrationID element changes ClientID but
            // not clientinfo.ClientID. The line-failure report uses the latter.
            cpq.clientinfo.ClientID = cpq.ClientID;

            cpq.edilineitems = new EDILineItemsStruct();

            cpq.PONumber = "";
            // Project and quotation name stay as these defaults unless the file has ProjectName or
            // QuoteName elements.
            cpq.ProjectName = "EDI Import API";
            cpq.QuotationName = "EDI Import API";
            cpq.DateRequested = DateTime.Today;
            return cpq;
        }

        /// <summary>
        /// Returns the ClientID of the first active or status-less client with the given
        /// integration ID, or Guid.Empty when none match. A null ID is sent as an empty string.
        /// </summary>
        public Guid GetClientIDByIntegrationID(string IntegrationID)
        {
            DataSet dsClientID;
            Guid returnGuid = Guid.Empty;

            SqlConnection conClientID = new SqlConnection();
            conClientID.ConnectionString = this.oAppObject.RemoteDataAccessSQL.ConnectionString;
            conClientID.Open();

            // Status value is built from the enum constant, while the integration ID goes in as
            // the @IntegrationID parameter.
            SqlCommand cmdClientID = new SqlCommand("select ClientID from Clients where IntegrationID = @IntegrationID" +
                                                    " AND (clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString() + 
                                                    " or clients.status is null)",
                                                    conClientID)
                                     {
                                         CommandTimeout = 90, 
                                         CommandType = CommandType.Text
                                     };
            cmdClientID.Parameters.AddWithValue("@IntegrationID", (object)IntegrationID ?? string.Empty);

            SqlDataAdapter daClientID = new SqlDataAdapter(cmdClientID);

            dsClientID = new DataSet();
            daClientID.Fill(dsClientID, "Clients");
            if (dsClientID.Tables[0].Rows.Count > 0)
            {
                // When several clients share the ID, the first row returned is used. The query has
                // no ORDER BY, so which one that is depends on the database.
                returnGuid = (Guid)dsClientID.Tables[0].Rows[0][0];
            }
            conClientID.Close();
            return returnGuid;
        }
        
        /// <summary>
        /// Starts the recursive formatter at depth 0.
        /// </summary>
        private string CreateErrorMessage(Exception Error)
        {
            int CurrentDepth = 0;
            return CreateErrorMessage(Error, ref CurrentDepth);
        }

        /// <summary>
        /// Appends message, source and stack trace for each exception, then recurses into
        /// InnerException. The depth limit keeps at most five, so a chain of seven exceptions
        /// prints only the first five, and a null exception yields an empty string.
        /// </summary>
        private string CreateErrorMessage(Exception Error, ref int CurrentDepth)
        {
            StringBuilder sbMessage = new StringBuilder();
            if (Error != null && CurrentDepth < 5)
            {
                sbMessage.Append("Error Message : " + Error.Message);
                sbMessage.Append(Environment.NewLine);
                sbMessage.Append("Error Source : " + Error.Source);
                sbMessage.Append(Environment.NewLine);
                sbMessage.Append("Error Stack Trace : " + Error.StackTrace);
                sbMessage.Append(Environment.NewLine);
                sbMessage.Append(Environment.NewLine);
                CurrentDepth++;
                sbMessage.Append(this.CreateErrorMessage(Error.InnerException, ref CurrentDepth));
            }
            return sbMessage.ToString();
        }
        #endregion
    }
}
