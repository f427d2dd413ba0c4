/*
 * Models one part of a multi-level bill of material, with its instructions, an optional machine or
 * machine group, a workstation and lot data, and converts it to and from XML. GetSerialization
 * writes a fixed sequence of child elements under a part element. LoadSerialization reads the same
 * element names back, requiring some and treating others as optional. The string overloads wrap
 * the XmlWriter overloads using the shared XmlSettingHelper settings, and the forHashing flag
 * leaves out script history and is passed on to the workstation and the instructions.
 * MultilevelBomInstruction follows the same pattern for a single name, value and type.
 */
using System;
using System.Xml;
using System.IO;
using System.Text;
using System.Globalization;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary;

/// <summary>
/// A part of a multi-level bill of material.
/// </summary>
public class MultilevelBomPart : MarshalByRefObject
{
    #region Private Member Variables
    private const int SerializationVersion = 1;
    private string m_sID;
    private float m_fValue;
    private string m_sWarehouseLocation;
    private bool m_bSpecialOrder;
    /// <summary>
    /// Each part owns its instruction list. Every constructor creates an empty one, and
    /// LoadSerialization appends to it.
    /// </summary>
    private MultilevelBomInstructionList m_oInstructions;
    /// <summary>
    /// Lot data is kept in memory only; neither GetSerialization nor LoadSerialization reads or
    /// writes it.
    /// </summary>
    private string m_sLotNumber;
    private bool m_bNewLot;
    private bool m_bPurchased;
    /// <summary>
    /// Holds either a plain MachineGroup or a Scheduling.Machine; serialization tells them apart by
    /// runtime type.
    /// </summary>
    private ZALDETIA.CommonLibrary.Scheduling.MachineGroup m_oMachine;
    /// <summary>
    /// Optional workstation. When set, it serializes itself inside the part element after the
    /// machine element.
    /// </summary>
    private ZALDETIA.CommonLibrary.Scheduling.Workstation m_oWorkCenter;
    private string m_sDescription;
    #endregion

    #region Constructors
    /// <summary>
    /// Constructs a new BomPart object.
    /// </summary>
    public MultilevelBomPart()
    {
        // ID and location start as empty strings rather than null; no constructor sets LotNumber.
        m_sID = "";
        m_sWarehouseLocation = "";
        m_fValue = 0;
        m_bSpecialOrder = false;
        m_oInstructions = new MultilevelBomInstructionList();
        m_bPurchased = false;
        m_oMachine = null;
        m_oWorkCenter = null;
        m_sDescription = string.Empty;
    }

    /// <summary>
    /// Constructs a new BomPart object.
    /// </summary>
    /// <param name="ID"></param>
    /// <param name="Value"></param>
    public MultilevelBomPart(string ID, float Value)
    {
        // NaN is rejected at once, with the ID in the message. Infinities are accepted, since only
        // IsNaN is checked.
        if (float.IsNaN(Value))
            throw (new Exception(ID + "'s Value is not a number (NaN)"));

        m_sID = ID;
        m_fValue = Value;
        m_bSpecialOrder = false;
        m_oInstructions = new MultilevelBomInstructionList();
        m_sWarehouseLocation = "";
        m_bPurchased = false;
        m_oMachine = null;
        m_oWorkCenter = null;
        m_sDescription = string.Empty;
    }

    /// <summary>
    /// Constructs a new BomPart object.
    /// </summary>
    /// <param name="ID"></param>
    /// <param name="Value"></param>
    /// <param name="SpecialOrder"></param>
    public MultilevelBomPart(string ID, float Value, bool SpecialOrder)
    {
        // Same validation as the two-argument constructor, but SpecialOrder comes from the caller
        // instead of defaulting to false.
        if (float.IsNaN(Value))
            throw (new Exception(ID + "'s Value is not a number (NaN)"));

        m_sID = ID;
        m_fValue = Value;
        m_bSpecialOrder = SpecialOrder;
        m_oInstructions = new MultilevelBomInstructionList();
        m_sWarehouseLocation = "";
        m_bPurchased = false;
        m_oMachine = null;
        m_oWorkCenter = null;
        m_sDescription = string.Empty;
    }
    #endregion

    #region Public Methods
    /// <summary>
    /// Adds an instruction to this parts list of instructions.
    /// </summary>
    /// <param name="Value"></param>
    /// <returns></returns>
    public MultilevelBomInstruction AddMultiLevelInstruction(string Name, string Value)
    {
        // The instruction is appended through MultilevelBomInstructionList.Add, which accepts only
        // MultilevelBomInstruction objects. The same instance is returned so the caller can keep
        // editing it.
        MultilevelBomInstruction NewInstruction = new MultilevelBomInstruction(Name, Value);
        m_oInstructions.Add(NewInstruction);

        return NewInstruction;
    }

    /// <summary>
    /// Adds an instruction to this parts list of instructions.
    /// </summary>
    /// <param name="Value"></param>
    /// <returns></returns>
    public MultilevelBomInstruction AddMultiLevelInstruction(string Name, string Value, InstructionTypes InstructionType)
    {
        // Like the two-argument overload, but stores the given InstructionType instead of None.
        MultilevelBomInstruction NewInstruction = new MultilevelBomInstruction(Name, Value, InstructionType);
        m_oInstructions.Add(NewInstruction);

        return NewInstruction;
    }

    public bool Purchased
    {
        get
        {
            return m_bPurchased;
        }
        set
        {
            m_bPurchased = value;
        }
    }

    public string WarehouseLocation
    {
        get
        {
            return m_sWarehouseLocation;
        }
        set
        {
            m_sWarehouseLocation = value;
        }
    }
    #endregion

    /// <summary>
    /// Returning null from InitializeLifetimeService gives the object an unlimited lease under .NET
    /// Remoting, so a proxy to it is not disconnected when a lease expires.
    /// </summary>
    public override object InitializeLifetimeService()
    {
        return null;
    }
    /// <summary>
    /// Property
    /// </summary>
    public bool NewLot
    {
        get
        {
            return m_bNewLot;
        }
        set
        {
            m_bNewLot = value;
        }
    }
    /// <summary>
    /// Property for Lot number level information.
    /// </summary>
    /// 
    public string LotNumber
    {
        get
        {
            return m_sLotNumber;
        }
        set
        {
            m_sLotNumber = value;
        }
    }

    /// <summary>
    /// Property for the ID of this part.
    /// </summary>
    public string ID
    {
        get
        {
            return m_sID;
        }
        set
        {
            m_sID = value;
        }
    }
    /// <summary>
    /// Property for the value of this part.
    /// </summary>
    public float Value
    {
        get
        {
            return m_fValue;
        }
        set
        {
            // The setter repeats the constructor's NaN check. LoadSerialization assigns through
            // this property, so it also throws on a value element that parses to NaN.
            if (float.IsNaN(value))
            {
                if (this.ID != null && this.ID.Length > 0)
                    throw (new Exception("MBOM " + this.ID + "'s Value is not a number(NaN)"));
                else
                    throw (new Exception("The Value of the MBOM is not a number(NaN)"));
            }
            m_fValue = value;
        }
    }
    /// <summary>
    /// Property to indicate if this is a special order part.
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
    /// Property for accessing the list of instructions for this part.
    /// </summary>
    public MultilevelBomInstructionList Instructions
    {
        get
        {
            return m_oInstructions;
        }
        set
        {
            m_oInstructions = value;
        }
    }

    public ZALDETIA.CommonLibrary.Scheduling.MachineGroup Machine
    {
        get
        {
            return m_oMachine;
        }
        set
        {
            m_oMachine = value;
        }
    }

    public ZALDETIA.CommonLibrary.Scheduling.Workstation WorkCenter
    {
        get
        {
            return m_oWorkCenter;
        }
        set
        {
            m_oWorkCenter = value;
        }
    }

    public string Description
    {
        get { return m_sDescription; }
        set { m_sDescription = value; }
    }

    /// <summary>
    /// Written only when true, so a false value adds no element to the output.
    /// </summary>
    public bool IsReplacement { get; set; }

    public BOMException BOMException { get; set; }
    #region Serialization
    /// <summary>
    /// Object serialization routine - writes all necessary information as XML.
    /// </summary>
    /// <param name="myXmlTextWriter"></param>
    public void GetSerialization(XmlWriter myXmlTextWriter)
    {
        // Defaults to the full output, including script history.
        GetSerialization(myXmlTextWriter, false);
    }
    /// <summary>
    /// This element order is what readers of the XML see. LoadSerialization finds children by name,
    /// so reading does not depend on the order, but any string comparison of the output does.
    /// </summary>
    public void GetSerialization(XmlWriter myXmlTextWriter, bool forHashing)
    {
        // Create the <part> node.
        myXmlTextWriter.WriteStartElement("part");

        {   // Add the id
            myXmlTextWriter.WriteStartElement("id");
            myXmlTextWriter.WriteString(this.ID);
            myXmlTextWriter.WriteEndElement();

        }

        {   // Add the specialorder
            myXmlTextWriter.WriteStartElement("specialorder");
            // bool.ToString writes True or False, which Boolean.Parse in LoadSerialization reads
            // back.
            myXmlTextWriter.WriteString(this.SpecialOrder.ToString());
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add the Value
            myXmlTextWriter.WriteStartElement("value");
            // Invariant culture keeps the decimal point fixed. For example, 2.5 is written as 2.5
            // even where the current culture would write 2,5.
            myXmlTextWriter.WriteString(Value.ToString(System.Globalization.CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add Purchased
            myXmlTextWriter.WriteStartElement("purchased");
            myXmlTextWriter.WriteString(m_bPurchased.ToString());
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add WarehouseLocation
            // XmlWriter.WriteString writes no content for null, so a null WarehouseLocation gives
            // an empty element, which loads back as an empty string.
            myXmlTextWriter.WriteStartElement("warehouselocation");
            myXmlTextWriter.WriteString(WarehouseLocation);
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add description
            myXmlTextWriter.WriteStartElement("description");
            myXmlTextWriter.WriteString(Description);
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add IsReplacement only when true
            if (this.IsReplacement)
            {
                myXmlTextWriter.WriteStartElement("IsReplacement");
                myXmlTextWriter.WriteString(this.IsReplacement.ToString());
                myXmlTextWriter.WriteEndElement();
            }
        }

        {   // Add Machine
            // The machine element is always written and is empty when Machine is null.
            // LoadSerialization treats an element with no children as no machine.
            myXmlTextWriter.WriteStartElement("machine");

            if (this.Machine != null)
            {
                myXmlTextWriter.WriteStartElement("groupid");
                myXmlTextWriter.WriteString(Machine.GroupID.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("groupname");
                myXmlTextWriter.WriteString(Machine.GroupName);
                myXmlTextWriter.WriteEndElement();

                //write out machine <esttime>
                myXmlTextWriter.WriteStartElement("esttime");
                // EstTime also uses invariant culture, so it parses back with the default format
                // provider.
                myXmlTextWriter.WriteString(Machine.EstTime.ToString(System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();

                // Machine is declared as MachineGroup, so this runtime test separates a concrete
                // Scheduling.Machine from a group-only assignment.
                if (Machine is Machine)
                {	// Real machine
                    Machine m = (Machine)Machine;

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
                {	// Just machine group
                    // For a group-only entry, machineid holds the Guid.Empty text and machinename
                    // is empty. LoadSerialization skips both when grouponly is True, so that text
                    // is never parsed as an integer.
                    myXmlTextWriter.WriteStartElement("grouponly");
                    myXmlTextWriter.WriteString(true.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machineid");
                    myXmlTextWriter.WriteString(Guid.Empty.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("machinename");
                    myXmlTextWriter.WriteString(String.Empty);
                    myXmlTextWriter.WriteEndElement();
                }
            }

            myXmlTextWriter.WriteEndElement();
        }

        // Add Workstation
        if (m_oWorkCenter != null)
            m_oWorkCenter.GetSerialization(myXmlTextWriter, forHashing);

        // Script history is left out when hashing, so recorded history does not change the hashing
        // output.
        if (!forHashing)
        {
            m_oInstructions.ScriptHistory.WriteXmlSerialization(myXmlTextWriter);
        }

        {   // Add instructions
            myXmlTextWriter.WriteStartElement("instructions");

            // Instructions are written in list order; calling Sort on the list changes that order
            // and so changes the XML.
            foreach (MultilevelBomInstruction inst in m_oInstructions)
            {	// add each instruction as <instruction>...</instruction>
                inst.GetSerialization(myXmlTextWriter, forHashing);
            }

            myXmlTextWriter.WriteEndElement();
        }

        myXmlTextWriter.WriteEndElement();
    }

    /// <summary>
    /// Returns the full XML text, including script history.
    /// </summary>
    public string GetSerialization()
    {
        return GetSerialization(false);
    }

    /// <summary>
    /// Builds the part element as a string fragment using the shared writer settings; pass true to
    /// get the form without script history.
    /// </summary>
    public string GetSerialization(bool forHashing)
    {
        StringBuilder sb = new StringBuilder();
        // Disposing the writer at the end of the using block completes the output before the
        // StringBuilder is read.
        using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
        {
            GetSerialization(writer, forHashing);
            writer.Flush();
        }
        return sb.ToString();
    }

    /// <summary>
    /// Parses a whole XML string and loads from its document element. That element must be the part
    /// element itself, because every child lookup is relative to it.
    /// </summary>
    public void LoadSerialization(string serializationXML)
    {
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(serializationXML);
        this.LoadSerialization(doc.DocumentElement);
    }

    /// <summary>
    /// Loads serialization information from an xml node.
    /// </summary>
    /// <param name="partNode"></param>
    public void LoadSerialization(XmlNode partNode)
    {
        // Numbers are parsed with invariant culture unless the part element has a CultureInfo
        // attribute. For example, CultureInfo="de-DE" makes a value of 2,5 load as 2.5.
        // GetSerialization never writes this attribute.
        IFormatProvider oFP = System.Globalization.CultureInfo.InvariantCulture;
        XmlNode valueNode;

        if (partNode.Attributes != null)
        {
            XmlNode cultInfo = partNode.Attributes.GetNamedItem("CultureInfo");
            if (cultInfo != null)
                oFP = new System.Globalization.CultureInfo(cultInfo.Value, true);
        }

        {   // Set the ID
            // id, specialorder and value are required. If one is missing, SelectSingleNode returns
            // null and the InnerText access throws NullReferenceException.
            this.ID = partNode.SelectSingleNode("id").InnerText;
        }

        {   // Set the specialorder
            // Boolean.Parse accepts True or False in any letter case and throws on other text,
            // such as 1.
            this.SpecialOrder = Boolean.Parse(partNode.SelectSingleNode("specialorder").InnerText);
        }

        {   // Set the Value
            // Assigned through the Value property, so its setter rejects a parsed NaN.
            Value = float.Parse(partNode.SelectSingleNode("value").InnerText, oFP);
        }

        {   // Set the Purchased
            // purchased, warehouselocation, description and IsReplacement are optional; when one
            // is absent, the current value stays unchanged.
            valueNode = partNode.SelectSingleNode("purchased");
            if (valueNode != null)
                m_bPurchased = Boolean.Parse(valueNode.InnerText);
        }

        {   // Set the WarehouseLocation
            valueNode = partNode.SelectSingleNode("warehouselocation");
            if (valueNode != null)
                WarehouseLocation = valueNode.InnerText;
        }

        {   // Set the description
            valueNode = partNode.SelectSingleNode("description");
            if (valueNode != null)
                Description = valueNode.InnerText;
        }

        {   // Set the IsReplacement
            valueNode = partNode.SelectSingleNode("IsReplacement");
            // Convert.ToBoolean on a string accepts the same true or false text as Boolean.Parse.
            if (valueNode != null)
                this.IsReplacement = Convert.ToBoolean(valueNode.InnerText);
        }

        {   // Set the machine
            valueNode = partNode.SelectSingleNode("machine");
            // A machine element with no children, as written when Machine is null, leaves Machine
            // as it was.
            if (valueNode != null && valueNode.ChildNodes.Count > 0)
            {	// Machine will always have children
                XmlNode tempMachineNode = valueNode.SelectSingleNode("grouponly");
                bool groupOnly = Boolean.Parse(tempMachineNode.InnerText);

                // The concrete type is chosen before any field is set, so the later cast to
                // Machine succeeds for entries that are not group-only.
                if (groupOnly)
                    this.Machine = new MachineGroup();
                else
                    this.Machine = new Scheduling.Machine();

                tempMachineNode = valueNode.SelectSingleNode("groupid");
                // groupid and machineid are parsed with Convert.ToInt32; esttime uses the format
                // provider chosen above.
                this.Machine.GroupID = System.Convert.ToInt32(tempMachineNode.InnerText);

                tempMachineNode = valueNode.SelectSingleNode("groupname");
                this.Machine.GroupName = tempMachineNode.InnerText;

                tempMachineNode = valueNode.SelectSingleNode("esttime");
                this.Machine.EstTime = double.Parse(tempMachineNode.InnerText, oFP);

                if (!groupOnly)
                {   // Get machine data
                    tempMachineNode = valueNode.SelectSingleNode("machineid");
                    ((Machine)this.Machine).MachineID = System.Convert.ToInt32(tempMachineNode.InnerText);

                    tempMachineNode = valueNode.SelectSingleNode("machinename");
                    ((Machine)this.Machine).MachineName = tempMachineNode.InnerText;
                }
            }
        }

        {   // Set the workcenter
            valueNode = partNode.SelectSingleNode("workcenter");
            // The workcenter element is optional. When it is present, a new Workstation replaces
            // any existing one and reads its own fields.
            if (valueNode != null)
            {
                this.m_oWorkCenter = new ZALDETIA.CommonLibrary.Scheduling.Workstation();
                m_oWorkCenter.LoadSerialization(valueNode);
            }
        }

        {
            // History is read from the part node into the instruction list's ScriptHistory, which
            // is where GetSerialization wrote it from.
            m_oInstructions.ScriptHistory.LoadXmlSerialization(partNode);
        }

        {   // Set the instructions
            // The instructions element is required; a part without one throws when its ChildNodes
            // are read. Loaded instructions are appended, so loading into a part that already has
            // instructions keeps the old ones as well.
            XmlNode instructionsNode = partNode.SelectSingleNode("instructions");
            foreach (XmlNode inst in instructionsNode.ChildNodes)
            {
                MultilevelBomInstruction m = new MultilevelBomInstruction();
                m.LoadSerialization(inst);

                m_oInstructions.Add(m);
            }
        }
    }
    #endregion
    /// <summary>
    /// Clears the BOMException on this part and on each instruction in its list.
    /// </summary>
    public void ClearAllBomExceptions()
    {
        if (this != null)
        {
            this.BOMException = null;
            for (int k = 0; k < this.Instructions.Count; k++)
            {
                this.Instructions[k].BOMException = null;
            }
        }
    }
}

/// <summary>
/// An instruction of a multi-level bill of material part.
/// </summary>
public class MultilevelBomInstruction : MarshalByRefObject
{
    #region Private Member Variables
    private const int SerializationVersion = 1;
    private string m_sName;
    private string m_sValue;
    private InstructionTypes m_eType;

    #endregion

    #region Constructors
    /// <summary>
    /// Constructs a new BomInstruction object.
    /// </summary>
    public MultilevelBomInstruction()
    {
        // Every field starts empty or None; LoadSerialization in MultilevelBomPart builds
        // instructions this way and then fills them from XML.
        m_sName = "";
        m_sValue = "";
        m_eType = InstructionTypes.None;
    }

    /// <summary>
    /// Constructs a new BomInstruction object.
    /// </summary>
    /// <param name="Name"></param>
    /// <param name="Value"></param>
    public MultilevelBomInstruction(string Name, string Value)
    {
        m_sName = Name;
        m_sValue = Value;
        m_eType = InstructionTypes.None;
    }


    public MultilevelBomInstruction(string Name, string Value, InstructionTypes Type)
    {
        m_sName = Name;
        m_sValue = Value;
        m_eType = Type;

    }

    /// <summary>
    /// Unlimited remoting lease, as for MultilevelBomPart.
    /// </summary>
    public override object InitializeLifetimeService()
    {
        return null;
    }
    /// <summary>
    /// Property for the name of this instruction.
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
    /// Property for the value of this instruction.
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
    /// Property for the type of this instruction.
    /// </summary>
    public InstructionTypes InstructionType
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
    #endregion

    public BOMException BOMException { get; set; }

    #region Serialization
    /// <summary>
    /// Object serialization routine - writes all necessary information as XML.
    /// </summary>
    /// <param name="myXmlTextWriter"></param>
    public void GetSerialization(XmlWriter myXmlTextWriter)
    {
        GetSerialization(myXmlTextWriter, false);
    }

    /// <summary>
    /// forHashing keeps the same call shape as MultilevelBomPart, but it changes nothing in the
    /// instruction's own output.
    /// </summary>
    public void GetSerialization(XmlWriter myXmlTextWriter, bool forHashing)
    {

        // Create the <instruction> node.
        myXmlTextWriter.WriteStartElement("instruction");

        {   // Add the name
            myXmlTextWriter.WriteStartElement("name");
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add the value
            myXmlTextWriter.WriteStartElement("value");
            myXmlTextWriter.WriteString(Value);
            myXmlTextWriter.WriteEndElement();
        }

        {   // Add the type
            myXmlTextWriter.WriteStartElement("type");
            // The type is written as its integer value and LoadSerialization casts it back, so
            // stored XML depends on the enum's numeric values, not on member names.
            myXmlTextWriter.WriteString(Convert.ToInt32(InstructionType).ToString());
            myXmlTextWriter.WriteEndElement();
        }

        myXmlTextWriter.WriteEndElement();
    }

    public string GetSerialization()
    {
        return GetSerialization(false);
    }

    public string GetSerialization(bool forHashing)
    {
        StringBuilder sb = new StringBuilder();
        using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
        {
            GetSerialization(writer, forHashing);
            writer.Flush();
        }
        return sb.ToString();
    }

    /// <summary>
    /// Loads serialization information from an xml node.
    /// </summary>
    /// <param name="instructionNode"></param>
    public void LoadSerialization(XmlNode instructionNode)
    {

        // All three elements are required; a missing one throws on the InnerText access.
        this.Name = instructionNode.SelectSingleNode("name").InnerText;
        this.Value = instructionNode.SelectSingleNode("value").InnerText;
        // Any integer is cast to InstructionTypes without checking that it names a defined member.
        this.InstructionType = (InstructionTypes)(Convert.ToInt32(instructionNode.SelectSingleNode("type").InnerText));


    }
    #endregion
    /// <summary>
    /// Clears only this instruction's BOMException.
    /// </summary>
    public void ClearAllBomExceptions()
    {
        if (this != null)
        {
            this.BOMException = null;
        }
    }
}
