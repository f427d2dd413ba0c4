using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Diagnostics;
using System.Drawing;
using System.Xml;
using System.ComponentModel;
using System.Resources;
using System.Data;
using System.Text;
using System.Collections.Generic;
using System.Threading;
using System.ComponentModel.Design;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using ZALDETIA.CommonLibrary;
using Timer = System.Windows.Forms.Timer;
using Thread = System.Threading.Thread;


namespace ErrorHandlerResources
{
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), DebuggerNonUserCode]
    internal class Strings
    {
        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal Strings()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new ResourceManager("ZALDETIA.Errorhandler.resources.Strings", typeof(Strings).Assembly);
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string CurrentEnvironment
        {
            get
            {
                return ResourceManager.GetString("CurrentEnvironment", resourceCulture);
            }
        }
    }
}

namespace ZALDETIA.Errorhandler
{	
	
	
	/// <summary>
	/// Control listing the loaded assemblies of an error report.
	/// </summary>
	internal class AssemblyListControl : System.Windows.Forms.UserControl
	{
		private ErrorInformation m_oErrorInformation = null;
		private System.Windows.Forms.ListView listViewAssemblies;
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;

        /// <summary>
		/// Constructor
		/// </summary>
		public AssemblyListControl()
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		public void Initialize(ErrorInformation Error)
		{
			m_oErrorInformation = Error;

			listViewAssemblies.BeginUpdate();

			listViewAssemblies.Items.Clear();

			foreach (AssemblyErrorInformation  oItem in m_oErrorInformation.AssemblyErrorInformations)
			{
				ListViewItem oListItem = new ListViewItem();
				oListItem.Text = oItem.Name;
				oListItem.SubItems.Add(oItem.Version);
				oListItem.SubItems.Add(oItem.Culture);
				oListItem.SubItems.Add(oItem.Location);
				listViewAssemblies.Items.Add(oListItem);
			}

			listViewAssemblies.Sorting = SortOrder.Ascending;

			listViewAssemblies.EndUpdate();
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
		    System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AssemblyListControl));
		    this.listViewAssemblies = new System.Windows.Forms.ListView();
		    this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
		    this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
		    this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
		    this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
		    this.SuspendLayout();
		    // 
		    // listViewAssemblies
		    // 
		    this.listViewAssemblies.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
		            this.columnHeader1,
		            this.columnHeader2,
		            this.columnHeader3,
		            this.columnHeader4});
		    resources.ApplyResources(this.listViewAssemblies, "listViewAssemblies");
		    this.listViewAssemblies.FullRowSelect = true;
		    this.listViewAssemblies.MultiSelect = false;
		    this.listViewAssemblies.Name = "listViewAssemblies";
		    this.listViewAssemblies.UseCompatibleStateImageBehavior = false;
		    this.listViewAssemblies.View = System.Windows.Forms.View.Details;
		    // 
		    // columnHeader1
		    // 
		    resources.ApplyResources(this.columnHeader1, "columnHeader1");
		    // 
		    // columnHeader2
		    // 
		    resources.ApplyResources(this.columnHeader2, "columnHeader2");
		    // 
		    // columnHeader3
		    // 
		    resources.ApplyResources(this.columnHeader3, "columnHeader3");
		    // 
		    // columnHeader4
		    // 
		    resources.ApplyResources(this.columnHeader4, "columnHeader4");
		    // 
		    // AssemblyListControl
		    // 
		    resources.ApplyResources(this, "$this");
		    this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		    this.Controls.Add(this.listViewAssemblies);
		    this.Name = "AssemblyListControl";
		    this.ResumeLayout(false);

		}		
		#endregion
	}
}
namespace ZALDETIA.Errorhandler
{
	/// <summary>
	/// Containts all the information about an error
	/// </summary>
	internal class ErrorInformation
	{
		private ErrorConfig m_oConfig;
		private Exception m_oError;
		private Assembly m_oParentAssembly;
		private object[] m_oDump;
		private string m_sAppPath;

		// Constants
		private const int MaxErrorDepth = 10;

		// Information collection
		#region Information
		// General infomation in error report
		private GeneralErrorInformation m_oGeneralErrorInformation;

		// The information list of all the exceptions threw by programm
		private ExceptionErrorInformationList m_alExceptionErrorInformationList;
		// The information of all loaded assemblies
		private AssemblyErrorInformationList m_alAssemblyErrorInformationList;

		// The environment information
		private EnvironmentErrorInformation m_oEnvironmentErrorInformation;
		#endregion

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="config">The configuration object</param>
		/// <param name="Dump">The dump from outside. e.g. dumps of forms</param>
		/// <param name="AppPath">The path of the application</param>
		public ErrorInformation(ErrorConfig config, object[] Dump, string AppPath)
		{
			m_oConfig = config;
			m_oDump = Dump;
			m_sAppPath = AppPath;
		}

		#region Public Properties
		/// <summary>
		/// Gets a report configuration object
		/// </summary>
		public ErrorConfig ErrorConfigSettings
		{
			get
			{
				return m_oConfig;
			}
		}

		/// <summary>
		/// Gets a general information object
		/// </summary>
		public GeneralErrorInformation GeneralErrorInformation
		{
			get
			{
				return m_oGeneralErrorInformation;
			}
		}

		/// <summary>
		/// Gets a list of exception information objects
		/// </summary>
		public ExceptionErrorInformationList ExceptionErrorInformations
		{
			get
			{
				return m_alExceptionErrorInformationList;
			}
		}

		/// <summary>
		/// Gets a list of assemblies objects
		/// </summary>
		public AssemblyErrorInformationList AssemblyErrorInformations
		{
			get
			{
				return m_alAssemblyErrorInformationList;
			}
		}

		/// <summary>
		/// Gets a environment object
		/// </summary>
		public EnvironmentErrorInformation EnvironmentErrorInformation
		{
			get
			{
				return m_oEnvironmentErrorInformation;
			}
		}

		/// <summary>
		/// Gets the original exception object
		/// </summary>
		public Exception Error
		{
			get
			{
				return m_oError;
			}
		}

		#endregion

		#region Public Methods
		/// <summary>
		/// Initialize an error information object
		/// </summary>
		/// <param name="error">The exception</param>
		/// <param name="ParentAssembly">The parent assembly of the exception</param>
		public void Initialize(Exception error, Assembly ParentAssembly)
		{
			m_oError = error;
			m_oParentAssembly = ParentAssembly;
			CreateErrorInformation();

		}

		/// <summary>
		/// Initailze an error information object with a xml string
		/// </summary>
		/// <param name="XMLError">The xml string</param>
		public void Initialize(string XMLError)
		{	
			LoadSerialization(XMLError);
		}

		/// <summary>
		/// Load an error report from xml string
		/// </summary>
		/// <param name="sXML">The xml string</param>
		private void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

            XmlNode oNode = oDocument.DocumentElement.SelectSingleNode("GeneralErrorInformation");
			
			m_oGeneralErrorInformation = new GeneralErrorInformation();
			GeneralErrorInformation.LoadSerialization(oNode.InnerXml);

            // Exceptions
            oNode = oDocument.DocumentElement.SelectSingleNode("ExceptionErrorInformations");
			m_alExceptionErrorInformationList = new ExceptionErrorInformationList();
			ExceptionErrorInformations.LoadSerialization(oNode.InnerXml);

            // Assemblies
            oNode = oDocument.DocumentElement.SelectSingleNode("AssemblyErrorInformation");
			m_alAssemblyErrorInformationList = new AssemblyErrorInformationList();
			if (oNode != null)
				AssemblyErrorInformations.LoadSerialization(oNode.InnerXml);

            // Environment
            oNode = oDocument.DocumentElement.SelectSingleNode("EnvironmentErrorInformation");
			m_oEnvironmentErrorInformation = new EnvironmentErrorInformation();
			EnvironmentErrorInformation.LoadSerialization(oNode.InnerXml);

		}

		/// <summary>
		/// Convert the error report information object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			return GetSerialization(false);
		}

		/// <summary>
		/// Convert the filter error report information object to xml string
		/// </summary>
		/// <param name="filtered">A flag controls the AssemblyErrorInformation lise serialization</param>
		/// <returns>XML String</returns>
		public string GetSerialization(bool filtered)
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oXmlWriter.WriteStartElement("ErrorInformation");
            {
                oXmlWriter.WriteStartElement("GeneralErrorInformation", null);
                this.GeneralErrorInformation.WriteSerialization(oXmlWriter);
                oXmlWriter.WriteEndElement();

				oXmlWriter.WriteStartElement("ExceptionErrorInformations", null);
				ExceptionErrorInformations.WriteSerialization(oXmlWriter);
				oXmlWriter.WriteEndElement();


                if(!filtered)
                {
                    oXmlWriter.WriteStartElement("AssemblyErrorInformation", null);
                    AssemblyErrorInformations.WriteSerialization(oXmlWriter);
                    oXmlWriter.WriteEndElement();
                }
				
				
				oXmlWriter.WriteStartElement("EnvironmentErrorInformation", null);
				EnvironmentErrorInformation.WriteSerialization(oXmlWriter);
				oXmlWriter.WriteEndElement();
				
			}
			oXmlWriter.WriteEndElement();
			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}

		#endregion

		#region Core Private Methods
		/// <summary>
		/// Control the creating process of error report information
		/// </summary>
		private void CreateErrorInformation()
		{
			CreateGeneralInfo();

			CreateExceptionInfo();

            // Collect all loaded assembly information
			CreateAssemblyInfo();

            // Collect environment information
			CreateEnvironmentInfo();
		}

		/// <summary>
		/// Collect exception information from specific assembly
		/// </summary>
		private void CreateExceptionInfo()
		{
			m_alExceptionErrorInformationList = new ExceptionErrorInformationList();

			int iCurrentCount = 0;
			ProcessException(m_oError, ref iCurrentCount);
		}

		/// <summary>
		/// Collect exception information
		/// </summary>
		/// <param name="e">The error to be collected</param>
		/// <param name="CurrentCount">Record the depth of the error</param>
		private void ProcessException(Exception e, ref int CurrentCount)
		{
			if (CurrentCount < MaxErrorDepth)
			{
                ExceptionErrorInformation oExceptionErrorInformation = new ExceptionErrorInformation();
                oExceptionErrorInformation.Level = CurrentCount;
                oExceptionErrorInformation.Message = e.Message;
                oExceptionErrorInformation.StackTrace = e.StackTrace;
                oExceptionErrorInformation.Target = e.Source;
                oExceptionErrorInformation.Type = e.GetType().ToString();

                m_alExceptionErrorInformationList.Add(oExceptionErrorInformation);

				CurrentCount++;

				if (e.InnerException != null)
				{
					ProcessException(e.InnerException, ref CurrentCount);
				}
			}
		}

		/// <summary>
		/// Collect information about the operating environment
		/// </summary>
		private void CreateEnvironmentInfo()
		{
			m_oEnvironmentErrorInformation = new EnvironmentErrorInformation();
            m_oEnvironmentErrorInformation.DotNetVersion = System.Environment.Version.ToString();
            m_oEnvironmentErrorInformation.MachineName = System.Environment.MachineName;
            m_oEnvironmentErrorInformation.OperatingSystem = System.Environment.OSVersion.Platform.ToString();
            m_oEnvironmentErrorInformation.OperatingSystemVersion = System.Environment.OSVersion.Version.ToString();
            m_oEnvironmentErrorInformation.UserName = System.Environment.UserName;

			// Each process has an environment block that stores the values of all environment variables used in the process.
			// Environment variable names are stored in the environment block in alphabetical order, but are not case-sensitive
			IDictionaryEnumerator oEnum = System.Environment.GetEnvironmentVariables().GetEnumerator();

			while (oEnum.MoveNext())
			{
				EnvironmentVar oEnvironmentVar = new EnvironmentVar();

				try
				{
					oEnvironmentVar.Name = (string)oEnum.Key;
					oEnvironmentVar.Value = (string)oEnum.Value;
					
				}
				catch
				{
                    oEnvironmentVar.Value = "ERROR";
				}

				m_oEnvironmentErrorInformation.EnvironmentVarLists.Add(oEnvironmentVar);
			}
		}

		/// <summary>
		/// Collect the assemlbies informaion
		/// </summary>
		private void CreateAssemblyInfo()
		{
			m_alAssemblyErrorInformationList = new AssemblyErrorInformationList();

            Assembly[] assemblyArray = AppDomain.CurrentDomain.GetAssemblies();
            foreach(Assembly oAssembly in assemblyArray)
			{
                AssemblyErrorInformation oAssemblyErrorInformation = new AssemblyErrorInformation();

                oAssemblyErrorInformation.Name = oAssembly.FullName;
				
				try
				{
                    oAssemblyErrorInformation.Location = oAssembly.Location;
				}
				catch{}

				
				try
				{
                    AssemblyName oAssemblyName = oAssembly.GetName();

                    oAssemblyErrorInformation.Culture = oAssemblyName.CultureInfo.ToString();
                    oAssemblyErrorInformation.Version = oAssemblyName.Version.ToString();
                    oAssemblyErrorInformation.Name = oAssemblyName.Name;
				}
				catch {}

                m_alAssemblyErrorInformationList.Add(oAssemblyErrorInformation);
			}
		}

		/// <summary>
		/// Collect general information
		/// </summary>
		private void CreateGeneralInfo()
		{
			m_oGeneralErrorInformation = new GeneralErrorInformation();
            m_oGeneralErrorInformation.Application = Application.ProductName;
            m_oGeneralErrorInformation.Date = DateTime.Now;
            m_oGeneralErrorInformation.DateFormat = Application.CurrentCulture.DateTimeFormat.ShortDatePattern;
            m_oGeneralErrorInformation.Region = Application.CurrentCulture.ToString();
            m_oGeneralErrorInformation.TimeZone = TimeZone.CurrentTimeZone.DaylightName;
            m_oGeneralErrorInformation.Version = GetCurrentVersion(m_oConfig.VersionInfoFile);
		}

		/// <summary>
		/// Get the application version. If the version file exists, it provides it, otherwise
		/// the product version
		/// </summary>
		/// <param name="VersionFile">Name of the file with the version information</param>
		/// <returns></returns>
		private string GetCurrentVersion(string VersionFile)
		{
			string sVersion = Application.ProductVersion;

            if (VersionFile != null && VersionFile.Length > 0)
            {
				string sVersionFile = m_sAppPath + "\\" + VersionFile;
                if (File.Exists(sVersionFile))
                {
                    using (StreamReader oStreamReader = new StreamReader(sVersionFile))
                    {
                        // First line is the SVN Version
                        sVersion = oStreamReader.ReadLine();

                        if (oStreamReader.Peek() >= 0)
						{
                            oStreamReader.ReadLine();

                            if (oStreamReader.Peek() >= 0)
							{
                                sVersion = oStreamReader.ReadLine();
							}
						}
					}
				}
			}

			return sVersion;
		}
		#endregion Core Private Methods
	}


	/// <summary>
	/// A list object of AssemblyErrorInformation
	/// </summary>
	internal class AssemblyErrorInformationList : ArrayList
	{
		/// <summary>
		/// Load an assemlby information list from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);
			
            foreach (XmlNode oChildNode in oDocument.DocumentElement.ChildNodes)
			{
				AssemblyErrorInformation oNewAssembly = new AssemblyErrorInformation();
				oNewAssembly.LoadSerialization(oChildNode.OuterXml);

				Add(oNewAssembly);
			}
		}
	
		/// <summary>
		/// Convert the assembly information list to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("AssemblyErrorInformationList");
			
			foreach (Object o in this)
			{
                AssemblyErrorInformation oAssemblyErrorInformation = (AssemblyErrorInformation)o;
                oAssemblyErrorInformation.WriteSerialization(myXmlTextWriter);
			}

			myXmlTextWriter.WriteEndElement();		
		}

		/// <summary>
		/// Convert a information list to a dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataView()
		{
			DataTable oDataTable = new DataTable("Assemblies");
			oDataTable.Columns.Add("Name", typeof(string));
			oDataTable.Columns.Add("Version", typeof(string));
			oDataTable.Columns.Add("Culture", typeof(string));

			foreach (AssemblyErrorInformation oItem in this)
			{
				oDataTable.Rows.Add(new Object[] {oItem.Name, oItem.Version, oItem.Culture});
			}

			return oDataTable.DefaultView;
		}
	}


	/// <summary>
	/// A class describing an assemlby
	/// </summary>
	internal class AssemblyErrorInformation
	{
		private string m_sName;
		private string m_sVersion;
		private string m_sCulture;

		
		/// <summary>
		/// Constructor
		/// </summary>
		public AssemblyErrorInformation()
		{
            m_sName = string.Empty;
            m_sVersion = string.Empty;
            m_sCulture = string.Empty;
            Location = string.Empty;
		}
		
		/// <summary>
		/// Gets/Sets name
		/// </summary>
		public string Name
		{
			get
			{
				return m_sName;
			}
			set
			{
				m_sName = value;
			}
		}

		/// <summary>
		/// Gets/Sets Version
		/// </summary>
		public string Version
		{
			get
			{
				return m_sVersion;
			}
			set
			{
				m_sVersion = value;
			}
		}                     

		/// <summary>
		/// Gets/Sets culture
		/// </summary>
		public string Culture
		{
			get
			{
				return m_sCulture;
			}
			set
			{
				m_sCulture = value;
			}
		}  

		/// <summary>
		/// Gets/Sets the original location
		/// </summary>
        public string Location { get; set; }
		
			
		/// <summary>
		/// Load an assembly information object from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

			Culture = oDocument.DocumentElement.SelectSingleNode("Culture").InnerText;
			Name = oDocument.DocumentElement.SelectSingleNode("Name").InnerText;
			Version = oDocument.DocumentElement.SelectSingleNode("Version").InnerText;
            XmlNode locationNode = oDocument.DocumentElement.SelectSingleNode("Location");
            if (locationNode != null)
                Location = locationNode.InnerText;
		}

		/// <summary>
		/// Convert the an assembly information object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("AssemblyErrorInformation");
			{
				myXmlTextWriter.WriteStartElement("Name", null);
				myXmlTextWriter.WriteString(Name);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Version", null);
				myXmlTextWriter.WriteString(Version);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Culture", null);
				myXmlTextWriter.WriteString(Culture);
				myXmlTextWriter.WriteEndElement();

                if (!String.IsNullOrEmpty(Location))
                {
                    myXmlTextWriter.WriteElementString("Location", Location);
                }
			}

			myXmlTextWriter.WriteEndElement();
		}
	}


	/// <summary>
	/// A class describing a operationg enviromnet
	/// </summary>
	internal class EnvironmentErrorInformation
	{
		private string m_sUserName;
		private string m_sMachineName;
		private string m_sOperatingSystem;
		private string m_sOperatingSystemVersion;
		private EnvironmentVarList m_alEnvironmentVarList;
		private string m_sDotNetVersion;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public EnvironmentErrorInformation()
		{
			m_alEnvironmentVarList = new EnvironmentVarList();
		}
		
		/// <summary>
		/// Gets/Sets username
		/// </summary>
		public string UserName
		{
			get
			{
				return m_sUserName;
			}
			set
			{
				m_sUserName = value;
			}
		}    
		
		/// <summary>
		/// Gets/Sets MachineName
		/// </summary>
		public string MachineName
		{
			get
			{
				return m_sMachineName;
			}
			set
			{
				m_sMachineName = value;
			}
		}

		/// <summary>
		/// Gets/Sets the name of the operating system
		/// </summary>
		public string OperatingSystem
		{
			get
			{
				return m_sOperatingSystem;
			}
			set
			{
				m_sOperatingSystem = value;
			}
		}    
		
		/// <summary>
		/// Gets/Sets OperatingSystemVersion
		/// </summary>
		public string OperatingSystemVersion
		{
			get
			{
				return m_sOperatingSystemVersion;
			}
			set
			{
				m_sOperatingSystemVersion = value;
			}
		}    

		/// <summary>
		/// Gets/Sets EnvironmentVarLists
		/// </summary>
		public EnvironmentVarList EnvironmentVarLists
		{
			get
			{
				return m_alEnvironmentVarList;
			}
			set
			{
				m_alEnvironmentVarList = value;
			}
		}

		/// <summary>
		/// Gets/Sets the .Net version
		/// </summary>
		public string DotNetVersion
		{
			get
			{
				return m_sDotNetVersion;
			}
			set
			{
				m_sDotNetVersion = value;
			}
		}   
	
		/// <summary>
		/// Load an environment information object from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

            DotNetVersion = oDocument.DocumentElement.SelectSingleNode("DotNetVersion").InnerText;
            EnvironmentVarLists.LoadSerialization(oDocument.DocumentElement.SelectSingleNode("EnvironmentVars").InnerXml);
            MachineName = oDocument.DocumentElement.SelectSingleNode("MachineName").InnerText;
            OperatingSystem = oDocument.DocumentElement.SelectSingleNode("OperatingSystem").InnerText;
            OperatingSystemVersion = oDocument.DocumentElement.SelectSingleNode("OperatingSystemVersion").InnerText;
            UserName = oDocument.DocumentElement.SelectSingleNode("UserName").InnerText;
		}

		/// <summary>
		/// Convert the an environment information object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("EnvironmentErrorInformation");
			{
				myXmlTextWriter.WriteStartElement("DotNetVersion", null);
				myXmlTextWriter.WriteString(DotNetVersion);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("EnvironmentVars", null);
				EnvironmentVarLists.WriteSerialization(myXmlTextWriter);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("MachineName", null);
				myXmlTextWriter.WriteString(MachineName);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("OperatingSystem", null);
				myXmlTextWriter.WriteString(OperatingSystem);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("OperatingSystemVersion", null);
				myXmlTextWriter.WriteString(OperatingSystemVersion);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("UserName", null);
				myXmlTextWriter.WriteString(UserName);
				myXmlTextWriter.WriteEndElement();
			}

			myXmlTextWriter.WriteEndElement();
		}
			
		/// <summary>
		/// Convert an environment information object to a dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataView()
		{
			DataTable oDataTable = new DataTable("Environment");

			oDataTable.Columns.Add("DotNetVersion", typeof(string));
			oDataTable.Columns.Add("UserName", typeof(string));
			oDataTable.Columns.Add("MachineName", typeof(string));
			oDataTable.Columns.Add("OperatingSystem", typeof(string));
			oDataTable.Columns.Add("OperatingSystemVersion", typeof(string));

			oDataTable.Rows.Add(new Object[] {DotNetVersion, UserName, MachineName, OperatingSystem, OperatingSystemVersion});

			return oDataTable.DefaultView;
		}
	}


	/// <summary>
	/// A list object of EnvironmentVar
	/// </summary>
	internal class EnvironmentVarList : ArrayList
	{
		/// <summary>
		/// Load an environment variant list from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);
			
            foreach (XmlNode oChildNode in oDocument.DocumentElement.ChildNodes)
			{
				EnvironmentVar oNewEnvVar = new EnvironmentVar();
				oNewEnvVar.LoadSerialization(oChildNode.OuterXml);

				Add(oNewEnvVar);
			}
		}
	
		/// <summary>
		/// Convert the environment information to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("EnvironmentVarList");
			
			foreach (Object o in this)
			{
 				EnvironmentVar oEnvVar = (EnvironmentVar)o;

 				oEnvVar.WriteSerialization(myXmlTextWriter);
			}

			myXmlTextWriter.WriteEndElement();		
		}

		/// <summary>
		/// Convert an information list object to a dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataView()
		{
			DataTable oDataTable = new DataTable("EnvVar");
			oDataTable.Columns.Add("Name", typeof(string));
			oDataTable.Columns.Add("Value", typeof(string));

			foreach (EnvironmentVar oItem in this)
			{
				oDataTable.Rows.Add(new Object[] {oItem.Name, oItem.Value});
			}

			return oDataTable.DefaultView;
		}
	}


	/// <summary>
	/// A class to hold the environment infomation
	/// </summary>
	internal class EnvironmentVar
	{
		private string m_sName;
		private string m_sValue;

		/// <summary>
		/// Gets/Sets the name of the variable
		/// </summary>
		public string Name
		{
			get
			{
				return m_sName;
			}
			set
			{
				m_sName = value;
			}
		}

		/// <summary>
		/// Gets/Sets the value of the variable
		/// </summary>
		public string Value
		{
			get
			{
				return m_sValue;
			}
			set
			{
				m_sValue = value;
			}
		}     

		/// <summary>
		/// Load an enviroment information object from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

			Name = oDocument.DocumentElement.SelectSingleNode("Name").InnerText;
			Value = oDocument.DocumentElement.SelectSingleNode("Value").InnerText;
		}
		
		/// <summary>
		/// Convert the enviroment information object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("EnvironmentVar");
			{
				myXmlTextWriter.WriteStartElement("Name", null);
				myXmlTextWriter.WriteString(Name);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Value", null);
				myXmlTextWriter.WriteString(Value);
				myXmlTextWriter.WriteEndElement();
			}

			myXmlTextWriter.WriteEndElement();
		}
	}

	/// <summary>
	/// A class describing an exception
	/// </summary>
	internal class ExceptionErrorInformation
	{
		private int m_iLevel;
		private string m_sType;
		private string m_sTarget;
		private string m_sMessage;
		private string m_sStackTrace;


		/// <summary>
		/// Gets/Sets the depth of the exception
		/// </summary>
		public int Level
		{
			get
			{
				return m_iLevel;
			}
			set
			{
				m_iLevel = value;
			}
		}   
	
		/// <summary>
		/// Gets/Sets the exception type
		/// </summary>
		public string Type
		{
			get
			{
				return m_sType;
			}
			set
			{
				m_sType = value;
			}
		}

		/// <summary>
		/// Gets/Sets the exception target
		/// </summary>
		public string Target
		{
			get
			{
				return m_sTarget;
			}
			set
			{
				m_sTarget = value;
			}
		}             

		/// <summary>
		/// Gets/Sets the exception's message
		/// </summary>
		public string Message
		{
			get
			{
				return m_sMessage;
			}
			set
			{
				m_sMessage = value;
			}
		}        
		
		/// <summary>
		/// Gets/Sets the exception's stack trace
		/// </summary>
		public string StackTrace
		{
			get
			{
				return m_sStackTrace;
			}
			set
			{
				m_sStackTrace = value;
			}
		}       

		/// <summary>
		/// Load an exception information object from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

			Level = int.Parse(oDocument.DocumentElement.SelectSingleNode("Level").InnerText);
			Message = oDocument.DocumentElement.SelectSingleNode("Message").InnerText;
			StackTrace = oDocument.DocumentElement.SelectSingleNode("StackTrace").InnerText;
			Target = oDocument.DocumentElement.SelectSingleNode("Target").InnerText;
			Type = oDocument.DocumentElement.SelectSingleNode("Type").InnerText;
		}

		/// <summary>
		/// Convert the exception information object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("ExceptionErrorInformation");
			{
				myXmlTextWriter.WriteStartElement("Level", null);
				myXmlTextWriter.WriteString(Level.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Message", null);
				myXmlTextWriter.WriteString(Message);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("StackTrace", null);
				myXmlTextWriter.WriteString(StackTrace);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Target", null);
				myXmlTextWriter.WriteString(Target);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Type", null);
				myXmlTextWriter.WriteString(Type);
				myXmlTextWriter.WriteEndElement();
			}

			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Convert an exception information object to dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataViewBasic()
		{
			DataTable oDataTable = new DataTable("Error");
			oDataTable.Columns.Add("Level", typeof(int));
			oDataTable.Columns.Add("Type", typeof(string));
			oDataTable.Columns.Add("Source", typeof(string));

			oDataTable.Rows.Add(new Object[] {Level, Type, Target});

			return oDataTable.DefaultView;
		}

		/// <summary>
		/// Convert an exception information object to dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataViewMessage()
		{
			DataTable oDataTable = new DataTable("ErrorMessage");
			oDataTable.Columns.Add("Message", typeof(string));

			oDataTable.Rows.Add(new Object[] {Message});

			return oDataTable.DefaultView;
		}
		
		/// <summary>
		/// Convert an exception information object to dataview
		/// </summary>
		/// <returns>DataView object</returns>
		public DataView GetDataViewStackTrace()
		{
			DataTable oDataTable = new DataTable("ErrorStackTrace");
			oDataTable.Columns.Add("StackTrace", typeof(string));

			oDataTable.Rows.Add(new Object[] {StackTrace});

			return oDataTable.DefaultView;
		}
	}


	/// <summary>
	/// A list object of exception information object
	/// </summary>
	internal class ExceptionErrorInformationList : List<ExceptionErrorInformation>
	{
		/// <summary>
		/// Load an exception list object from xml
		/// </summary>
		/// <param name="sXML">XML string</param>
		public void LoadSerialization(string sXML)
		{
            XmlDocument oDocument = new XmlDocument();

            oDocument.LoadXml(sXML);

            foreach (XmlNode oChildNode in oDocument.DocumentElement.ChildNodes)
			{
				ExceptionErrorInformation oNewEx = new ExceptionErrorInformation();
				oNewEx.LoadSerialization(oChildNode.OuterXml);

				Add(oNewEx);
			}
		}
		/// <summary>
		/// Convert the exception list object to xml string
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			StringBuilder oStringBuilder = new StringBuilder();

			XmlWriter oXmlWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

			WriteSerialization(oXmlWriter);

			oXmlWriter.Flush();
			oXmlWriter.Close();

			return oStringBuilder.ToString();
		}
		/// <summary>
		/// Convert to xml string
		/// </summary>
		/// <param name="myXmlTextWriter">Xml writer</param>
		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("ExceptionErrorInformationList");

            foreach (ExceptionErrorInformation oItem in this)
            {
				oItem.WriteSerialization(myXmlTextWriter);
			}

			myXmlTextWriter.WriteEndElement();		
		}
	}
}
