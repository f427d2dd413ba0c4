using System;
using System.IO;
using System.Xml;
using System.Reflection;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// Serializes itself by reflection over its public properties through BaseSerialization.
    /// Subclasses such as Machine pass their own type, so their extra properties are written too.
    /// </summary>
    public class MachineGroup : BaseSerialization
    {
        protected int m_iID;
        protected string m_sGroupName;
        protected double m_fEstTime;
        protected int m_iViewID;

        /// <summary>
        /// The element name is always machinegroup, even when the object is a Machine.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("machinegroup");
            System.Reflection.PropertyInfo[] pis = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, pis);
            oXmlTextWriter.WriteEndElement(); //end machinegroup node
        }

        /// <summary>
        /// The result of the base load is ignored, so a failed load leaves the properties that were
        /// not set at their current values.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] pis = this.GetType().GetProperties();
            base.LoadSerialization(sXml, this.GetType(), this, pis);   
        }
        
        public MachineGroup()
        {
            m_iID = 0;
            m_iViewID = 0;
            m_sGroupName = "";
            m_fEstTime = 0;
        }

        /// <summary>
        /// Returns the Name of the Machine Group
        /// </summary>
        public override string ToString() 
        { 
            return m_sGroupName; 
        }
        /// <summary>
        /// Gets/Sets the ID of this Machine Group
        /// </summary>
        public int GroupID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }
        /// <summary>
        /// Gets/Sets the Name of this Machine Group
        /// </summary>
        public string GroupName
        {
            get
            {
                return m_sGroupName;
            }
            set
            {
                m_sGroupName = value;
            }
        }
        /// <summary>
        /// Gets/Sets the estimated time of this Machine Group
        /// </summary>
        public double EstTime
        {
            get
            {
                return m_fEstTime;
            }
            set
            {
                m_fEstTime = value;
            }
        }

        public int ViewID
        {
            get
            {
                return m_iViewID;
            }
            set
            {
                m_iViewID = value;
            }
        }
    }
    
    public class Machine : MachineGroup
    {
        private int m_iMachineID;
        private string m_sMachineName;
        private string m_sMachineAssembly;
        private string m_sMachineClass;
        private int m_iWorkCenterID;
        private string m_sWorkCenterName;
        private List<int> m_alGroupIDs;
        // Suporeted File Types (path and ext)
        private string m_sFilePath;
        private string m_sFilePath2;
        private string m_sFileName1;
        private string m_sFileName2;
        private string m_sFileExt1;
        private string m_sFileExt2;
        private string m_sOverrideExt1;
        private string m_sOverrideExt2;
        private Guid m_gWorkstationMachineSettings;
        private bool m_ReleaseDefault;
        
        // Constructors
        public Machine()
        {
            m_iID = 0;
            m_iMachineID = 0;
            m_sGroupName = string.Empty;
            m_sMachineName = string.Empty;
            m_sMachineAssembly = string.Empty;
            m_sMachineClass = string.Empty;
            m_fEstTime = 0;
            // A value of -1 marks a machine that has no work center assigned yet.
            m_iWorkCenterID = -1;
            m_sWorkCenterName = string.Empty;
            // The list starts empty, never null, but the setter can replace it with null.
            m_alGroupIDs = new List<int>();
            m_sFilePath = string.Empty;
            m_sFilePath2 = string.Empty;
            m_sFileName1 = string.Empty;
            m_sFileName2 = string.Empty;
            m_sFileExt1 = string.Empty;
            m_sFileExt2 = string.Empty;
            m_sOverrideExt1 = string.Empty;
            m_sOverrideExt2 = string.Empty;
            m_gWorkstationMachineSettings = System.Guid.Empty;
            // These auto-properties are set explicitly here, though the values match their
            // defaults.
            this.UseViewDataSourceOnly = false;
            this.ScheduleID = 0;
        }

        /// <summary>
        /// Returns the Name of the Machine
        /// </summary>
        public override string ToString() 
        { 
            return m_sMachineName; 
        }
        
        /// <summary>
        /// Read/Write accessor method for the GroupIDs Collection
        /// </summary>
        public List<int> GroupIDs
        {
            get
            {
                return m_alGroupIDs;
            }
            set
            {
                m_alGroupIDs = value;
            }
        }
        /// <summary>
        /// Gets/Sets the ID of the Workstation which has this machine on it
        /// </summary>
        public int WorkCenterID
        {
            get
            {
                return m_iWorkCenterID;
            }
            set
            {
                m_iWorkCenterID = value;
            }
        }
        /// <summary>
        /// Gets/Sets the name of the Workstation which has this machine on it
        /// </summary>
        public string WorkCenterName
        {
            get
            {
                return m_sWorkCenterName;
            }
            set
            {
                m_sWorkCenterName = value;
            }
        }
        /// <summary>
        /// Gets/Sets the ID of this Machine
        /// </summary>
        public int MachineID
        {
            get
            {
                return m_iMachineID;
            }
            set
            {
                m_iMachineID = value;
            }
        }
        /// <summary>
        /// Gets/Sets the Name of this Machine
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
        /// Gets/Sets the Machine Assembly of this Machine
        /// </summary>
        public string Assembly
        {
            get
            {
                return m_sMachineAssembly;
            }
            set
            {
                m_sMachineAssembly = value;
            }
        }
        /// <summary>
        /// Gets/Sets the Machine Class of this Machine
        /// </summary>
        public string Class
        {
            get
            {
                return m_sMachineClass;
            }
            set
            {
                m_sMachineClass = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FilePath of this Machine
        /// </summary>
        public string FilePath
        {
            get
            {
                return m_sFilePath;
            }
            set
            {
                m_sFilePath = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FilePath2 of this Machine
        /// </summary>
        public string FilePath2
        {
            get
            {
                return m_sFilePath2;
            }
            set
            {
                m_sFilePath2 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FileName1 of this Machine
        /// </summary>
        public string FileName1
        {
            get
            {
                return m_sFileName1;
            }
            set
            {
                m_sFileName1 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FileName2 of this Machine
        /// </summary>
        public string FileName2
        {
            get
            {
                return m_sFileName2;
            }
            set
            {
                m_sFileName2 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FileExt1 of this Machine
        /// </summary>
        public string FileExt1
        {
            get
            {
                return m_sFileExt1;
            }
            set
            {
                m_sFileExt1 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the FileExt2 of this Machine
        /// </summary>
        public string FileExt2
        {
            get
            {
                return m_sFileExt2;
            }
            set
            {
                m_sFileExt2 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the OverrideExt1 of this Machine
        /// </summary>
        public string OverrideExt1
        {
            get
            {
                return m_sOverrideExt1;
            }
            set
            {
                m_sOverrideExt1 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the OverrideExt2 of this Machine
        /// </summary>
        public string OverrideExt2
        {
            get
            {
                return m_sOverrideExt2;
            }
            set
            {
                m_sOverrideExt2 = value;
            }
        }
        /// <summary>
        /// Gets/Sets the GUID which designated the settings the machine from which this machine object was created
        /// </summary>
        public Guid WorkstationMachineSettings
        {
            get
            {
                return m_gWorkstationMachineSettings;
            }
            set
            {
                m_gWorkstationMachineSettings = value;
            }
        }

        /// <summary>
        /// Gets/Sets the ReleaseDefault flag of this Machine
        /// </summary>
        public bool ReleaseDefault
        {
            get
            {
                return m_ReleaseDefault;
            }
            set
            {
                m_ReleaseDefault = value;
            }
        }

        public bool UseViewDataSourceOnly {get; set;}
        public int ScheduleID {get; set;}
    }
    
    /// <summary>
    /// This class shares its name with System.Reflection.Assembly; files that import
    /// System.Reflection need to qualify the name.
    /// </summary>
    public class Assembly 
    {
        private int    m_iAssemblyID;
        private int    m_iParentAssemblyID;
        private Guid   m_gLineItemID;
        private Guid   m_gWindowID;
        private string m_sName;
        private string m_sPartNumber;
        private string m_sDescription;
        private double m_fAssemblyValue;
        private int    m_eType;
        private int    m_eStatus;
        private bool   m_bSpecialOrder;
        private bool   m_bRework;
        private int    m_iReworkCode;
        private DateTime m_dtStartDate;
        private string m_sReferenceID;
        private DateTime m_dtLastUpdated;


        public Assembly()
        {
            // Type, status and rework code start at -1, not 0, to mark them as not yet set. The
            // string fields start null, not empty.
            this.m_eType = -1;
            this.m_eStatus = -1;
            this.m_iReworkCode = -1;
        }

        /// <summary>
        /// Returns the Name of the Assembly
        /// </summary>
        public override string ToString() 
        { 
            return m_sName; 
        }

        /// <summary>
        /// Gets/Sets the ID of this Assembly
        /// </summary>
        public int AssemblyID
        {
            get
            {
                return m_iAssemblyID;
            }
            set
            {
                m_iAssemblyID = value;
            }
        }

        /// <summary>
        /// Gets/Sets the ParentID of this Assembly
        /// </summary>
        public int ParentAssemblyID
        {
            get
            {
                return m_iParentAssemblyID;
            }
            set
            {
                m_iParentAssemblyID = value;
            }
        }

        /// <summary>
        /// Gets/Sets the LineItemID to which this Assembly Belongs
        /// </summary>
        public Guid LineItemID
        {
            get
            {
                return m_gLineItemID;
            }
            set
            {
                m_gLineItemID = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Unique Identifier of this Assembly
        /// </summary>
        public Guid WindowID
        {
            get
            {
                return m_gWindowID;
            }
            set
            {
                m_gWindowID = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Name of this Assembly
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
        /// Gets/Sets the Part Number of this Assembly
        /// </summary>
        public string PartNumber
        {
            get
            {
                return m_sPartNumber;
            }
            set
            {
                m_sPartNumber = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Description of this Assembly
        /// </summary>
        public string Description
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Value of this Assembly
        /// </summary>
        public double AssemblyValue
        {
            get
            {
                return m_fAssemblyValue;
            }
            set
            {
                m_fAssemblyValue = value;
            }
        }
        
        /// <summary>
        /// Gets/Sets the Type of this Assembly
        /// </summary>
        public int Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        
        /// <summary>
        /// Gets/Sets the Status of this Assembly
        /// </summary>
        public int Status
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
            }
        }

        /// <summary>
        /// Gets/Sets the boolean flag which designates this Assembly as a Special Order
        /// </summary>
        public bool SpecialOrder
        {
            get
            {
                return m_bSpecialOrder;
            }
            set
            {
                m_bSpecialOrder = value;
            }
        }

        /// <summary>
        /// Gets/Sets the boolean flag which designates this Assembly as a Rework
        /// </summary>
        public bool Rework
        {
            get
            {
                return m_bRework;
            }
            set
            {
                m_bRework = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Rework Code of this Assembly
        /// </summary>
        public int ReworkCode
        {
            get
            {
                return m_iReworkCode;
            }
            set
            {
                m_iReworkCode = value;
            }
        }
        
        /// <summary>
        /// Gets/Sets the Start Date of this Assembly
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Reference ID of this Assembly
        /// </summary>
        public string ReferenceID
        {
            get
            {
                return m_sReferenceID;
            }
            set
            {
                m_sReferenceID = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Last Updated value of this Assembly
        /// </summary>
        public DateTime LastUpdated
        {
            get
            {
                return m_dtLastUpdated;
            }
            set
            {
                m_dtLastUpdated = value;
            }
        }
    }
}
