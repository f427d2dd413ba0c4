/*
 * Represents a stored scheduler report definition for the ActiveReports wrapper: its identity,
 * type, layout XML, page settings, printer and view choices, print options and the users it is
 * assigned to. It serializes itself to XML through BaseSerialization, adding a nested
 * scheduleractivereportusers element for Users, and loads from the same shape. PageSettings is
 * filled only by SetDefinition, which the LoadSerialization override calls after the base class
 * has set Definition and LayoutType. Properties of the two enum types can be restored from integer
 * text through OnEventLoadSerialization.
 */
using System;
using System.Xml;
using System.Reflection;
using System.Collections.Generic;
using System.Text;
using System.Drawing.Printing;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ActiveReports;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Implements IActiveReport for the ActiveReports wrapper; Security, ReportOptionsXml and
    /// ReportQuoteNumber are satisfied with fixed values and setters that ignore their input.
    /// </summary>
    public class SchedulerActiveReport : BaseSerialization, IActiveReport
    {
        // IActiveReport (111) asks every stored report for its script references; a scheduler report stores none, so
        // the report runs with an empty list. Explicit, so the serialization of the public properties is unchanged.
        private readonly System.Collections.Generic.List<ScriptReference> m_lScriptReferences = new System.Collections.Generic.List<ScriptReference>();
        System.Collections.Generic.List<ScriptReference> IActiveReport.ScriptReferences
        {
            get { return m_lScriptReferences; }
        }

        #region FromTable
        /// <summary>
        /// FromTable starts at 1 and is a settable byte with no range check.
        /// </summary>
        private byte m_FromTable = (byte)1;
        public byte FromTable
        {
            get { return m_FromTable; }
            set { m_FromTable = value; }
        }
        #endregion

        #region m_iID
        /// <summary>
        /// The ID is kept as a string despite the m_i prefix; the constructor starts it at "0".
        /// </summary>
        private string                      m_iID;
        #endregion
        #region m_eReport
        private SchedulerActiveReportTypes  m_eReportType;
        #endregion
        #region m_sName
        private string                      m_sName = string.Empty;
        #endregion
        #region m_sDescription
        private string                      m_sDescription = string.Empty;
        #endregion
        #region LayoutType
        ActiveReportLayoutType m_eLayoutType;
        public ActiveReportLayoutType LayoutType
        {
            get { return m_eLayoutType; }
            set { m_eLayoutType = value; }
        }
        #endregion
        #region m_sRecordSetPattern
        private string                      m_sRecordSetPattern  = string.Empty;
        #endregion
        #region m_sDefinition
        private string                      m_sDefinition;
        /// <summary>
        /// Definition carries SerializationAttribute(true, false), which the base serialization
        /// reads; it is the layout XML that SetDefinition parses.
        /// </summary>
        [SerializationAttribute(true, false)]
        public string Definition
        {
            get { return m_sDefinition; }
            set { m_sDefinition = value;}
        }
        #endregion
        #region SetDefinition
        /// <summary>
        /// Stores the layout XML and layout type first, then builds PageSettings from them. With a
        /// definition, an ActiveReportWrapper of that layout type parses the XML and its page
        /// settings are taken. With a null or empty definition, fresh page settings for the layout
        /// type get their paper height and width from the default printer's default paper size,
        /// measured in hundredths of an inch. Because the two properties are assigned before
        /// parsing, they keep the new values even if LoadLayoutFromXML throws.
        /// </summary>
        public void SetDefinition(string Definition, ActiveReportLayoutType LayoutType)
        {
            this.Definition = Definition;
            this.LayoutType = LayoutType;

            ActiveReportWrapper oReport = null;

            if (!String.IsNullOrEmpty(Definition))
            {
                oReport = new ActiveReportWrapper(LayoutType);
                oReport.LoadLayoutFromXML(Definition);
                PageSettings = oReport.PageSettings;
            }
            else
            {
                PageSettings = new ActiveReportPageSettings(LayoutType);

                // PrinterSettings created without arguments describes the system default printer,
                // so the paper size depends on the machine this runs on.
                PrinterSettings oPrinter = new PrinterSettings();
                PageSettings.PaperHeight = (float)oPrinter.DefaultPageSettings.PaperSize.Height;
                PageSettings.PaperWidth = (float)oPrinter.DefaultPageSettings.PaperSize.Width;
            }
        }
        #endregion
        #region m_iOrder
        private int                         m_iOrder;
        #endregion
        #region m_bSubReport
        private bool                        m_bSubReport;
        #endregion
        #region m_iQuantity
        private int m_iQuantityToPrint = 0;
        public int QuantityToPrint
        {
            get { return m_iQuantityToPrint; }
            set { m_iQuantityToPrint = value; }

        }
        #endregion
        #region m_iDataProviderID
        private int                         m_iDataProviderID;
        #endregion
        #region m_iScheduleID
        private int                         m_iScheduleID;
        #endregion
        #region m_sDataSourceFileName
        private string                      m_sDataSourceFileName = string.Empty;
        #endregion
        #region m_bCannedReport
        private bool                        m_bCannedReport;
        #endregion
        #region m_bDefaultPrinter
        private bool                        m_bDefaultPrinter;
        #endregion
        #region m_sPrinterName
        private string                      m_sPrinterName = string.Empty;
        #endregion
        #region m_iViewID
        private int                         m_iViewID = 0;
        #endregion
        #region m_sViewName
        /// <summary>
        /// View name starts as "Default" while DefaultViewName is set to empty in the constructor;
        /// the two are separate values.
        /// </summary>
        private string                      m_sViewName = "Default";
        #endregion
        #region m_AvailableUsers
        private bool m_AvailableUsers;
        private ToUser.ItemsToUserList m_Users;
        #endregion

        #region ShowInCP
        private bool m_ShowInCP;
        #endregion

        #region m_sReportPrinterSettings
        private string m_sReportPrinterSettings = string.Empty;
        #endregion
        #region m_sReportPageSettings
        private string m_sReportPageSettings = string.Empty;
        #endregion

        private bool m_bCollate = false;

        private bool m_IsDefaultForType;

        private bool m_AllowForScanPrintLabel;

        /// <summary>
        /// Only the ID, view ID and the three Default-prefixed properties are set here;
        /// PageSettings stays null until SetDefinition runs, either directly or through
        /// LoadSerialization.
        /// </summary>
        public SchedulerActiveReport()
        {
            m_iID = "0";
            m_iViewID = 0;

            DefaultPrinterName = string.Empty;
            DefaultViewID = 0;
            DefaultViewName = string.Empty;
        }

        public string ViewName
        {
            get { return m_sViewName; }
            set { m_sViewName = value; }
        }
        public string PrinterName
        {
            get { return m_sPrinterName; }
            set { m_sPrinterName = value; }
        }
        
        public bool AvailableUsers
        {
            get { return m_AvailableUsers;}
            set { m_AvailableUsers = value; }
        }
        /// <summary>
        /// GetSerialization and LoadSerialization(string) write and read Users themselves, in a
        /// nested scheduleractivereportusers element.
        /// </summary>
        [SerializationAttribute(false)]
        public ToUser.ItemsToUserList Users
        {
            get { return m_Users; }
            set { m_Users = value; }
        }

        public override string ToString()
        {
            return this.Name;
        }

        #region ID
        public string ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }
        #endregion

        #region Name
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        #endregion

        #region Description
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }
        #endregion

        #region RecordSetPattern
        public string RecordSetPattern
        {
            get { return m_sRecordSetPattern; }
            set { m_sRecordSetPattern = value; }
        }
        #endregion

        #region Order
        public int Order
        {
            get { return m_iOrder; }
            set { m_iOrder = value; }
        }
        #endregion

        #region SubReport
        public bool SubReport
        {
            get { return m_bSubReport; }
            set { m_bSubReport = value; }
        }
        #endregion

        #region ReportType
        public SchedulerActiveReportTypes ReportType
        {
            get { return m_eReportType; }
            set { m_eReportType = value; }
        }
        #endregion
        
        #region DataProviderID
        public int DataProviderID
        {
            get { return m_iDataProviderID; }
            set { m_iDataProviderID = value; }
        }
        #endregion

        #region DataSourceFileName
        public string DataSourceFileName
        {
            get { return m_sDataSourceFileName; }
            set { m_sDataSourceFileName = value; }
        }
        #endregion

        #region DefaultReport
        /// <summary>
        /// DefaultReport reads and writes m_bCannedReport.
        /// </summary>
        public bool DefaultReport
        {
            get { return m_bCannedReport; }
            set { m_bCannedReport = value; }
        }
        #endregion
        #region DefaultPrinter
        public bool DefaultPrinter
        {
            get { return m_bDefaultPrinter; }
            set { m_bDefaultPrinter = value; }
        }

        #endregion
        #region ViewID
        public int ViewID
        {
            get { return m_iViewID; }
            set { m_iViewID = value; }
        }
        #endregion

        #region ScheduleID
        public int ScheduleID
        {
            get { return m_iScheduleID; }
            set { m_iScheduleID = value; }
        }
        #endregion

        #region IActiveReport unused values
        /// <summary>
        ///  Security not used here
        /// </summary>
        public string Security
        {
            get { return null; }
            set { }
        }
        /// <summary>
        /// ReportOptionsXml not used here
        /// </summary>
        public string ReportOptionsXml
        {
            get { return null; }
            set { }
        }
        /// <summary>
        /// ReportQuoteNumber not used here
        /// </summary>
        public ReportQuoteNum ReportQuoteNumber
        {
            // The setter discards any value, so this always reads back as ByLogic.
            get { return ReportQuoteNum.ByLogic; }
            set {  }
        }
        #endregion

        public bool ShowInCP
        {
            get { return m_ShowInCP; }
            set { m_ShowInCP = value; }
        }

        #region IActiveReport implementation
        /// <summary>
        /// Assigned only inside SetDefinition; outside code can read it but not set it.
        /// </summary>
        public ZALDETIA.ActiveReports.ActiveReportPageSettings PageSettings { get; private set; }
        #endregion

        #region Accessors

        public string ReportPrinterSettings
        {
            get { return m_sReportPrinterSettings; }
            set { m_sReportPrinterSettings = value; }
        }

        public string ReportPageSettings
        {
            get { return m_sReportPageSettings; }
            set { m_sReportPageSettings = value; }
        }
        public bool Collate
        {
            get { return m_bCollate; }
            set { m_bCollate = value; }
        }
        public bool IsDefaultForType
        {
            get { return m_IsDefaultForType; }
            set { m_IsDefaultForType = value; }
        }

        public string DefaultPrinterName { get; set; }

        public int DefaultViewID { get; set; }

        public string DefaultViewName { get; set; }

        public bool AllowForScanPrintLabel
        {
            get { return m_AllowForScanPrintLabel; }
            set { m_AllowForScanPrintLabel = value; }
        }

        private bool m_ReleaseDefault = false;
        public bool ReleaseDefault
        {
            get { return m_ReleaseDefault; }
            set { m_ReleaseDefault = value; }
        }

        public bool GenerateDataSourceOnly { get; set; }   
        #endregion

        

        /// <summary>
        /// Returns the report as an XML string: a scheduleractivereport root, the public properties
        /// written by the base class, then, when Users is not null, a scheduleractivereportusers
        /// element containing Users' own serialization. WriteRaw inserts that text unescaped, so it
        /// must already be well-formed XML; the flush before ToString moves any buffered output
        /// into the StringBuilder.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder stringBuilder = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("scheduleractivereport");

            PropertyInfo[] oPropertyInfoCol = this.GetType().GetProperties();

            base.GetSerialization(xmlWriter, GetType(), this, oPropertyInfoCol);

            if (Users != null)
            {
                xmlWriter.WriteStartElement("scheduleractivereportusers");
                xmlWriter.WriteRaw(Users.GetSerialization());
                xmlWriter.WriteEndElement();
            }

            xmlWriter.WriteEndElement();
            xmlWriter.Flush();
            xmlWriter.Close();
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Handles custom conversion during loading, and only when the serialization type is
        /// CodeGeneration. For the two enum types, matched by full type name, Value is parsed as an
        /// integer and cast, so a value stored as "2" becomes (SchedulerActiveReportTypes)2 even if
        /// no member has that value; non-numeric text makes Convert.ToInt32 throw FormatException.
        /// Any other property type is ignored here.
        /// </summary>
        protected override void OnEventLoadSerialization(object Object, Type ClassName, string PropertyType, string PropertyName, SerializationType eSerializationType, String Value)
        {
            if (eSerializationType != SerializationType.CodeGeneration)
                return;

            // Check the type to see if we can do any custom serialization
            switch (PropertyType)
            {
                case "ZALDETIA.SchedulerNET.SchedulerActiveReportTypes":
                    ClassName.GetProperty(PropertyName).SetValue(Object, (SchedulerActiveReportTypes)Convert.ToInt32(Value), null);
                    break;
                case "ZALDETIA.CommonLibrary.ActiveReportLayoutType":
                    ClassName.GetProperty(PropertyName).SetValue(Object, (ActiveReportLayoutType)Convert.ToInt32(Value), null);
                    break;
                default:
                    break;
            }           
        }

        /// <summary>
        /// Runs the base load first so Definition and LayoutType hold the loaded values, then
        /// rebuilds PageSettings from them; SetDefinition runs even when the base returns false,
        /// and the base result is returned unchanged.
        /// </summary>
        public override bool LoadSerialization(string sXml, Type ClassName, object oObject, PropertyInfo[] oPropertyInfoCol)
        {
            bool retval = base.LoadSerialization(sXml, ClassName, oObject, oPropertyInfoCol);

            SetDefinition(Definition, LayoutType);

            return retval;
        }

        /// <summary>
        /// Loads the properties through the override above, then parses sXml a second time to
        /// restore Users from the nested element written by GetSerialization. Users is replaced
        /// only when that element exists and has inner XML; otherwise it keeps its previous value,
        /// which may be null.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] oPropertyInfoCol;

            oPropertyInfoCol = this.GetType().GetProperties();
            LoadSerialization(sXml, this.GetType(), this, oPropertyInfoCol);
            // Whitespace-only XML skips the second parse, since LoadXml would throw on it.
            if (sXml.Trim().Length > 0)
            {               
                XmlDocument oDocument = new XmlDocument();
                // With no resolver, external resources such as DTDs or entities referenced by the
                // XML are not fetched.
                oDocument.XmlResolver = null;
                XmlNode oNode = null;
                oDocument.LoadXml(sXml);
                oNode = oDocument.SelectSingleNode("scheduleractivereport/scheduleractivereportusers");
                if (oNode != null)
                {
                    if (oNode.InnerXml.Length > 0)
                    {
                        Users = new ToUser.ItemsToUserList();
                        Users.LoadSerialization(oNode.InnerXml);
                    }
                }
                oDocument = null;
                oNode = null;
            }

           
        }

        /// <summary>
        /// Gives a display name for a report type: the two listed types get spaced wording, and any
        /// other value falls back to its enum member name, or to its number if it matches no
        /// member, so an undefined 99 gives "99".
        /// </summary>
        public static string GetSchedulerActiveReportTypeName(SchedulerActiveReportTypes Type)
        {
            string sReturn = "";
            switch (Type)
            {
                case SchedulerActiveReportTypes.ShopFloorPaperwork:
                    sReturn = "Shop Floor Paperwork";
                    break;
                case SchedulerActiveReportTypes.PickList:
                    sReturn = "Pick List";
                    break;
                default:
                    sReturn = Type.ToString();
                    break;
            }
            return sReturn;
        }
    }
}
