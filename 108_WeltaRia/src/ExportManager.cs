/*
 * Loads a set of exporter objects named in an XML file and forwards quote events to all of them.
 * The constructor reads the configuration once. Each element under Exporters names an assembly and
 * a class, which is created by reflection and cast to IExportManager. The object is given the
 * application object, display name, object type and product code field, then appended to
 * ExportObjects in file order. Errors in one exporter are collected without stopping the rest and,
 * if any occur, written to a log in the same folder. QuoteCertified and QuoteOrderAck then call
 * each loaded exporter in turn.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Windows.Forms;
using System.Reflection;
using ApplicationObject = ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    public class ExportManager
    {
        /// <summary>
        /// appObject may be null; exporters then receive a null AppObject, and the assembly folder
        /// is used for the config path because the DebugAppPath override is skipped.
        /// </summary>
        public ExportManager(ApplicationObject.clsApplicationObject appObject)
        {
            ExportObjects = new List<IExportManager>();
            LoadConfig(appObject);            
        }

        /// <summary>
        /// Holds the exporters in the order their elements appear in the config; it stays empty
        /// when the file is missing or has no Exporters node.
        /// </summary>
        public List<IExportManager> ExportObjects { get; private set; }

        #region Methods
        /// <summary>
        /// Calls exporters in list order; an exception from one propagates to the caller and the
        /// later exporters are not called for that quote.
        /// </summary>
        public void QuoteCertified(Guid QuoteID)
        {
            foreach (IExportManager exportObject in ExportObjects)
            {
                exportObject.QuoteCertified(QuoteID);
            }
        }

        public void QuoteOrderAck(Guid QuoteID)
        {
            foreach (IExportManager exportObject in ExportObjects)
            {
                exportObject.QuoteOrderAck(QuoteID);
            }
        }

        private void LoadConfig(ApplicationObject.clsApplicationObject appObject)
        {
            // The folder of the assembly returned by GetCallingAssembly is the default place for
            // both the config file and the error log.
            string PathTo = Assembly.GetCallingAssembly().Location;
            PathTo = System.IO.Path.GetDirectoryName(PathTo);
            // A non-empty DebugAppPath replaces that folder, so the config is read from there and
            // the log is written there instead.
            if (appObject != null && !string.IsNullOrEmpty(appObject.AppConfig.DebugAppPath))
            {
                PathTo = appObject.AppConfig.DebugAppPath;
            }
          
            string strConfigPath = System.IO.Path.Combine(PathTo, "ExportManager.config");
            List<Exception> exceptions = new List<Exception>();

            try
            {
                XmlNode nodConfig = null;

                // A missing file is not an error: nodConfig stays null, nothing is loaded and no
                // log is written.
                if (System.IO.File.Exists(strConfigPath))
                {
                    string strConfig;
                   using (System.IO.StreamReader streamReader = new System.IO.StreamReader(strConfigPath))
                   {
                       strConfig = streamReader.ReadToEnd();
                       streamReader.Close();
                   }

                    XmlDocument xmlDocument = new XmlDocument();
                    // With no resolver, LoadXml does not fetch external DTDs or entities
                    // referenced by the file.
                    xmlDocument.XmlResolver = null;
                    xmlDocument.LoadXml(strConfig);

                    // Exporters is looked up only as a direct child of the root element, whatever
                    // the root is called.
                    nodConfig = xmlDocument.DocumentElement.SelectSingleNode("Exporters");
                }
               
                //Valid control configuration file needs to be loaded
                if (nodConfig != null)
                {
                    //Iterate for each Exporter
                    foreach (XmlNode nodExporter in nodConfig.ChildNodes)
                    {
                        //Make sure config data is an actual Exporter node
                        if (nodExporter.NodeType == XmlNodeType.Element)
                        {
                            // A try for each exporter means a bad entry is logged and skipped
                            // while later entries still load. Examples are a missing Class
                            // element, where SelectSingleNode returns null and InnerText throws,
                            // or a non-numeric Type.
                            try
                            {
                                //Pull required configuration data
                                string strDisplayName = nodExporter.SelectSingleNode("DisplayName").InnerText;
                                string strAssembly = nodExporter.SelectSingleNode("Assembly").InnerText;
                                string strClass = nodExporter.SelectSingleNode("Class").InnerText;
                                // Type is required and parsed as an integer; for example
                                // <Type>1</Type> becomes (ExportObjectType)1, and a number not
                                // defined in the enum is still cast without error.
                                int intObjectType = int.Parse(nodExporter.SelectSingleNode("Type").InnerText);
                                // ProductCodeType is optional and stays 0 when its element is
                                // absent.
                                int intProductCodeType = 0;
                                //Pull optional configuration data
                                XmlNode nodProductType = nodExporter.SelectSingleNode("ProductCodeType");
                                if (nodProductType != null)
                                {
                                    intProductCodeType = int.Parse(nodProductType.InnerText);
                                }

                                IExportManager ExportObject = CreateCustomControl(strAssembly, strClass);

                                if (ExportObject != null)
                                {
                                    
                                    // Properties are set before the object is added, so anything
                                    // reading ExportObjects sees them filled in.
                                    ExportObject.AppObject = appObject;
                                    
                                    ExportObject.DisplayName = strDisplayName;
                                   
                                    ExportObject.ObjectType = (ExportObjectType)intObjectType;
                                    
                                    ExportObject.ProductCodeField = (ProductCodeFields)intProductCodeType;
                                    ExportObjects.Add(ExportObject);
                                }
                             
                            }
                            catch (Exception ex)
                            {
                                exceptions.Add(ex);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures outside the loop, such as an unreadable file or malformed XML,
                // which leave ExportObjects empty.
                exceptions.Add(ex);
            }


            //check the errors.
            if (exceptions.Count > 0)
            {
                // A failure while writing the log is swallowed so it does not escape LoadConfig.
                try
                {
                    // This StreamWriter overwrites any earlier log, so the file only holds the
                    // errors of the latest load.
                    using (System.IO.StreamWriter streamWriter = new System.IO.StreamWriter(System.IO.Path.Combine(PathTo, "ExportManagerError.log")))
                    {
                        streamWriter.WriteLine(string.Format("Failed to load one or more exporters specified by the ExportManager.log file at {0}.", DateTime.Now.ToString()));
                        foreach (Exception exception in exceptions)
                        {
                            streamWriter.WriteLine(exception.ToString());
                        }
                        streamWriter.Close();
                    }
                }
                catch { }
            }
        }

        //Creates an instance of a custom control based on the AssemblyName and ClassName
        private IExportManager CreateCustomControl(string AssemblyName, string ClassName)
        {
            IExportManager obj = null;

            // Assembly.Load takes an assembly name, not a path, and throws if the assembly cannot
            // be found; that exception is collected by the caller's catch for that exporter.
            Assembly a = Assembly.Load(AssemblyName);
            if (a != null)
            {
                // The class name is matched ignoring case. An unknown type yields null and is
                // turned into an exception below, while a type not implementing IExportManager
                // fails the cast with InvalidCastException.
                obj = (IExportManager)a.CreateInstance(ClassName, true);
                if (obj == null)
                {
                    throw new System.ApplicationException("Could not create object " + AssemblyName + "." + ClassName);
                }
            }
            return obj;

        }
        #endregion
    }
}
