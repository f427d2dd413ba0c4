/*
 * Describes a work center, with its capacity, labor and text fields and a list of machine groups,
 * and converts it to and from XML. GetSerialization writes a workcenter element with a Version
 * attribute, left out when forHashing is true. Its fields follow as child elements, with numbers
 * in the invariant culture, then a Machines element listing each MachineGroup or Machine.
 * LoadSerialization reads the same shape back by element name: id, name and description are
 * required, every other element is optional, and numbers are parsed in the invariant culture
 * unless the root carries a CultureInfo attribute. CloneMe copies the fields named in its
 * initializer, and CompareTo orders workstations by Name.
 */
using System;
using System.Xml;
using System.Text;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Globalization;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    #region General Scheduling Classes

    public class Workstation : System.IComparable
    {
        // ----------------------------------------
        // If a new field is added in an existing version (other than the
        // last version), the version must be incremented 
        // -----------------------------------------
        private const int SerializationVersion = 5;

        /// <summary>
        /// Sets ID and ReworkLocationID to -1, text fields to empty strings, numbers to zero and
        /// flags to false, and creates an empty machine list, so GetSerialization can iterate
        /// Machines and call ToString on the text fields of a fresh instance. UOM and
        /// LeadTimeInstruction keep null, and the other ints keep 0.
        /// </summary>
        public Workstation()
        {
            this.ID = -1;
            this.Name = string.Empty;
            this.Description = string.Empty;
            this.CapacityUsed = 0;
            this.MaxCapacity = 0;
            this.Sequence = string.Empty;
            this.PCSHR = string.Empty;
            this.Dept = string.Empty;
            this.Center = string.Empty;
            this.Machine = string.Empty;
            this.Dict = string.Empty;
            this.Resource = string.Empty;
            this.NumberOfShifts = string.Empty;
            this.SetupHours = string.Empty;
            this.Optional = string.Empty;
            this.LeadTime = string.Empty;
            this.Crew = string.Empty;
            this.Warehouse = string.Empty;
            this.CapacityLabel = string.Empty;
            this.EstTime = 0;
            this.LaborCode = string.Empty;
            this.LaborCost = 0;
            this.LaborTime = 0;
            this.UseAssemblyCount = false;
            // Assigns the backing field directly, bypassing the Machines setter and its GroupID
            // check; an empty list would pass that check anyway.
            this.m_alMachines = new List<MachineGroup>();
            this.EnableReworksInPaperless = false;
            this.PromptForReusePartsInReworks = false;
            this.IncludeChildAssembliesInReworks = false;
            this.RushWorkOrderInReworks = false;
            this.ReleaseProcessReworksImmediately = false;
            this.OptimizeCutListUsingParentSettings = false;
            this.ReworkLocationID = -1;
        }
        public override string ToString()
        {
            return this.Name;
        }
        //Properties
        public int ID { get; set; }
        /// <summary>
        /// Backing list for Machines. GetSerialization iterates this field directly, and
        /// LoadSerialization appends to it through the property getter.
        /// </summary>
        private List<MachineGroup> m_alMachines;
        /// <summary>
        /// The setter stores the list first and then checks each group, throwing on a GroupID of 0;
        /// by the time it throws, the new list is already assigned. A null list is stored without a
        /// check.
        /// </summary>
        public List<MachineGroup> Machines
        {
            get { return m_alMachines; }
            set
            {
                m_alMachines = value;

                if (m_alMachines != null)
                {
                    foreach (MachineGroup mg in m_alMachines)
                    {
                        if (mg.GroupID == 0)
                        {
                            throw new Exception("GroupID on Machine is 0 - A GroupID is required");
                        }
                    }
                }
            }
        }
        public string CapacityLabel { get; set; }
        public bool UseAssemblyCount { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public double CapacityUsed { get; set; }
        public double MaxCapacity { get; set; }
        //new properties
        public string Sequence { get; set; }
        /// <summary>
        /// Serialized under the element name PiecesPerHour; LoadSerialization also accepts an
        /// element named PCSHR.
        /// </summary>
        public string PCSHR { get; set; }
        /// <summary>
        /// Copied by CloneMe but not written by GetSerialization.
        /// </summary>
        public int DepartmentID { get; set; }
        public string Dept { get; set; }
        public string Center { get; set; }
        public string Machine { get; set; }
        public string Dict { get; set; }
        public string Resource { get; set; }
        public string NumberOfShifts { get; set; }
        public string SetupHours { get; set; }
        public string Optional { get; set; }
        public string LeadTime { get; set; }
        public string Crew { get; set; }
        public string Warehouse { get; set; }
        //
        public double EstTime { get; set; }
        public string LaborCode { get; set; }
        public double LaborCost { get; set; }
        public double LaborTime { get; set; }
        public string UOM { get; set; }
        public int? ScheduleID { get; set; }
        //
        public bool PaperlessEnabled { get; set; }
        //
        public int ImageViewFieldID { get; set; }
        /// <summary>
        /// ImageViewFieldID, PartsListViewID, BranchID, InfoLinkInstructionID and PaperlessEnabled
        /// are neither written by GetSerialization nor copied by CloneMe.
        /// </summary>
        public int PartsListViewID { get; set; }
        //
        public int BranchID { get; set; }
        //
        public int InfoLinkInstructionID { get; set; }
        //
        public short CompletionAction { get; set; }
        public short WorkstationType { get; set; }
        //
        public bool IsGetPartsFromChildAssemblies { get; set; }
        //FT1
        public bool EnableReworksInPaperless { get; set; }
        /// <summary>
        /// The rework settings get defaults in the constructor (false, and -1 for
        /// ReworkLocationID), but neither GetSerialization nor CloneMe carries them.
        /// </summary>
        public bool PromptForReusePartsInReworks { get; set; }
        public bool IncludeChildAssembliesInReworks { get; set; }
        public bool RushWorkOrderInReworks { get; set; }
        public bool ReleaseProcessReworksImmediately { get; set; }
        public int ReworkLocationID { get; set; }
        //FT2 Only
        public bool OptimizeCutListUsingParentSettings { get; set; }
        //FT3 Lead Time Instructions
        public string LeadTimeInstruction { get; set; }
        //
        public double TotalOperationHours { get; set; }

        /// <summary>
        /// Returns a new Workstation holding the fields named in the initializer, while every other
        /// field keeps its constructor default. Machines is the same list instance, not a copy, so
        /// changes through either workstation show in both. Assigning it also reruns the setter's
        /// GroupID check, which throws if any group has GroupID 0.
        /// </summary>
        public Workstation CloneMe()
        {
            var newWorkstation = new Workstation
            {
                ID = ID,
                Name = Name,
                Description = Description,
                MaxCapacity = MaxCapacity,
                CapacityUsed = CapacityUsed,
                Sequence = Sequence,
                PCSHR = PCSHR,
                Dept = Dept,
                Center = Center,
                Machine = Machine,
                Dict = Dict,
                Resource = Resource,
                NumberOfShifts = NumberOfShifts,
                SetupHours = SetupHours,
                Optional = Optional,
                LeadTime = LeadTime,
                Crew = Crew,
                Warehouse = Warehouse,
                EstTime = EstTime,
                LaborCode = LaborCode,
                LaborCost = LaborCost,
                LaborTime = LaborTime,
                UseAssemblyCount = UseAssemblyCount,
                Machines = Machines,
                LeadTimeInstruction = LeadTimeInstruction,
                TotalOperationHours = TotalOperationHours,
                DepartmentID = DepartmentID
            };
            return newWorkstation;
        }

        /// <summary>
        /// Writes the normal form, including the Version attribute.
        /// </summary>
        public void GetSerialization( XmlWriter myXmlTextWriter )
        {
            GetSerialization( myXmlTextWriter, false );
        }

        /// <summary>
        /// Writes one workcenter element onto a writer the caller owns. forHashing true leaves out
        /// only the Version attribute, so two instances with the same data give the same text
        /// whatever SerializationVersion is.
        /// </summary>
        public void GetSerialization( XmlWriter myXmlTextWriter, bool forHashing ) 
        {
            myXmlTextWriter.WriteStartElement( "workcenter" );

            // append version
            if ( !forHashing )
            {
                myXmlTextWriter.WriteAttributeString( "Version", SerializationVersion.ToString() );
            }

            // Doubles are formatted with the invariant culture, so 1.5 is always written as "1.5"
            // whatever the current culture is. LoadSerialization parses them with the same culture
            // unless the root names another.
            IFormatProvider ic = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("id", null); 
            myXmlTextWriter.WriteString(this.ID.ToString()); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("name", null); 
            myXmlTextWriter.WriteString(this.Name); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("description", null); 
            myXmlTextWriter.WriteString(this.Description); 
            myXmlTextWriter.WriteEndElement();            

            myXmlTextWriter.WriteStartElement("capacityused", null); 
            myXmlTextWriter.WriteString(this.CapacityUsed.ToString(ic)); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("useassemblycount", null);
            // bool.ToString gives "True" or "False", which bool.Parse in LoadSerialization
            // accepts.
            myXmlTextWriter.WriteString(this.UseAssemblyCount.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("maxcapacity"); 
            myXmlTextWriter.WriteString(this.MaxCapacity.ToString(ic)); 
            myXmlTextWriter.WriteEndElement();

            // The text fields below are written as they are; the constructor starts them as empty
            // strings.
            myXmlTextWriter.WriteStartElement("Sequence"); 
            myXmlTextWriter.WriteString(this.Sequence.ToString()); 
            myXmlTextWriter.WriteEndElement();

            // The element name differs from the property name; LoadSerialization looks for
            // PiecesPerHour first.
            myXmlTextWriter.WriteStartElement("PiecesPerHour");
            myXmlTextWriter.WriteString(this.PCSHR.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Dept");
            myXmlTextWriter.WriteString(this.Dept.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Center"); 
            myXmlTextWriter.WriteString(this.Center.ToString()); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Machine");
            myXmlTextWriter.WriteString(this.Machine.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Dict");
            myXmlTextWriter.WriteString(this.Dict.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Resource");
            myXmlTextWriter.WriteString(this.Resource.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("NumShifts");
            myXmlTextWriter.WriteString(this.NumberOfShifts.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SetupHours");
            myXmlTextWriter.WriteString(this.SetupHours.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Optional");
            myXmlTextWriter.WriteString(this.Optional.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LeadTime");
            myXmlTextWriter.WriteString(this.LeadTime.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Crew");
            myXmlTextWriter.WriteString(this.Crew.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Warehouse");
            myXmlTextWriter.WriteString(this.Warehouse.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("EstTime"); 
            myXmlTextWriter.WriteString(this.EstTime.ToString(ic)); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LaborCode"); 
            myXmlTextWriter.WriteString(this.LaborCode); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LaborCost"); 
            myXmlTextWriter.WriteString(this.LaborCost.ToString(ic)); 
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LaborTime"); 
            myXmlTextWriter.WriteString(this.LaborTime.ToString(ic)); 
            myXmlTextWriter.WriteEndElement();

            //machine group collection

            myXmlTextWriter.WriteStartElement("Machines");

            // Each group becomes a machine element with groupid, groupname and esttime, followed
            // by grouponly, which tells the loader which type to build. A Machine writes False
            // plus its id and name. A plain group writes True with Guid.Empty and an empty name,
            // which the loader never reads, since it parses machineid only when grouponly is
            // False.
            foreach (MachineGroup mg in this.m_alMachines)
            {
                //new in version 2
                myXmlTextWriter.WriteStartElement("machine");

                //group id
                myXmlTextWriter.WriteStartElement("groupid");
                myXmlTextWriter.WriteString(mg.GroupID.ToString());
                myXmlTextWriter.WriteEndElement();

                //group name
                myXmlTextWriter.WriteStartElement("groupname");
                myXmlTextWriter.WriteString(mg.GroupName);
                myXmlTextWriter.WriteEndElement();


                myXmlTextWriter.WriteStartElement("esttime");
                // The group's estimate uses the invariant culture as well, matching the
                // Double.Parse in LoadSerialization.
                myXmlTextWriter.WriteString(mg.EstTime.ToString(System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();

                // The test is by runtime type, so a Machine held in the list as a MachineGroup
                // still takes this branch.
                if (mg is ZALDETIA.CommonLibrary.Scheduling.Machine)
                {
                    Machine m = (Machine)mg;

                    myXmlTextWriter.WriteStartElement("grouponly");
                    myXmlTextWriter.WriteString(false.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machineid");
                    myXmlTextWriter.WriteString(m.MachineID.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machinename");
                    myXmlTextWriter.WriteString(m.MachineName);
                    myXmlTextWriter.WriteEndElement();
                }
                else
                {
                    myXmlTextWriter.WriteStartElement("grouponly");
                    myXmlTextWriter.WriteString(true.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machineid");
                    myXmlTextWriter.WriteString(Guid.Empty.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machinename");
                    myXmlTextWriter.WriteString(string.Empty);
                    myXmlTextWriter.WriteEndElement();
                }

                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();

            // Written after Machines, as the last child; LoadSerialization treats it as optional.
            myXmlTextWriter.WriteElementString("LeadTimeInstruction", this.LeadTimeInstruction);

            myXmlTextWriter.WriteEndElement();
        }

        public string GetSerialization()
        {
            return GetSerialization( false );
        }

        /// <summary>
        /// Builds the XML string through a new writer over a StringBuilder. The using block
        /// disposes the writer after Flush, so all output is in the builder before ToString.
        /// </summary>
        public string GetSerialization( bool forHashing )
        {
            // create a string builder
            StringBuilder sbTaskXml = new StringBuilder();

            // create the XML Writer, and the settings
            using ( XmlWriter myXmlTextWriter = XmlWriter.Create( sbTaskXml, XmlSettingHelper.GetSettings() ) )
            {
                GetSerialization( myXmlTextWriter, forHashing );
                myXmlTextWriter.Flush();
            }

            return sbTaskXml.ToString();
        }

        /// <summary>
        /// Sets the members of the class Instance using the xml specified.
        /// </summary>

        public void LoadSerialization( XmlNode workcenterNode ) {

            XmlNode node;

            // Parsing defaults to the invariant culture that GetSerialization writes with. A
            // CultureInfo attribute on the root replaces it; for example, CultureInfo="de-DE"
            // makes "1,5" parse as 1.5. GetSerialization in this class never writes that
            // attribute, and an unknown culture name makes the CultureInfo constructor throw.
            IFormatProvider ic = System.Globalization.CultureInfo.InvariantCulture;

            if (workcenterNode.Attributes != null)
            {
                node = workcenterNode.Attributes.GetNamedItem( "CultureInfo" );

                if (node != null) {
                    ic = new System.Globalization.CultureInfo(node.Value, true);
                }
            }

            //id
            this.ID = Convert.ToInt32( workcenterNode.SelectSingleNode("id").InnerText);

            //name
            this.Name = workcenterNode.SelectSingleNode("name").InnerText;

            //description
            this.Description = workcenterNode.SelectSingleNode("description").InnerText;



            //capacityused
            node = workcenterNode.SelectSingleNode("capacityused");
            // Optional elements follow this pattern: when the element is absent, the property
            // keeps its current value, so loading into a reused instance can leave older values in
            // place.
            if (node != null) {
                this.CapacityUsed = Double.Parse( node.InnerText, ic );
            }

            //useassemblycount
            node = workcenterNode.SelectSingleNode("useassemblycount");
            if (node != null)
            {
                this.UseAssemblyCount = bool.Parse(node.InnerText);
            }

            //maxcapacity
            node = workcenterNode.SelectSingleNode("maxcapacity");
            if (node != null) {
                this.MaxCapacity = Double.Parse( node.InnerText, ic );
            }

            node = workcenterNode.SelectSingleNode("Sequence");
            if (node != null)
            {
                Sequence = node.InnerText;
            }

            // Looks for PiecesPerHour, the name the writer uses, and falls back to PCSHR when it
            // is missing.
            node = workcenterNode.SelectSingleNode("PiecesPerHour") ?? workcenterNode.SelectSingleNode("PCSHR");
            if (node != null)
            {
                PCSHR = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Dept");
            if (node != null)
            {
                Dept = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Center");
            if (node != null)
            {
                Center = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Machine");
            if (node != null)
            {
                Machine = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Dict");
            if (node != null)
            {
                Dict = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Resource");
            if (node != null)
            {
                Resource = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("NumShifts");
            if (node != null)
            {
                NumberOfShifts = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("SetupHours");
            if (node != null)
            {
                SetupHours = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Optional");
            if (node != null)
            {
                Optional = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("LeadTime");
            if (node != null)
            {
                LeadTime = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Crew");
            if (node != null)
            {
                Crew = node.InnerText;
            }

            node = workcenterNode.SelectSingleNode("Warehouse");
            if (node != null)
            {
                Warehouse = node.InnerText;
            }



            //esttime
            node = workcenterNode.SelectSingleNode("EstTime");
            if (node != null) {
                this.EstTime = Double.Parse( node.InnerText, ic );
            }

            //laborcode
            node = workcenterNode.SelectSingleNode("LaborCode");
            if (node != null) {
                this.LaborCode = node.InnerText;
            }

            //laborcost
            node = workcenterNode.SelectSingleNode("LaborCost");
            if (node != null) {
                this.LaborCost = Double.Parse( node.InnerText, ic );
            }
            //labortime
            node = workcenterNode.SelectSingleNode("LaborTime");
            if ( node != null )
            {
                this.LaborTime = Double.Parse( node.InnerText, ic );
            }
            //machines
            node = workcenterNode.SelectSingleNode("Machines");

            // Groups are appended to the existing Machines list, which is not cleared, so a fresh
            // instance is needed to get only the groups in the XML.
            if (node != null) {

                // Each child must have grouponly, groupid, groupname and esttime elements, and a
                // Machine also needs machineid and machinename. A missing one throws when its
                // InnerText is read, and machineid must parse as an Int32.
                foreach (System.Xml.XmlNode subnode in node.ChildNodes) {

                    MachineGroup mg;

                    // Reusing node here does not disturb the loop, because foreach already holds
                    // the ChildNodes of the Machines element.
                    node = subnode.SelectSingleNode("grouponly");

                    bool b = bool.Parse( node.InnerText );

                    // grouponly True builds a plain MachineGroup and False builds a Machine,
                    // matching the writer's branches.
                    if (b == true)
                        mg = new MachineGroup();
                    else
                        mg = new Machine();

                    //group id
                    node = subnode.SelectSingleNode("groupid");
                    mg.GroupID = Convert.ToInt32( node.InnerText);

                    //group name
                    node = subnode.SelectSingleNode("groupname");
                    mg.GroupName = node.InnerText;

                    node = subnode.SelectSingleNode("esttime");
                    // esttime is parsed with the same culture as the workstation's own numbers.
                    mg.EstTime = Double.Parse( node.InnerText, ic );

                    if (b == false)
                    {
                        node = subnode.SelectSingleNode("machineid");
                        ((Machine)mg).MachineID = Convert.ToInt32( node.InnerText);

                        node = subnode.SelectSingleNode("machinename");
                        ((Machine)mg).MachineName = node.InnerText;
                    }

                    // Adds through the getter to the existing list, so the setter's GroupID check
                    // does not run and a groupid of 0 is accepted here.
                    Machines.Add(mg);
                }
            }

            node = workcenterNode.SelectSingleNode("LeadTimeInstruction");
            if (node != null)
            {
                this.LeadTimeInstruction = node.InnerText;
            }

        }


        /// <summary>
        /// Parses the string and loads from its root element, whatever that element is named.
        /// Malformed XML makes LoadXml throw before any field is changed.
        /// </summary>
        public void LoadSerialization( string xmlString ) {

            System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.LoadXml( xmlString );
            this.LoadSerialization( xmlDocument.DocumentElement as XmlNode );

        }

        #region IComparable Members

        /// <summary>
        /// Any argument that is not a Workstation, null included, compares as equal (0). Otherwise
        /// names are compared with string.Compare, which is culture-sensitive and puts null before
        /// any text; for example, "Assembly" against "Paint" gives a negative result.
        /// </summary>
        public int CompareTo( object obj )
        {
            if ( !( obj is Workstation ) )
            {
                return 0;
            }

            Workstation ws = ( Workstation )obj;
            return string.Compare( this.Name, ws.Name );
        }

        #endregion
    }

    #endregion
}
