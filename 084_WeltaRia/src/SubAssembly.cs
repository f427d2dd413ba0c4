using System;
using System.Xml;
using System.Globalization;
using System.Text;
namespace WeltaRia
{
    /***********************************************************************\
    **    Class SubAssembly represents a simple array list wrapper to      **  
    **    WorkCenterStep objects. A SubAssembly will save all work center  ** 
    **    objects and then be connected to drawing objects. This           **
    **    subassembly model is used in conjuction with work center step    **
    **    object within the accounting section. This object and the        **
    **    work center allow finite capacity to be implemented in paradigm  **
    **    plus.                                                            **
    \***********************************************************************/
    public class SubAssembly : MarshalByRefObject
    {
        #region Data Members

		/// <summary>
		/// The AssemblyName of the SubAssembly.
		/// </summary>
		private string m_sAssemblyName;
        /// <summary>
        /// The list of workcenters used by this subassembly.
        /// </summary>
        private WorkCenterList m_oWorkCenterSteps;
        /// <summary>
        /// The list of assemblies in the MBOM.
        /// </summary>
        private MBOMItem m_oMBOMItems;
        /// <summary>
        /// The list of assemblies in the BOM.
        /// </summary>
        private BOMItem m_oBOMItems;

		/// <summary>
		/// The report fields and the name start as null until assigned.
		/// </summary>
		private string m_sReportField1;
		private string m_sReportField2;
		private string m_sReportField3;
		private string m_sReportField4;
        
        #endregion

        #region Ctor
		/// <summary>
		/// Default constructor that sets up the array of workcenters.
		/// </summary>
		public SubAssembly()
		{
			// All three lists are created here so the getters return non-null values until a
			// setter assigns null. GetSerialization enumerates the work-center list, so a null
			// list throws there.
			m_oWorkCenterSteps = new WorkCenterList();
            m_oMBOMItems = new MBOMItem();
            m_oBOMItems = new BOMItem();
		}
		#endregion

        #region Public Properties

		/// <summary>
		/// Gets or sets the workcenter list.
		/// </summary>
		/// <value>The workcenter.</value>
		public WorkCenterList WorkCenters
		{
			get
			{
				return this.m_oWorkCenterSteps;
			}
			set
			{
				this.m_oWorkCenterSteps = value;
			}
		}

        public MBOMItem MBomItems
        {
            get
            {
                return this.m_oMBOMItems;
            }
            set
            {
                this.m_oMBOMItems = value;
            }
        }

        public BOMItem BomItems
        {
            get
            {
                return this.m_oBOMItems;
            }
            set
            {
                this.m_oBOMItems = value;
            }
        }

		/// <summary>
		/// Gets or sets ReportField1 the SubAssemblyIndex property for this assembly.
		/// </summary>
		/// <value>SubAssemblyIndex property for this assembly.</value>
		public string ReportField1
		{
			get
			{
				return this.m_sReportField1;
			}
			set
			{
				this.m_sReportField1 = value;
			}
		}

		/// <summary>
		/// Gets or sets ReportField2 the GrilleType property for this assembly.
		/// </summary>
		/// <value>GrilleType property for this assembly.</value>
		public string ReportField2
		{
			get
			{
				return this.m_sReportField2;
			}
			set
			{
				this.m_sReportField2 = value;
			}
		}

		/// <summary>
		/// Gets or sets ReportField3 the MetaSubAssembly(Metal Frame) property for this assembly.
		/// </summary>
		/// <value>MetaSubAssembly(Metal Frame) property for this assembly.</value>
		public string ReportField3
		{
			get
			{
				return this.m_sReportField3;
			}
			set
			{
				this.m_sReportField3 = value;
			}
		}

		/// <summary>
		/// Gets or sets ReportField4 the Profile Code property for this assembly.
		/// </summary>
		/// <value>Profile Code property for this assembly.</value>
		public string ReportField4
		{
			get
			{
				return this.m_sReportField4;
			}
			set
			{
				this.m_sReportField4 = value;
			}
		}
        
		/// <summary>
		/// Gets or sets the assembly name.
		/// </summary>
		/// <value>The assembly name.</value>
		public string Name
		{
			get{return this.m_sAssemblyName;}
			set{this.m_sAssemblyName = value;}
		}
        #endregion

        #region Public Methods

		/// <summary>
		/// Return the serialized of a sub assembly.
		/// </summary>
		/// <returns>The sub assembly serialized as a string.</returns>
		public string GetSerialization()
		{
			// Writes the name and the four report fields, then one Workcenter element per work
			// center in list order. MBomItems and BomItems are not written, and unlike
			// SGUnitTypeOption there is no SID attribute.
			System.Text.StringBuilder sOutput = new StringBuilder();
            System.Xml.XmlWriter oWriter = System.Xml.XmlWriter.Create(sOutput,
              CommonLibrary.XmlSettingHelper.GetSettings());
            oWriter.WriteStartElement("SubAssembly");

			// Only MaxCapacity and UsedCapacity are formatted with this culture; every other value
			// uses its default ToString.
			System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

			oWriter.WriteStartElement("AssemblyName");
			oWriter.WriteAttributeString("Value", this.m_sAssemblyName);
			oWriter.WriteEndElement();

			oWriter.WriteStartElement("ReportField1");
			oWriter.WriteAttributeString("Value", this.m_sReportField1);
			oWriter.WriteEndElement();

			oWriter.WriteStartElement("ReportField2");
			oWriter.WriteAttributeString("Value", this.m_sReportField2);
			oWriter.WriteEndElement();

			oWriter.WriteStartElement("ReportField3");
			oWriter.WriteAttributeString("Value", this.m_sReportField3);
			oWriter.WriteEndElement();

			oWriter.WriteStartElement("ReportField4");
			oWriter.WriteAttributeString("Value", this.m_sReportField4);
			oWriter.WriteEndElement();
            // Write all work centers
			oWriter.WriteStartElement("Workcenters");

			// Each entry is cast to AWorkCenter, so any other item type throws
			// InvalidCastException. An empty list writes an empty Workcenters element.
			foreach(AWorkCenter ws in (WeltaRia.WorkCenterList)this.m_oWorkCenterSteps)
			{
				oWriter.WriteStartElement("Workcenter");

				oWriter.WriteStartElement("WorkcenterID");
                // ToString is called on each of these values, so any of them that is null throws
                // NullReferenceException. WorkcenterName is written as it stands.
                oWriter.WriteAttributeString("Value", ws.ID.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("WorkcenterName");
				oWriter.WriteAttributeString("Value", ws.Name);
				oWriter.WriteEndElement();
				
				oWriter.WriteStartElement("MaxCapacity");
				oWriter.WriteAttributeString("Value", ws.MaxCapacity.ToString( format));
				oWriter.WriteEndElement();

				// The element is named UsedCapacity although the property is CapacityUsed, so
				// anything reading this XML must use the element name.
				oWriter.WriteStartElement("UsedCapacity");
				oWriter.WriteAttributeString("Value", ws.CapacityUsed.ToString(format));
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Sequence");
				oWriter.WriteAttributeString("Value", ws.Sequence.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("PCSHR");
				oWriter.WriteAttributeString("Value", ws.PCSHR.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Dept");
				oWriter.WriteAttributeString("Value", ws.Dept.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Center");
				oWriter.WriteAttributeString("Value", ws.Center.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Machine");
				oWriter.WriteAttributeString("Value", ws.Machine.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Description");
				oWriter.WriteAttributeString("Value", ws.Description.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Dict");
				oWriter.WriteAttributeString("Value", ws.Dict.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Resource");
				oWriter.WriteAttributeString("Value", ws.Resource.ToString());
				oWriter.WriteEndElement();

				// The element is named NumShifts for the NumberOfShifts property.
				oWriter.WriteStartElement("NumShifts");
				oWriter.WriteAttributeString("Value", ws.NumberOfShifts.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("SetupHours");
				oWriter.WriteAttributeString("Value", ws.SetupHours.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Optional");
				oWriter.WriteAttributeString("Value", ws.Optional.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("LeadTime");
				oWriter.WriteAttributeString("Value", ws.LeadTime.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Crew");
				oWriter.WriteAttributeString("Value", ws.Crew.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteStartElement("Warehouse");
				oWriter.WriteAttributeString("Value", ws.Warehouse.ToString());
				oWriter.WriteEndElement();

				oWriter.WriteEndElement();
			}
			// The end elements must stay in this order: first Workcenters, then the SubAssembly
			// root.
			oWriter.WriteEndElement();
            // Close the XML
			oWriter.WriteEndElement();
			oWriter.Flush();
			oWriter.Close();
            // And return the serialized work centers
			return sOutput.ToString();
		}
        #endregion
    }// end class SubAssemble
}
