using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Recursive MultilevelBom class which contains MultilevelBom objects, arrays of
	/// operations and parts. This class differs from <c>BOMItem</c>, both in the fact
	/// that it can contain the others while BOMItem stands alone, but also in that it has
	/// several updated members.
	/// </summary>
	public class MultilevelBom : ZALDETIAArrayList, IPkScriptHistory
	{
		#region Constants 

		/// <summary>
		/// CURRENT XML serialization version number for <see cref="MultilevelBom"/>
		///  version number must be incremented any time the output of the serialization has
		///  changed, which only occurs when the serialization code is updated in a way that 
		///  causes the output for the same object to change - regardless of which object is serialized.
		///  
		///  Note that ALL references to XML serialization (such as 'GetSerialization()', 
		///  'LoadSerialization()', etc.) also include all sub-objects and any
		///  changes in serialization versions could cause a false non-match, so upgrade
		///  ALL serialization as appropriate.
		/// </summary>
		private const int SerializationVersion = 1;

		#endregion Constants

		#region Private Local Variables 

		private string						m_sName;
		private float						m_fValue;
		private BomAssemblyTypes			bomAssemblyType;
		private string						m_sPartNumber;
		private string						m_sWarehouseLocation;
		private MultilevelBomPartList		m_oParts;
		private MultilevelBomInstructionList m_oInstructions;
        private ArrayList					m_oRouting;
        private ArrayList					m_oPrimeContainers;
		private string						m_sLotNumber;
		private bool						m_bNewLot;
		private string						m_sLotNumber2;
		private bool						m_bNewLot2;
		private bool						m_bPurchased;
		private string						m_sGroup;
		private string						m_sReferenceID;
		private string						m_sRouteCode;
		private bool						m_bRush;
		private string						m_sDescription;
		private ZALDETIA.CommonLibrary.Scheduling.MachineGroup				m_oMachine;
        private bool                        m_bSpecialOrder;
		private bool						m_bPhantom;

        private bool bExist;
        private int                         m_iDrawingReferenceID;
		private MultilevelBomLevelTypes		m_oBomLevel;

		private Dictionary<string, int> _indexByIDAndDescription = new Dictionary<string, int>();

		#endregion Private Local Variables

		#region Public Accessors 

		/// <summary>
		/// Gets or sets the BomLevel - This simple flag set to know what kind of BOM we are dealing with based on the <see cref="MultilevelBomLevelTypes">MultilevelBomLevelTypes</see> enumeration.
		/// </summary>
		public MultilevelBomLevelTypes BomLevel { get { return m_oBomLevel; } set { m_oBomLevel = value; } }

		/// <summary>
		/// Index of window in mulled window config.
		/// </summary>
		public int MullWindowGroupIndex { get; set; }

		/// <summary>
		/// Index of window in overall quote
		/// </summary>
		public int WindowIndex { get; set; }

		#endregion Public Accessors

		#region Constructors 

		/// <summary>
		/// Construct an usable MultiLevelBOM
		/// </summary>
		public MultilevelBom()
		{
			m_sName = "";
			m_fValue = 0;
			bomAssemblyType = BomAssemblyTypes.None;
			m_sPartNumber = "";
			m_sWarehouseLocation = "";
			m_oParts = new MultilevelBomPartList();
			m_oInstructions = new MultilevelBomInstructionList();
			m_oRouting = new ArrayList();
			m_oPrimeContainers = new ArrayList();
			m_bPurchased = false;
			m_sDescription = string.Empty;
			m_oMachine = null;
			m_bSpecialOrder = false;
			m_sRouteCode = string.Empty;
			m_bRush = false;
			// New assemblies count as existing. Serialization skips a child once this flag is
			// false.
			bExist = true;
			// -1 means no drawing is linked; SetDrawingReferenceIDRecursively fills only
			// assemblies that still hold this value.
			m_iDrawingReferenceID = -1;
			m_bPhantom = false;
		}

		/// <summary>
		/// Construct a multilevel bom that holds the specified name and value
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public MultilevelBom(string Name, float Value)
			: this()
		{
			m_sName = Name;
			m_fValue = Value;
		}

		/// <summary>
		/// Construct a multilevel bom that holds the specified name, value and part
		/// number.
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		/// <param name="PartNumber"></param>
		public MultilevelBom(string Name, float Value, string PartNumber)
			: this()
		{
			m_sName = Name;
			m_fValue = Value;
			m_sPartNumber = PartNumber;
		}

		public MultilevelBom(string Name, float Value, BomAssemblyTypes AssemblyType)
			: this()
		{
			m_sName = Name;
			m_fValue = Value;
			this.bomAssemblyType = AssemblyType;
		}

		public MultilevelBom(string Name, float Value, string PartNumber, BomAssemblyTypes AssemblyType)
			: this()
		{
			m_sName = Name;
			m_fValue = Value;
			this.bomAssemblyType = AssemblyType;
			m_sPartNumber = PartNumber;
		}
		#endregion Constructors

		#region Sort Methods

		/// <summary>
		/// Sorts the children with MultiLevelBomComparer, then sorts each child's sub-assemblies,
		/// parts and instructions recursively.
		/// </summary>
		public override void Sort()
		{
			Sort(new MultiLevelBomComparer());
			RebuildIndexByIDAndDescription();

			foreach (MultilevelBom bom in this)
			{
				bom.Sort();
				bom.Parts.Sort();
				bom.Instructions.Sort();
			}
		}
		#endregion //Sort Methods

		#region Public Accessors

		public bool Rush
		{
			get { return m_bRush; }
			set { m_bRush = value; }
		}

		public string RouteCode
		{
			get { return m_sRouteCode; }
			set { m_sRouteCode = value; }
		}

		public string ReferenceID
		{
			get { return m_sReferenceID; }
			set { m_sReferenceID = value; }
		}

		public bool Purchased
		{
			get { return m_bPurchased; }
			set { m_bPurchased = value; }
		}

		public bool SpecialOrder
		{
            get { return m_bSpecialOrder; }
            set { m_bSpecialOrder = value; }
		}

		/// <summary>
		/// Gets / sets ext-clr/int-clr color information for barcoding
		/// </summary>
		public string Group
		{
			get { return m_sGroup; }
			set { m_sGroup = value; }
		}

		/// <summary>
		/// Gets / sets lot number
		/// </summary>
		public string LotNumber
		{
			get { return m_sLotNumber; }
			set { m_sLotNumber = value; }
		}

		/// <summary>
		/// Flags a new lot on a Project Lot Split.
		/// </summary>
		public bool NewLot
		{
			get { return m_bNewLot; }
			set { m_bNewLot = value; }
		}

		/// <summary>
		/// Gets / sets the lot number QM ID.  If a window is affected by two different lot splits, this will
		/// hold the second lot number that affects the window.
		/// </summary>
		public string LotNumber2
		{
			get { return m_sLotNumber2; }
			set { m_sLotNumber2 = value; }
		}

		/// <summary>
		/// Flags a new lot on a Project Lot Split.
		/// </summary>
		public bool NewLot2
		{
			get { return this.m_bNewLot2; }
			set { this.m_bNewLot2 = value; }
		}

		/// <summary>
		/// Gets / sets the value of a multilevel bom assembly's name.
		/// </summary>
		public string Name
		{
			get { return m_sName; }
			set { m_sName = value; }
		}

		/// <summary>
		/// Gets / sets the value of the BomAssambly type.
		/// </summary>
		public float Value
		{
			get { return m_fValue; }
			set { m_fValue = value; }
		}

		public BomAssemblyTypes BomAssemblyType
		{
			get { return this.bomAssemblyType; }
			set { this.bomAssemblyType = value; }
		}

		/// <summary>
		/// Gets / sets assembly KitItemNumber / PartNumber. This is pivotal for
		/// pricing when the BillOfMaterials is returned.
		/// </summary>
		public string PartNumber
		{
			get { return m_sPartNumber; }
			set { m_sPartNumber = value; }
		}

		public string WarehouseLocation
		{
			get { return m_sWarehouseLocation; }
			set { m_sWarehouseLocation = value; }
		}

		public string Description
		{
			get { return m_sDescription; }
			set { m_sDescription = value; }
		}

		/// <summary>
		/// Gets / sets the part's machine group.
		/// </summary>
		public ZALDETIA.CommonLibrary.Scheduling.MachineGroup Machine
		{
			get { return m_oMachine; }
			set { m_oMachine = value; }
		}

		/// <summary>
		/// Gets / sets the part BillOfMaterial.
		/// </summary>
		public MultilevelBomPartList Parts
		{
			get { return m_oParts; }
			set { m_oParts = value; }
		}

		/// <summary>
		/// Gets / sets the instructions on the part.
		/// </summary>
		public MultilevelBomInstructionList Instructions
		{
			get { return m_oInstructions; }
			set { m_oInstructions = value; }
		}

		/// <summary>
		/// gets / sets the operations on this part.
		/// </summary>
		public ArrayList Routing
		{
			get { return m_oRouting; }
			set { m_oRouting = value; }
		}

		/// <summary>
		///  Obsolete as of the 3045 release.
		/// </summary>
		[Obsolete("This property is no longer available as of the 3045 release. Drawings are linked to BOM via the DrawingReferenceID.", true)]
		public ArrayList PrimeContainers
		{
			get { return m_oPrimeContainers; }
			set { m_oPrimeContainers = value; }
		}

		/// <summary>
		/// Used when syncing parts
		/// </summary>
		public bool Exist
		{
			get { return this.bExist; }
			set { this.bExist = value; }
		}

		/// <summary>
		/// Used to link a CAD drawing to a BOM.
		/// </summary>
		public int DrawingReferenceID
		{
			get { return m_iDrawingReferenceID; }
			set { m_iDrawingReferenceID = value; }
		}

		/// <summary>
		/// Phantoms are groups of parts that otherwise would be in a subassembly (ie Cabinet with no windows)
		/// but are manually included in the windows Bom if the user is building with unallocateds.
		/// This flag is used to tell if and when the subassembly is manufactured that it shouldn't actually get built.
		/// </summary>
		public bool Phantom
		{
			get { return m_bPhantom; }
			set { m_bPhantom = value; }
		}

        public BOMException BOMException { get; set; }
		#endregion Public Accessors

		#region ArrayList Methods 

		/// <summary>
		/// Only MultilevelBom objects are accepted, and anything else, null included, throws. Each
		/// accepted child is also indexed by name, description and reference ID for
		/// GetAssemblyByKey.
		/// </summary>
		public override int Add(Object o)
		{
			int iTemp = -1;
			if (o is MultilevelBom)
			{
				MultilevelBom oBom = (MultilevelBom)o;
				iTemp = base.Add(oBom);

				// Stores the position returned by base.Add, so lookups by key return the child at
				// that index.
				MultilevelBomList.AddToIndexByIDAndDescription(_indexByIDAndDescription, oBom, iTemp);
			}
			else
				throw (new System.Exception("Can't add object of type " + (o == null ? "null" : o.GetType().ToString()) +
					" to a MultilevelBomList."));
			return iTemp;
		}

		public MultilevelBom this[int indexin]
		{
			get { return (MultilevelBom)base[indexin]; }
			set { base[indexin] = value; RebuildIndexByIDAndDescription(); }
		}

		/// <summary>
		/// Names are matched ignoring case under the current culture. The getter returns the first
		/// match or null. The setter replaces every child whose name matches.
		/// </summary>
		public MultilevelBom this[string Value]
		{
			get
			{
				for (int i = 0; i < Count; i++)
				{
					MultilevelBom oBom = this[i];
					if (oBom.Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
						return oBom;
				}
				return null;
			}
			set
			{
				for (int i = 0; i < Count; i++)
				{
					if (this[i].Name.Equals(Value, StringComparison.CurrentCultureIgnoreCase))
						this[i] = value;
				}
			}
		}

		/// <summary>
		/// Adds a part to the Bom.
		/// </summary>
		/// <param name="Number">The string representation of the part number.</param>
		/// <param name="Value">The float representing the quantity.</param>
		public MultilevelBomPart AddMultiLevelMBomItem(string Number, float Value)
		{
			MultilevelBomPart item = new MultilevelBomPart(Number, Value);
			m_oParts.Add(item);

			return item;
		}

		public MultilevelBomPart AddMultiLevelMBomItem(string Number, float Value, bool SpecialOrder)
		{
			MultilevelBomPart item = new MultilevelBomPart(Number, Value, SpecialOrder);
			m_oParts.Add(item);

			return item;
		}

		public MultilevelBom AddMultiLevelBom(string BomName, float BomValue)
		{
			MultilevelBom item = new MultilevelBom(BomName, BomValue);
			this.Add(item);

			return item;
		}

		public MultilevelBom AddMultiLevelBom(string BomName, float BomValue, BomAssemblyTypes AssemblyType)
		{
			MultilevelBom item = new MultilevelBom(BomName, BomValue, AssemblyType);
			this.Add(item);

			return item;

		}

        /// <summary>
        /// Adds an instruction to the Bom.
        /// </summary>
        /// <param name="Name">The string representation of the instruction's name.</param>
        /// <param name="Value">The string representation of the instruction's value.</param>
        public MultilevelBomInstruction AddMultiLevelInstruction(string Name, string Value)
		{
			MultilevelBomInstruction oMultilevelBomInstruction = new MultilevelBomInstruction(Name, Value);
			m_oInstructions.Add(oMultilevelBomInstruction);

			return oMultilevelBomInstruction;
		}


		/// <summary>
		/// Adds an instruction of a specific type to<br />
		/// the Bom. 
		/// </summary>
		/// <param name="Name">
		/// The string representation of 
		/// the instructions name.
		/// </param>
		/// <param name="Value">
		/// The string 
		/// representation of the instructions value.
		/// </param>
		/// <param name="InstructionType">
		/// Uses the 
		/// instructionTypesEnum to determin the instructions type.<br 
		/// />
		/// </param>
		public MultilevelBomInstruction AddMultiLevelInstruction(string Name, string Value, InstructionTypes InstructionType)
		{
			MultilevelBomInstruction oMultilevelBomInstruction = new MultilevelBomInstruction(Name, Value, InstructionType);
			m_oInstructions.Add(oMultilevelBomInstruction);

			return oMultilevelBomInstruction;
		}

		#endregion ArrayList Methods

		#region Multi Assembly Accessors

		public MultilevelBom GetAssemblyByNameAndDescription(string assemblyName,
			string assemblyDescription,
			string referenceID)
		{
			// Only suffix 0 is looked up, so when several children share name, description and
			// reference ID, the first one in the list is returned.
			string key = MultilevelBomList.GetKeyForNameAndDescription(
					assemblyName, assemblyDescription, referenceID, 0);

			return GetAssemblyByKey(key);
		}

		internal MultilevelBom GetAssemblyByKey(string key)
		{
			MultilevelBom bom = null;

			int index;
			// A null or empty key returns null instead of querying the dictionary.
			if ((!string.IsNullOrEmpty(key))
				&& _indexByIDAndDescription.TryGetValue(key, out index))
			{
				bom = this[index];
			}

			return bom;
		}

		private void RebuildIndexByIDAndDescription()
		{
			_indexByIDAndDescription.Clear();
			for (int i = 0; i < Count; i++)
			{
				MultilevelBom oBom = this[i];
				if (oBom == null)
					continue;

				MultilevelBomList.AddToIndexByIDAndDescription(_indexByIDAndDescription, oBom, i);
			}
		}

		#endregion Multi Assembly Accessors

		#region Helper Methods 

		/// <summary>
		/// Returns true if one or more of the  workstations are contained in routing.
		/// </summary>
		/// <param name="WorkstationIDs">List of workstation ID's to check agains the routing.</param>
		/// <returns></returns>
		public bool RoutingContainsWorkcenter(int[] WorkstationIDs)
		{
			bool found = false;
			// Stops at the first ID that is found anywhere in the tree. An empty array returns
			// false.
			for (int i = 0; i < WorkstationIDs.Length; i++)
			{
				found |= RoutingContainsWorkcenter(WorkstationIDs[i]);
				if (found)
					break;
			}

			return found;
		}

		/// <summary>
		/// Returns true of the workstation is contained in routing.
		/// </summary>
		/// <param name="WorkstationID">Workstation ID to check.</param>
		/// <returns></returns>
		public bool RoutingContainsWorkcenter(int WorkstationID)
		{
			bool found = false;
			// Depth-first search: this assembly's own routing is checked first, and the
			// sub-assemblies are searched only when nothing matches here.
			foreach (Workstation work in this.m_oRouting)
			{
				found |= work.ID == WorkstationID;
				if (found)
					break;
			}

			if (!found)
			{
				// search instead branches
				foreach (MultilevelBom bom in this)
				{
					found |= bom.RoutingContainsWorkcenter(WorkstationID);
					if (found) break;
				}
			}

			return found;
		}

		#endregion Helper Methods

		#region LineItem Flagging and Linking

		public void SetDrawingReferenceIDRecursively(int DRID)
		{
			// Only assemblies still at the -1 default take the new ID. Any ID already set is kept,
			// but the recursion still reaches every descendant.
			if (DrawingReferenceID == -1)
			{
				DrawingReferenceID = DRID;
			}

			foreach (MultilevelBom bom in this)
			{
				bom.SetDrawingReferenceIDRecursively(DRID);
			}
		}
		#endregion //LineItem Flagging and Linking

		#region XML De/Serialization Methods 

		/// <summary>
		/// Writes the serialization for this instance.
		/// </summary>
		public void GetSerialization(XmlWriter myXmlTextWrite)
		{
			this.GetSerialization(myXmlTextWrite, false);
		}

		/// <summary>
		/// Writes the serialization of this instance.
		/// </summary>
		/// <param name="forHashing">if set to <c>true</c> [for hashing].</param>
		public void GetSerialization(XmlWriter myXmlTextWriter, bool forHashing)
		{
			myXmlTextWriter.WriteStartElement("multilevelbom");

			myXmlTextWriter.WriteStartElement("name", null);
			myXmlTextWriter.WriteString(Name);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("value", null);
			// The invariant culture keeps the decimal separator fixed, so the text parses the same
			// on any machine. LoadSerialization falls back to the invariant culture unless the
			// root has a CultureInfo attribute.
			myXmlTextWriter.WriteString(Value.ToString(CultureInfo.InvariantCulture));
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("bomassemblytype", null);
			// The enum is stored as its integer value, so renaming members does not change the
			// XML, but renumbering them does.
			myXmlTextWriter.WriteString(Convert.ToInt32(BomAssemblyType).ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("purchased", null);
			myXmlTextWriter.WriteString(m_bPurchased.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("specialorder", null);
			myXmlTextWriter.WriteString(m_bSpecialOrder.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("rush", null);
			myXmlTextWriter.WriteString(m_bRush.ToString());
			myXmlTextWriter.WriteEndElement();

			// The hashing form leaves out the reference ID and all script histories, so two
			// assemblies that differ only in those produce the same text and therefore the same
			// hash.
			if (!forHashing)
			{
				myXmlTextWriter.WriteStartElement("referenceid", null);
				myXmlTextWriter.WriteString(m_sReferenceID);
				myXmlTextWriter.WriteEndElement();
			}

			myXmlTextWriter.WriteStartElement("group", null);
			myXmlTextWriter.WriteString(m_sGroup);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("partnumber", null);
			myXmlTextWriter.WriteString(PartNumber);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("warehouselocation", null);
			myXmlTextWriter.WriteString(WarehouseLocation);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("description", null);
			myXmlTextWriter.WriteString(Description);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("routecode", null);
			myXmlTextWriter.WriteString(m_sRouteCode);
			myXmlTextWriter.WriteEndElement();

			// The machine element is always written, and it stays empty when Machine is null. The
			// reader treats an element with no children as "no machine".
			myXmlTextWriter.WriteStartElement("machine", null);
			if (Machine != null)
			{
				myXmlTextWriter.WriteStartElement("groupid");
				myXmlTextWriter.WriteString(Machine.GroupID.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("groupname");
				myXmlTextWriter.WriteString(Machine.GroupName);
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("esttime");
				myXmlTextWriter.WriteString(Machine.EstTime.ToString(CultureInfo.InvariantCulture));
				myXmlTextWriter.WriteEndElement();

				// A Machine is written with grouponly set to false plus its own ID and name. A
				// plain MachineGroup gets grouponly set to true and placeholder ID and name, so
				// the reader can choose which type to create.
				if (Machine is ZALDETIA.CommonLibrary.Scheduling.Machine)
				{
					// is distinct machine ie; not a group
					ZALDETIA.CommonLibrary.Scheduling.Machine oMachine = (ZALDETIA.CommonLibrary.Scheduling.Machine)Machine;

					myXmlTextWriter.WriteStartElement("grouponly");
					myXmlTextWriter.WriteString(false.ToString());
					myXmlTextWriter.WriteEndElement();


					myXmlTextWriter.WriteStartElement("machineid");
					myXmlTextWriter.WriteString(oMachine.MachineID.ToString());
					myXmlTextWriter.WriteEndElement();

					myXmlTextWriter.WriteStartElement("machinename");
					myXmlTextWriter.WriteString(oMachine.MachineName);
					myXmlTextWriter.WriteEndElement();
				}
				else
				{
					//is group only selection.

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
			}
			myXmlTextWriter.WriteEndElement();

			// The parts history is written just before the parts element, and LoadSerialization
			// reads it back from the root node, so writer and reader must keep this pairing.
			if (!forHashing)
				this.m_oParts.ScriptHistory.WriteXmlSerialization(myXmlTextWriter);

			myXmlTextWriter.WriteStartElement("parts", null);
			foreach (MultilevelBomPart part in m_oParts)
			{
				part.GetSerialization(myXmlTextWriter, forHashing);
			}
			myXmlTextWriter.WriteEndElement();

			// The element name keeps its mixed case because LoadSerialization looks it up by this
			// exact name.
			myXmlTextWriter.WriteStartElement("DrawingReferenceID", null);
			myXmlTextWriter.WriteString(this.DrawingReferenceID.ToString());
			myXmlTextWriter.WriteEndElement();

			if (!forHashing)
				this.m_oInstructions.ScriptHistory.WriteXmlSerialization(myXmlTextWriter);

			myXmlTextWriter.WriteStartElement("instructions", null);
			foreach (MultilevelBomInstruction instruction in m_oInstructions)
				instruction.GetSerialization(myXmlTextWriter, forHashing);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("routing", null);
			foreach (Workstation work in m_oRouting)
			{
				if (work != null)
					work.GetSerialization(myXmlTextWriter, forHashing);
			}
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("phantom", null);
			myXmlTextWriter.WriteString(Phantom.ToString());
			myXmlTextWriter.WriteEndElement();

			if (!forHashing)
				this.ScriptHistory.WriteXmlSerialization(myXmlTextWriter);

			myXmlTextWriter.WriteStartElement("multilevelboms", null);

			// Tracks the index of a child that is left out of the output because its Exist flag is
			// false; -1 means every child was written.
			int iIndex = -1;
			int j = 0;
			foreach (MultilevelBom bom in this)
			{
				if (bom.Exist)
				{
					bom.GetSerialization(myXmlTextWriter, forHashing);
				}
				else
				{
					iIndex = j;
				}
				j++;
			}

			// Note: We only allow one item to be removed in the current version.
			if (iIndex != -1)
			{
				// Removal happens after the loop because the foreach enumerator would fail if the
				// list changed during enumeration. Only the last child with Exist set to false is
				// removed, so with two such children at indexes 1 and 3, only index 3 goes and
				// index 1 stays in the list although it was left out of the XML.
				RemoveAt(iIndex);
				RebuildIndexByIDAndDescription();
				iIndex = -1;
			}

			myXmlTextWriter.WriteEndElement();


			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Gets the serialization.
		/// </summary>
		/// <returns></returns>
		public string GetSerialization()
		{
			return GetSerialization(false);
		}

		/// <summary>
		/// Gets the serialization.
		/// </summary>
		/// <param name="forHashing">if set to <c>true</c> [for hashing].</param>
		/// <returns></returns>
		public string GetSerialization(bool forHashing)
		{
			// The XML is built in memory. The writer is disposed before the text is read, so all
			// output has been flushed.
			StringBuilder stringWriter = new StringBuilder();
			using (XmlWriter xmlTextWriter = XmlWriter.Create(stringWriter, XmlSettingHelper.GetSettings()))
			{

				this.GetSerialization(xmlTextWriter, forHashing);

				xmlTextWriter.Flush();
			}
			return stringWriter.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			IFormatProvider culture = CultureInfo.InvariantCulture;
			XmlDocument newDoc = new XmlDocument();

			newDoc.LoadXml(sXML);

			XmlNode oRootNode = newDoc.DocumentElement;
			XmlNode oNode;

			// A CultureInfo attribute on the root overrides the invariant culture for the float
			// fields read below, which are value and esttime.
			if (oRootNode.Attributes != null)
			{
				oNode = oRootNode.Attributes.GetNamedItem("CultureInfo");
				if (oNode != null)
				{
					culture = new CultureInfo(oNode.Value, true);
				}
			}

			// Name, value, parts, instructions, routing and multilevelboms are required. If any of
			// them is missing, the read fails on a null node, while the other elements keep their
			// defaults when absent.
			Name = oRootNode.SelectSingleNode("name").InnerText;
			Value = float.Parse(oRootNode.SelectSingleNode("value").InnerText, culture);

			oNode = oRootNode.SelectSingleNode("bomassemblytype");
			if (oNode != null) bomAssemblyType = (BomAssemblyTypes)Convert.ToInt32(oNode.InnerText);

			oNode = oRootNode.SelectSingleNode("warehouselocation");
			if (oNode != null) WarehouseLocation = oNode.InnerText;


			oNode = oRootNode.SelectSingleNode("purchased");
			if (oNode != null)
				m_bPurchased = bool.Parse(oNode.InnerText);

			oNode = oRootNode.SelectSingleNode("specialorder");
			if (oNode != null)
				m_bSpecialOrder = bool.Parse(oNode.InnerText);

			oNode = oRootNode.SelectSingleNode("referenceid");
			if (oNode != null)
				ReferenceID = oNode.InnerText;

			oNode = oRootNode.SelectSingleNode("group");
			if (oNode != null)
				Group = oNode.InnerText;

			oNode = oRootNode.SelectSingleNode("partnumber");
			if (oNode != null)
				PartNumber = oNode.InnerText;

			oNode = oRootNode.SelectSingleNode("rush");
			if (oNode != null)
				Rush = bool.Parse(oNode.InnerText);

			oNode = oRootNode.SelectSingleNode("description");
			if (oNode != null)
				Description = oNode.InnerText;

			oNode = oRootNode.SelectSingleNode("routecode");
			if (oNode != null)
				RouteCode = oNode.InnerText;

			oNode = oRootNode.SelectSingleNode("machine");
			if (oNode != null)
			{
				if (oNode.ChildNodes.Count > 0)
				{
					XmlNode sNode;

					sNode = oNode.SelectSingleNode("grouponly");
					// When machine has children, grouponly, groupid, groupname and esttime must
					// all be present. Machineid and machinename are read only when grouponly is
					// false.
					bool bGroupOnly = bool.Parse(sNode.InnerText);
					if (bGroupOnly)
					{
						Machine = new MachineGroup();
					}
					else
					{
						Machine = new ZALDETIA.CommonLibrary.Scheduling.Machine();
					}

					sNode = oNode.SelectSingleNode("groupid");
					Machine.GroupID = Convert.ToInt32(sNode.InnerText);

					sNode = oNode.SelectSingleNode("groupname");
					Machine.GroupName = sNode.InnerText;

					sNode = oNode.SelectSingleNode("esttime");
					Machine.EstTime = float.Parse(sNode.InnerText, culture);

					if (!bGroupOnly)
					{
						sNode = oNode.SelectSingleNode("machineid");
						((ZALDETIA.CommonLibrary.Scheduling.Machine)Machine).MachineID = Convert.ToInt32(sNode.InnerText);

						sNode = oNode.SelectSingleNode("machinename");
						((ZALDETIA.CommonLibrary.Scheduling.Machine)Machine).MachineName = sNode.InnerText;
					}
				}
			}


			this.m_oParts.ScriptHistory.LoadXmlSerialization(oRootNode);
			oNode = oRootNode.SelectSingleNode("parts");
			foreach (XmlNode oPartsNode in oNode.ChildNodes)
			{
				MultilevelBomPart oPart = new MultilevelBomPart();
				oPart.LoadSerialization(oPartsNode);
				m_oParts.Add(oPart);
			}


			oNode = oRootNode.SelectSingleNode("DrawingReferenceID");
			if (oNode != null)
				this.DrawingReferenceID = Convert.ToInt32(oNode.InnerText);

			this.m_oInstructions.ScriptHistory.LoadXmlSerialization(oRootNode);
			oNode = oRootNode.SelectSingleNode("instructions");
			foreach (XmlNode oInstructionNode in oNode.ChildNodes)
			{
				MultilevelBomInstruction oInstruction = new MultilevelBomInstruction();
				oInstruction.LoadSerialization(oInstructionNode);
				m_oInstructions.Add(oInstruction);
			}

			oNode = oRootNode.SelectSingleNode("routing");
			foreach (XmlNode oWorkcenterNode in oNode.ChildNodes)
			{
				Workstation oWork = new Workstation();
				oWork.LoadSerialization(oWorkcenterNode);
				m_oRouting.Add(oWork);
			}

			oNode = oRootNode.SelectSingleNode("phantom");
			if (oNode != null)
			{
				Phantom = Convert.ToBoolean(oNode.InnerText);
			}

			this.ScriptHistory.LoadXmlSerialization(oRootNode);
			oNode = oRootNode.SelectSingleNode("multilevelboms");
			// Each child is reloaded from its own OuterXml and added through Add, so the
			// name-and-description index is rebuilt as the children load.
			foreach (XmlNode bomNode in oNode.ChildNodes)
			{
				MultilevelBom bom = new MultilevelBom();
				// Because a new XmlDocument is parsed for each nested assembly, the cost grows
				// with the depth of the tree.
				bom.LoadSerialization(bomNode.OuterXml);
				this.Add(bom);
			}
		}

		#endregion XML De/Serialization Methods

		#region Line BOM De/Serialization Methods 

		public static List<MultilevelBomWrapper> GetMultilevelBillOfMaterialsForLine(string BOMXml)
		{

			string RootNodeName = string.Empty;
			return GetMultilevelBillOfMaterialsForLine(BOMXml, out RootNodeName);
		}

		public static List<MultilevelBomWrapper> GetMultilevelBillOfMaterialsForLine(string BOMXml, out string RootNodeName)
		{

			List<MultilevelBomWrapper> oLineItemBOMWrappers = new List<MultilevelBomWrapper>();
			RootNodeName = string.Empty;

			if (BOMXml != null && BOMXml.Length > 0)
			{
				XmlDocument oNewDoc = new XmlDocument();
				oNewDoc.LoadXml(BOMXml);


				XmlNode oRootNode = oNewDoc.DocumentElement;

				if (oRootNode != null)
				{
					RootNodeName = oRootNode.Name;

					XmlNode oWorkingNode;
					// Input is accepted either wrapped in a MultiLevelBillOfMaterials root holding
					// LineItemBOMs, as a bare LineItemBOMs root, or as a single line item node.
					if (oRootNode.Name == "MultiLevelBillOfMaterials")
						oWorkingNode = oRootNode.SelectSingleNode("LineItemBOMs");
					else
						oWorkingNode = oRootNode;

					if (oWorkingNode != null && oWorkingNode.Name == "LineItemBOMs")
					{
						foreach (XmlNode oLineItemBOMNode in oWorkingNode.ChildNodes)
						{
							MultilevelBomWrapper oLineItemBOMWrapper = new MultilevelBomWrapper();
							// Attributes are read by position: the first is taken as the line item
							// ID and the second as Multi, so attribute order in the stored XML
							// matters.
							oLineItemBOMWrapper.LineItemID = oLineItemBOMNode.Attributes[0].Value;
							oLineItemBOMWrapper.Multi = oLineItemBOMNode.Attributes[1].Value;
							oLineItemBOMWrapper.CommonAssemblies = new MultilevelBomList();
							oLineItemBOMWrapper.WindowAssemblies = new List<MultilevelBomList>();

							// Non-window assemblies
							XmlNode oCommonBOMsNode = oLineItemBOMNode.SelectSingleNode("CommonBOMS");
							// In this branch the common-assembly history is read from the line
							// item node. In the single-node branch below it is read from the
							// CommonBOMS node.
							oLineItemBOMWrapper.CommonAssemblies.ScriptHistory.LoadXmlSerialization(oLineItemBOMNode);

							if (oCommonBOMsNode != null)
							{
								foreach (XmlNode oCommonBOMNode in oCommonBOMsNode.SelectNodes("CommonBOM"))
								{
									MultilevelBom oBom = new MultilevelBom();
									// InnerXml is used because each CommonBOM element wraps
									// exactly one multilevelbom element.
									oBom.LoadSerialization(oCommonBOMNode.InnerXml);
									oLineItemBOMWrapper.CommonAssemblies.Add(oBom);
								}
							}

							// Get window groups
							oCommonBOMsNode = oLineItemBOMNode.SelectSingleNode("Windows");
							if (oCommonBOMsNode != null)
							{
								foreach (XmlNode oWindowNode in oCommonBOMsNode.ChildNodes)
								{
									MultilevelBomList oWindowList = new MultilevelBomList();
									// Every window node must carry a Value attribute, otherwise
									// this line throws.
									oWindowList.windowValue = oWindowNode.Attributes["Value"].Value;
									oWindowList.ScriptHistory.LoadXmlSerialization(oWindowNode);

									XmlNode oWindowBOMsNode = oWindowNode.SelectSingleNode("BOMS");
									if (oWindowBOMsNode != null)
									{
										foreach (XmlNode oWindowBOMNode in oWindowBOMsNode.ChildNodes)
										{
											MultilevelBom oBom = new MultilevelBom();
											oBom.LoadSerialization(oWindowBOMNode.InnerXml);
											oWindowList.Add(oBom);
										}
									}
									oLineItemBOMWrapper.WindowAssemblies.Add(oWindowList);
								}
							}
							oLineItemBOMWrappers.Add(oLineItemBOMWrapper);
						}
					}
					else if (oWorkingNode != null)
					{
						XmlNode oLineItemBOMNode = oWorkingNode;
						MultilevelBomWrapper oLineItemBOMWrapper = new MultilevelBomWrapper();
						oLineItemBOMWrapper.LineItemID = oLineItemBOMNode.Attributes[0].Value;
						oLineItemBOMWrapper.Multi = oLineItemBOMNode.Attributes[1].Value;
						oLineItemBOMWrapper.CommonAssemblies = new MultilevelBomList();
						oLineItemBOMWrapper.WindowAssemblies = new List<MultilevelBomList>();

						// Non-window assemblies
						XmlNode oCommonBOMsNode = oLineItemBOMNode.SelectSingleNode("CommonBOMS");
						oLineItemBOMWrapper.CommonAssemblies.ScriptHistory.LoadXmlSerialization(oCommonBOMsNode);

						if (oCommonBOMsNode != null)
						{
							foreach (XmlNode oCommonBOMNode in oCommonBOMsNode.SelectNodes("CommonBOM"))
							{
								MultilevelBom oBom = new MultilevelBom();
								oBom.LoadSerialization(oCommonBOMNode.InnerXml);
								oLineItemBOMWrapper.CommonAssemblies.Add(oBom);
							}
						}

						// Get window groups
						oCommonBOMsNode = oLineItemBOMNode.SelectSingleNode("Windows");
						if (oCommonBOMsNode != null)
						{
							foreach (XmlNode oWindowNode in oCommonBOMsNode.ChildNodes)
							{
								MultilevelBomList oWindowList = new MultilevelBomList();
								oWindowList.windowValue = oWindowNode.Attributes["Value"].Value;
								oWindowList.ScriptHistory.LoadXmlSerialization(oWindowNode);

								XmlNode oWindowBOMsNode = oWindowNode.SelectSingleNode("BOMS");
								if (oWindowBOMsNode != null)
								{
									foreach (XmlNode oWindowBOMNode in oWindowBOMsNode.ChildNodes)
									{
										MultilevelBom oBom = new MultilevelBom();
										oBom.LoadSerialization(oWindowBOMNode.InnerXml);
										oWindowList.Add(oBom);
									}
								}
								oLineItemBOMWrapper.WindowAssemblies.Add(oWindowList);
							}
						}
						oLineItemBOMWrappers.Add(oLineItemBOMWrapper);
					}
				}
			}
			return oLineItemBOMWrappers;
		}

		/// <summary>
		/// Gets the multilevel bill of materials.
		/// </summary>
		/// <param name="BOMXml">The BOM XML.</param>
		/// <returns></returns>
		public static MultilevelBomList GetMultilevelBillOfMaterials(string BOMXml)
		{
			return GetMultilevelBillOfMaterials(BOMXml, false);
		}

		public static MultilevelBomList GetMultilevelBillOfMaterialsByWindow(string BOMXml)
		{
            MultilevelBomList oMultilevelBomList = new MultilevelBomList();

			if (BOMXml != null && BOMXml.Length > 0)
			{
				XmlDocument oNewDoc = new XmlDocument();
				oNewDoc.LoadXml(BOMXml);
				XmlNode oRootNode = oNewDoc.DocumentElement;
				if (oRootNode != null)
				{
					XmlNode oSubNode;


					// Non-window assemblies
					XmlNode oCommonBOMsNode = oRootNode.SelectSingleNode("CommonBOMS");

					// A synthetic "Common" root with value 1 is always created, even when there
					// are no common assemblies, so it always sits at index 0 ahead of the window
					// roots.
					MultilevelBom oRootCommon = new MultilevelBom();
					oRootCommon.Name = "Common";
					oRootCommon.Value = 1;
					oMultilevelBomList.Add(oRootCommon);


					oMultilevelBomList.ScriptHistory.LoadXmlSerialization(oCommonBOMsNode);
					if (oCommonBOMsNode != null)
					{
						foreach (XmlNode oCommonBOMNode in oCommonBOMsNode.SelectNodes("CommonBOM"))
						{
							MultilevelBom oBom = new MultilevelBom();
							oBom.LoadSerialization(oCommonBOMNode.InnerXml);
							oRootCommon.Add(oBom);
						}
					}

					// Get window groups
					oCommonBOMsNode = oRootNode.SelectSingleNode("Windows");
					if (oCommonBOMsNode != null)
					{
						foreach (XmlNode oWindowNode in oCommonBOMsNode.ChildNodes)
						{
							// Each window gets its own synthetic root of type Window, whose
							// reference ID holds the window's Value attribute.
							MultilevelBom oRootWindow = new MultilevelBom();
							oRootWindow.Name = "Window";
							oRootWindow.ReferenceID = oWindowNode.Attributes["Value"].Value;
							oRootWindow.bomAssemblyType = BomAssemblyTypes.Window;
							oRootWindow.Value = 1;
							oMultilevelBomList.Add(oRootWindow);


							oRootWindow.ScriptHistory.LoadXmlSerialization(oWindowNode);

							oSubNode = oWindowNode.SelectSingleNode("BOMS");
							if (oSubNode != null)
							{
								foreach (XmlNode oWindowBOMNode in oSubNode.ChildNodes)
								{
									MultilevelBom oBom = new MultilevelBom();
									oBom.LoadSerialization(oWindowBOMNode.InnerXml);
									oRootWindow.Add(oBom);
								}
							}
						}
					}
				}
			}
			return oMultilevelBomList;
		}

		/// <summary>
		/// Gets the multilevel bill of materials.
		/// </summary>
		/// <param name="BOMXml">The BOM XML.</param>
		/// <param name="CreateRootCommon">if set to <c>true</c> [create root common].</param>
		/// <returns></returns>
		public static MultilevelBomList GetMultilevelBillOfMaterials(string BOMXml, bool CreateRootCommon)
		{
			MultilevelBomList oMultilevelBomList = new MultilevelBomList();

			if (BOMXml != null && BOMXml.Length > 0)
			{
				XmlDocument oNewDoc = new XmlDocument();
				oNewDoc.LoadXml(BOMXml);
				XmlNode oRootNode = oNewDoc.DocumentElement;
				if (oRootNode != null)
				{
					// Non-window assemblies
					XmlNode oCommonBOMsNode = oRootNode.SelectSingleNode("CommonBOMS");
					oMultilevelBomList.ScriptHistory.LoadXmlSerialization(oCommonBOMsNode);

					if (oCommonBOMsNode != null)
					{
						foreach (XmlNode oCommonBOMNode in oCommonBOMsNode.SelectNodes("CommonBOM"))
						{
							MultilevelBom oBom = new MultilevelBom();
							oBom.LoadSerialization(oCommonBOMNode.InnerXml);
							oMultilevelBomList.Add(oBom);
						}
					}

					// With CreateRootCommon set and no common assemblies, an unnamed placeholder
					// with value 1 is added so that window assemblies have a parent to attach to.
					if (oMultilevelBomList.Count == 0 && CreateRootCommon)
					{
						MultilevelBom oError = new MultilevelBom();
						oError.Value = 1;
						oMultilevelBomList.Add(oError);
					}

					// Get window groups
					if (oMultilevelBomList.Count > 0)
					{
						// All window assemblies, and every window's history, are merged under the
						// first common assembly. Without one, the windows are not read.
						MultilevelBom oMLBom = (MultilevelBom)oMultilevelBomList[0];


						oCommonBOMsNode = oRootNode.SelectSingleNode("Windows");
						if (oCommonBOMsNode != null)
						{
							foreach (XmlNode oWindowNode in oCommonBOMsNode.ChildNodes)
							{

								oMLBom.ScriptHistory.LoadXmlSerialization(oWindowNode);

								XmlNode oWindowBOMsNode = oWindowNode.SelectSingleNode("BOMS");
								if (oWindowBOMsNode != null)
								{
									foreach (XmlNode oWindowBOMNode in oWindowBOMsNode.ChildNodes)
									{
										MultilevelBom oBom = new MultilevelBom();
										oBom.LoadSerialization(oWindowBOMNode.InnerXml);
										oMLBom.Add(oBom);
									}
								}
							}
						}
					}
				}
			}
			return oMultilevelBomList;
		}

		#endregion

		#region Custom LOM Methods

		public static bool LoadCustomLineBOM(clsLineItemMaster oLom)
		{
			bool success = false;

			// The master must have at least one line item, and only the first one receives the BOM
			// XML.
			clsLineItem oLineItem = (clsLineItem)oLom.LineItems[0];
			// See if we're dealing with a custom BOM
			string sUnitConfig = oLom.UnitConfiguration;


			//load string into an XmlDocument to process it.
			XmlDocument oDocument = new XmlDocument();
			oDocument.LoadXml(sUnitConfig);

			XmlNode oLineItemBOMNode = null;

			try
			{
				// Only the first LineItemBOM is taken. When none is found, the line item is left
				// unchanged and false is returned.
				oLineItemBOMNode = oDocument.SelectSingleNode("MultiLevelBillOfMaterials/LineItemBOMs/LineItemBOM");
			}
			catch
			{
			}

			if (oLineItemBOMNode != null)
			{
				oLineItem.BOMXML = oLineItemBOMNode.OuterXml;
				success = true;
			}
			return success;
		}

		#endregion

		#region IPkScriptHistory Members 

		/// <summary>
		/// Each assembly's own history list is created with the "AssemblyHistory" name.
		/// </summary>
		PkScriptHistoryList m_oScriptHistory = new PkScriptHistoryList("AssemblyHistory");
		
		public PkScriptHistoryList ScriptHistory
		{
			get { return this.m_oScriptHistory; }
			set { this.m_oScriptHistory = value; }
		}

		/// <summary>
		/// The merged list holds this assembly's history first, then instructions, then parts, then
		/// each sub-assembly's merged history depth-first in child order.
		/// </summary>
		public PkScriptHistoryList GetMergedScriptHistory()
		{
			var results = new PkScriptHistoryList();
			results.AddRange(this.ScriptHistory);
			results.AddRange(this.Instructions.GetMergedScriptHistory());
			results.AddRange(this.Parts.GetMergedScriptHistory());
			foreach (MultilevelBom bom in this)
			{
				results.AddRange(bom.GetMergedScriptHistory());
			}
			return results;
		}

		public void AddHistoryEntry(IPkScriptHistoryEntry entry)
		{
			this.ScriptHistory.Add(entry);
		}

		#endregion


        /// <summary>
        /// Clear the exceptions on all the parts and instructions.
        /// </summary>
        public void ClearAllBomExceptions()
        {
            // Clears this assembly's exception and then recurses into the sub-assemblies and
            // parts.
            if (this != null)
            {
                this.BOMException = null;

                for (int i = 0; i < Count; i++)
                {
                    this[i].ClearAllBomExceptions();
                }

                for (int i = 0; i < this.Parts.Count; i++)
                {
                    this.Parts[i].ClearAllBomExceptions();
                }

                for (int i = 0; i < this.Instructions.Count; i++)
                {
                    this.Instructions[i].ClearAllBomExceptions();
                }

            }
        }
    }
}
