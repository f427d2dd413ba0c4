using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Only a parameterless constructor exists, so no message or inner exception can be attached
    /// when this is thrown.
    /// </summary>
    public class ApplicationRestartException : ApplicationException
    {
        public ApplicationRestartException()
        {
        }
    }
}

namespace ZALDETIA.BOMGenerator.Logic.BaseObjects
{
    #region ASSEMBLY
    /// <summary>
    /// This class represents a "leaf" or "node" in the assembly hierarchy.
    /// </summary>

    public class Assembly : ICloneable, ICopyable
    {
        #region Class Data
        string sID, sName;
        int iOrder;
        Other.AssemblyType oAssemblyType;
        Assembly oParentAssembly;
        AssemblyList oChildAssemblies;
        InstructionList oAssignedInstructions;
        RoutingCodeList oAssignedRoutingCodes;
        PartList oAssignedParts;
        AssignedStates oAssignedStatus;
        bool bInherited;
        CheckState oAssigned;
        object oUserData;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of <b>Assembly</b>.
        /// </summary>
        public Assembly()
        {
            // ChildAssemblies is not created here and stays null until it is set from outside.
            oAssignedInstructions = new InstructionList();
            oAssignedRoutingCodes = new RoutingCodeList();
            oAssignedParts = new PartList();
        }
        /// <summary>
        /// Initializes a new instance of <b>Assembly</b> with the specified ID.
        /// </summary>
        /// <param name="sNewID"></param>
        public Assembly(string sNewID)
            : this()
        {
            sID = sNewID;
        }
        /// <summary>
        /// Initializes a new instance of <b>Assembly</b> with the specified ID and Name.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        public Assembly(string sNewID, string sNewName)
            : this(sNewID)
        {
            sName = sNewName;
        }
        /// <summary>
        /// Initializes a new instance of <b>Assembly</b> with the specified ID, Name and Type.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        /// <param name="oNewAssemblyType"></param>
        public Assembly(string sNewID, string sNewName, Other.AssemblyType oNewAssemblyType)
            : this(sNewID, sNewName)
        {
            oAssemblyType = oNewAssemblyType;
        }
        /// <summary>
        /// Initializes a new instance of <b>Assembly</b> with the specified ID, Name and Type and ParentAssembly.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        /// <param name="oNewAssemblyType"></param>
        /// <param name="oNewParentAssembly"></param>
        public Assembly(string sNewID, string sNewName, Other.AssemblyType oNewAssemblyType, Assembly oNewParentAssembly)
            : this(sNewID, sNewName, oNewAssemblyType)
        {
            oParentAssembly = oNewParentAssembly;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns or sets the ID of the <b>Assembly</b>.
        /// </summary>
        public string ID { get { return sID; } set { sID = value; } }
        /// <summary>
        /// Returns or sets the Name of the <b>Assembly</b>.
        /// </summary>
        public string Name { get { return sName; } set { sName = value; } }
        /// <summary>
        /// Returns or sets the order of the <b>Assembly</b>.
        /// </summary>
        public int Order { get { return iOrder; } set { iOrder = value; } }
        /// <summary>
        /// Returns or sets the AssemblyType of the <b>Assembly</b>.
        /// </summary>
        public Other.AssemblyType AssemblyType { get { return oAssemblyType; } set { oAssemblyType = value; } }
        /// <summary>
        /// Returns the ID of the <b>AssemblyType</b>.
        /// </summary>
        public string AssemblyTypeID { get { return oAssemblyType.ID; } }
        /// <summary>
        /// Returns the Name of the <b>AssemblyType</b>.
        /// </summary>
        public string AssemblyTypeName { get { return oAssemblyType.Name; } }
        /// <summary>
        /// Returns the ID of the <b>Parent Assembly</b>.
        /// </summary>
        public string ParentAssemblyID
        {
            get
            {
                // Falls back to an empty string when HelperRoutines.ObjectExists reports no
                // parent.
                if (HelperRoutines.ObjectExists(oParentAssembly))
                    return oParentAssembly.ID;
                else
                    return "";
            }
        }
        /// <summary>
        /// Returns the Name of the <b>Parent Assembly</b>.
        /// </summary>
        public string ParentAssemblyName
        {
            get
            {
                // Uses the same empty-string fallback as ParentAssemblyID.
                if (HelperRoutines.ObjectExists(oParentAssembly))
                    return oParentAssembly.Name;
                else
                    return "";
            }
        }
        /// <summary>
        /// Returns or sets the ParentAssembly of the <b>Assembly</b>.
        /// </summary>
        public Assembly ParentAssembly { get { return oParentAssembly; } set { oParentAssembly = value; } }
        /// <summary>
        /// Returns or sets AssemblyList of Assembly's Children.
        /// </summary>
        public AssemblyList ChildAssemblies { get { return oChildAssemblies; } set { oChildAssemblies = value; } }
        /// <summary>
        /// Returns or sets InstructionList of Assembly's Instructions
        /// </summary>
        public InstructionList AssignedInstructions { get { return oAssignedInstructions; } set { oAssignedInstructions = value; } }
        /// <summary>
        /// Returns or sets RoutingCodeList of Assembly's RoutingCodes
        /// </summary>
        public RoutingCodeList AssignedRoutingCodes { get { return oAssignedRoutingCodes; } set { oAssignedRoutingCodes = value; } }
        /// <summary>
        /// Returns or sets PartList of Assembly's Parts
        /// </summary>
        public PartList AssignedParts { get { return oAssignedParts; } set { oAssignedParts = value; } }
        /// <summary>
        /// Returns or sets the AssignedStatus of the <b>Assembly</b>.
        /// </summary>
        public AssignedStates AssignedStatus { get { return oAssignedStatus; } set { oAssignedStatus = value; } }
        public bool Inherited { get { return bInherited; } set { bInherited = value; } }
        public CheckState Assigned { get { return oAssigned; } set { oAssigned = value; } }
        public object UserData { get { return oUserData; } set { oUserData = value; } }
        #endregion

        #region Public Methods
        public override string ToString()
        {
            return sName;
        }
        #endregion

        #region ICopyable Members
        /// <summary>
        /// Overwrites the identity, order and status fields. AssemblyType, the child, instruction,
        /// routing code and part lists, and UserData keep whatever this instance already holds. The
        /// cast throws InvalidCastException for a source that is not an Assembly.
        /// </summary>
        public void Copy(object SourceObject)
        {
            Assembly oObject = (Assembly)SourceObject;
            ID = oObject.ID;
            Name = oObject.Name;
            Order = oObject.Order;

            if (oObject.ParentAssembly != null)
                ParentAssembly = (Assembly)oObject.ParentAssembly.Clone();

            AssignedStatus = oObject.AssignedStatus;
            Inherited = oObject.Inherited;
            Assigned = oObject.Assigned;
        }

        #endregion

        #region IClonable Members
        /// <summary>
        /// The clone starts from the parameterless constructor, so it has empty instruction,
        /// routing code and part lists, no ChildAssemblies list and no UserData.
        /// </summary>
        public object Clone()
        {
            Assembly oNewClone = new Assembly();
            oNewClone.Copy(this);

            return oNewClone;
        }

        #endregion
    }
    #endregion

    #region ASSEMBLYLIST
    /// <summary>
    /// Collection class that acts as a collection of <B>Assembly</B> objects.
    /// </summary>
    public class AssemblyList : SortableCollectionBase
    {
        #region Constructors
        /// <summary>
        /// Creates a new instance of <B>AssemblyList</B>.
        /// </summary>
        public AssemblyList()
        {
            SortObjectType = typeof(Assembly);
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// A linear scan that returns the index of the first entry whose ID matches, or -1 when
        /// none does. String == is ordinal and case-sensitive, and a null ID matches an entry whose
        /// ID is null.
        /// </summary>
        private int GetIndex(string AssemblyID)
        {
            int iValue = -1;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == AssemblyID)
                {
                    iValue = i;
                    break;
                }
            }

            return iValue;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Count the number of instances of an <b>Assembly</b> in the list
        /// </summary>
        /// <param name="AssemblyID">ID of <b>Assembly</b> to count</param>
        /// <returns><b>Integer</b> value - number of instances</returns>
        public int GetInstanceCount(string AssemblyID)
        {
            // Counts every entry with a matching ID, so duplicates count separately. Returns 0 for
            // an empty list or when nothing matches.
            int iValue = 0;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == AssemblyID)
                {
                    iValue++;
                }
            }

            return iValue;
        }
        /// <summary>
        /// Creates a list of <b>Assembly</b> objects, only copying one if the 
        /// same <b>Assembly</b> exists more than once in the list.
        /// </summary>
        /// <returns></returns>
        public AssemblyList GetUniqueList()
        {
            // Keeps the first entry for each ID in the original order and returns the same
            // instances, not copies. IDs A, B, A, C give A, B, C. Each check rescans the result
            // list, so the cost grows with the square of the count.
            AssemblyList oReturnList = new AssemblyList();

            for (int i = 0; i < Count; i++)
            {
                if (!(oReturnList.Contains(this[i].ID)))
                {
                    oReturnList.Add(this[i]);
                }
            }

            return oReturnList;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns the <see cref="Assembly"/> instance at a given index in the collection.
        /// </summary>
        public Assembly this[int index]
        {
            get { return (Assembly)List[index]; }
            set { List[index] = value; }
        }
        /// <summary>
        /// Returns the <see cref="Assembly"/> instance with a given unique ID in the collection.
        /// </summary>
        public Assembly this[string AssemblyID]
        {
            // A missing ID gives index -1, which is passed straight to the int indexer. There is
            // no null result for an unknown ID, so check Contains first.
            get { return this[GetIndex(AssemblyID)]; }
            // Replaces only the first entry with that ID; later duplicates are untouched.
            set { this[GetIndex(AssemblyID)] = value; }
        }
        #endregion

        #region Collection Methods & Properties
        /// <summary>
        /// Add a new <see cref="Assembly"/> to this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Assembly"/> is stored.</returns>
        public int Add(Assembly value)
        {
            return (List.Add(value));
        }
        /// <summary>
        /// Add a new <see cref="Assembly"/> to this collection depending if it is able to be overwritten.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Assembly"/> is stored.</returns>
        public int Add(Assembly value, bool AddIfExisting)
        {
            // With AddIfExisting false, the entry is added only when no entry has the same ID;
            // otherwise -1 is returned. value must be non-null, because its ID is read.
            if (AddIfExisting)
                return (Add(value));
            else if (!Contains(value.ID))
                return (Add(value));
            else
                return (-1);
        }
        /// <summary>
        /// Remove a specifc <see cref="Assembly"/> from this collection.
        /// </summary>
        /// <param name="value"></param>
        public void Remove(Assembly value)
        {
            // Removes by instance, not by ID. Assembly does not override Equals, so another object
            // with the same ID stays in the list.
            List.Remove(value);
        }
        /// <summary>
        /// Inserts a new <see cref="Assembly"/> to this collection at a given index position.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="index"></param>
        public void Insert(int index, Assembly value)
        {
            List.Insert(index, value);
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Assembly"/> exists in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(Assembly value)
        {
            return (List.Contains(value));
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Assembly"/> exists in this collection.
        /// </summary>
        /// <param name="AssemblyID"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(string AssemblyID)
        {
            // Both checks scan the list by ID. The result is true when an entry with this ID is
            // found.
            if (GetIndex(AssemblyID) >= 0 && this[AssemblyID] != null)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Assembly"/> in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Assembly"/> is stored.</returns>
        public int IndexOf(Assembly value)
        {
            return (List.IndexOf(value));
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Assembly"/> in this collection.
        /// </summary>
        /// <param name="AssemblyID"></param>
        /// <returns>The collection index at which the <see cref="Assembly"/> is stored.</returns>
        public int IndexOf(string AssemblyID)
        {
            return (GetIndex(AssemblyID));
        }
        /// <summary>
        /// Copies this collection into a specified array starting at the specified array index.
        /// </summary>
        /// <param name="array"></param>
        /// <param name="index"></param>
        public void CopyTo(Assembly[] array, int index)
        {
            List.CopyTo(array, index);
        }
        #endregion
    }
    #endregion

    #region BASEUNIT
    /// <summary>
    /// Represents a <b>BaseUnit</b> object in Paradigm PLUS.
    /// </summary>
    public class BaseUnit : ICloneable, ICopyable
    {
        #region Class Data
        /// <summary>
        /// Every string starts as "", so LongDescription and TemplateOrder work on a new instance
        /// without null checks.
        /// </summary>
        private string sID = "", sShortDescription = "", sSeries = "",
            sProductType = "", sShape = "", sProductConfiguration = "",
            sBaseProductType = "", sSubUnitType = "", sWSID = "";
        private AssemblyList oAssignedAssemblies = new AssemblyList();
        private BaseUnitTypes oType;
        private object oUserData;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <B>BaseUnit</B> class
        /// </summary>
        public BaseUnit()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <B>BaseUnit</B> Class
        /// </summary>
        /// <param name="sNewShortDescription">
        /// A <b>string</b> value representing the BaseUnit's ShortDescription
        /// </param>
        public BaseUnit(string sNewShortDescription)
            : this()
        {
            sShortDescription = sNewShortDescription;
        }

        /// <summary>
        /// Initializes a new instance of the <B>BaseUnit</B> Class
        /// </summary>
        /// <param name="sNewShortDescription">
        /// A <b>string</b> value representing the BaseUnit's ShortDescription
        /// </param>
        /// <param name="sNewWSID">
        /// A <b>string</b> value representing the BaseUnit's WSID
        /// </param>
        public BaseUnit(string sNewShortDescription, string sNewWSID)
            : this(sNewShortDescription)
        {
            sWSID = sNewWSID;
        }

        /// <summary>
        /// Initializes a new instance of the <B>BaseUnit</B> class
        /// </summary>
        /// <param name="oNewBaseUnit">
        /// New <b>BaseUnit</b> object.
        /// </param>
        public BaseUnit(BaseUnit oNewBaseUnit)
        {
            // Copies only ID, ShortDescription and WSID. The other descriptive fields stay "",
            // Type keeps its default, and AssignedAssemblies is a new empty list from the field
            // initializer.
            this.ID = oNewBaseUnit.ID;
            this.ShortDescription = oNewBaseUnit.ShortDescription;
            this.WSID = oNewBaseUnit.WSID;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns or sets the BaseUnit's ID
        /// </summary>
        public string ID { get { return sID; } set { sID = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Short Description
        /// </summary>
        public string ShortDescription { get { return sShortDescription; } set { sShortDescription = value; } }
        /// <summary>
        /// Returns the BaseUnit's Long Description
        /// </summary>
        public string LongDescription
        {
            get
            {
                // Always joins seven fields with six " - " separators, and empty fields keep their
                // separators. ShortDescription "A" and Series "B" with the rest empty give "A - B
                // -  -  -  -  - ".
                return sShortDescription + " - " + sSeries + " - " + sProductType +
                    " - " + sShape + " - " + sProductConfiguration + " - " + sBaseProductType +
                    " - " + sSubUnitType;
            }
        }
        /// <summary>
        /// Returns or sets the BaseUnit's Series
        /// </summary>
        public string Series { get { return sSeries; } set { sSeries = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Product Type
        /// </summary>
        public string ProductType { get { return sProductType; } set { sProductType = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Product Shape
        /// </summary>
        public string Shape { get { return sShape; } set { sShape = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Product Configuration
        /// </summary>
        public string ProductConfiguration { get { return sProductConfiguration; } set { sProductConfiguration = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Base Product Type
        /// </summary>
        public string BaseProductType { get { return sBaseProductType; } set { sBaseProductType = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's Sub Unit Type
        /// </summary>
        public string SubUnitType { get { return sSubUnitType; } set { sSubUnitType = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's WSID
        /// </summary>
        public string WSID { get { return sWSID; } set { sWSID = value; } }
        /// <summary>
        /// Returns or sets the BaseUnit's AssignedAssemblies
        /// </summary>
        public AssemblyList AssignedAssemblies { get { return oAssignedAssemblies; } set { oAssignedAssemblies = value; } }


        public BaseUnitTypes Type { get { return oType; } set { oType = value; } }
        public object UserData { get { return oUserData; } set { oUserData = value; } }


        /// <summary>
        /// Counts how many of the seven descriptive fields are non-empty, giving a value from 0 to
        /// 7. For example, Series "A", Shape "B" and ShortDescription "C" with the rest empty build
        /// "XOXOOOX" and return 3. All seven properties must be non-null, since Length is read on
        /// each one.
        /// </summary>
        public int TemplateOrder
        {
            get
            {
                string sCheck = "";
                int iTotal = 0;

                bool Series = (this.Series.Length > 0);
                bool ProductType = (this.ProductType.Length > 0);
                bool Shape = (this.Shape.Length > 0);
                bool ProductConfiguration = (this.ProductConfiguration.Length > 0);
                bool BaseProductType = (this.BaseProductType.Length > 0);
                bool SubUnitType = (this.SubUnitType.Length > 0);
                bool ShortDescription = (this.ShortDescription.Length > 0);

                if (Series)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (ProductType)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (Shape)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (ProductConfiguration)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (BaseProductType)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (SubUnitType)
                    sCheck += "X";
                else
                    sCheck += "O";

                if (ShortDescription)
                    sCheck += "X";
                else
                    sCheck += "O";
                
                // Only the number of "X" marks matters. Their positions in sCheck do not change
                // the result.
                foreach(char c in sCheck)
                {
                    if (c.ToString() == "X")
                        iTotal++;
                }
                                
                return iTotal;
            }
        }


        #endregion

        #region Public Methods
        public override string ToString()
        {
            return this.LongDescription;
        }
        /// <summary>
        /// Flattens the whole tree depth first: each top-level assembly is followed by all of its
        /// descendants before the next top-level one. For A with children B (which has child C) and
        /// D, the result is A, B, C, D. Duplicates are kept, and the same instances are returned,
        /// not clones.
        /// </summary>
        public AssemblyList GetAllAssignedAssemblies()
        {
            AssemblyList oReturnList = new AssemblyList();

            foreach (Assembly oAssembly in oAssignedAssemblies)
            {
                oReturnList.Add(oAssembly);

                // Each recursive call returns its own list, so a descendant is added once at every
                // level on the way up. The work grows with the depth of the tree.
                foreach (Assembly oCurrentAssembly in GetAssignedAssemblies(oAssembly))
                {
                    oReturnList.Add(oCurrentAssembly);
                }
            }
            return oReturnList;
        }
        /// <summary>
        /// Every assembly reached must have a non-null ChildAssemblies list, because the Assembly
        /// constructors never create one and foreach over null throws. A chain of children that
        /// leads back to an earlier assembly recurses without end.
        /// </summary>
        private AssemblyList GetAssignedAssemblies(Assembly BaseAssembly)
        {
            AssemblyList oReturnList = new AssemblyList();

            foreach (Assembly oAssembly in BaseAssembly.ChildAssemblies)
            {
                oReturnList.Add(oAssembly);

                foreach (Assembly oCurrentAssembly in GetAssignedAssemblies(oAssembly))
                {
                    oReturnList.Add(oCurrentAssembly);
                }
            }
            return oReturnList;
        }
        #endregion

        #region IClonable Members
        public object Clone()
        {
            // The clone gets a new empty AssignedAssemblies list from the field initializer and no
            // UserData. This unit's assemblies are not carried over.
            return new BaseUnit()
            {
                ID = this.ID,
                ShortDescription = this.ShortDescription,
                Series = this.Series,
                ProductType = this.ProductType,
                Shape = this.Shape,
                ProductConfiguration = this.ProductConfiguration,
                BaseProductType = this.BaseProductType,
                SubUnitType = this.SubUnitType,
                WSID = this.WSID,
                Type = this.Type
            };
        }

        #endregion

        #region ICopyable Members

        /// <summary>
        /// Overwrites the descriptive fields, WSID and Type only; this instance keeps its own
        /// AssignedAssemblies and UserData. The cast throws InvalidCastException if the source is
        /// not a BaseUnit.
        /// </summary>
        public void Copy(object SourceObject)
        {
            BaseUnit oObject = (BaseUnit)SourceObject;
            this.ID = oObject.ID;
            this.ShortDescription = oObject.ShortDescription;
            this.Series = oObject.Series;
            this.ProductType = oObject.ProductType;
            this.Shape = oObject.Shape;
            this.ProductConfiguration = oObject.ProductConfiguration;
            this.BaseProductType = oObject.BaseProductType;
            this.SubUnitType = oObject.SubUnitType;
            this.WSID = oObject.WSID;
            this.Type = oObject.Type;
        }

        #endregion
    }
    #endregion

    #region BASEUNITLIST
    /// <summary>
    /// Collection class that acts as a collection of <B>BaseUnit</B> objects.
    /// </summary>
    public class BaseUnitList : SortableCollectionBase
    {
        public enum CommonPropertyOptions { ID, ShortDescription, LongDescription, Series, ProductType, Shape };

        #region Constructors
        /// <summary>
        /// Creates a new instance of <B>BaseUnitList</B>.
        /// </summary>
        public BaseUnitList()
        {
            // keeps the list sorted by ID
            SortObjectType = typeof(BaseUnit);
            SetSortColumn("ID");
        }
        /// <summary>
        /// Creates a new instance of the <see cref="BaseUnitList"/>
        /// </summary>
        /// <param name="oNewBaseUnitList"></param>
        public BaseUnitList(BaseUnitList oNewBaseUnitList)
        {
            for (int i = 0; i < oNewBaseUnitList.Count; i++)
            {
                // Each entry is rebuilt through the BaseUnit copy constructor, so the new list
                // holds new instances that carry only ID, ShortDescription and WSID.
                Add(new BaseUnit(oNewBaseUnitList[i]));
            }
        }
        #endregion

        #region Public Static Methods
        /// <summary>
        /// Returns the value shared by every unit, or "#Values Differ#" as soon as one unit
        /// disagrees, or an empty string for an empty list. The comparison is exact and
        /// case-sensitive.
        /// </summary>
        public static string GetCommonPropertyValue(BaseUnitList SourceBaseUnits, BaseUnitList.CommonPropertyOptions AttributeOption)
        {
            string sReturn = "";
            string sCheck = "";

            foreach (BaseUnit oBaseUnit in SourceBaseUnits)
            {
                switch (AttributeOption)
                {
                    case CommonPropertyOptions.ID:
                        sCheck = oBaseUnit.ID;
                        break;
                    case CommonPropertyOptions.LongDescription:
                        sCheck = oBaseUnit.LongDescription;
                        break;
                    case CommonPropertyOptions.ShortDescription:
                        sCheck = oBaseUnit.ShortDescription;
                        break;
                    case CommonPropertyOptions.Series:
                        sCheck = oBaseUnit.Series;
                        break;
                    case CommonPropertyOptions.ProductType:
                        sCheck = oBaseUnit.ProductType;
                        break;
                    case CommonPropertyOptions.Shape:
                        sCheck = oBaseUnit.Shape;
                        break;
                }

                // Compares by reference with the first element. The first unit seeds the value
                // that every later unit is checked against.
                if (oBaseUnit == SourceBaseUnits[0])
                {
                    sReturn = sCheck;
                }
                else if (sCheck != sReturn)
                {
                    // The loop stops here, so the marker is final even if later units match the
                    // first.
                    sReturn = "#Values Differ#";
                    break;
                }
            }

            return sReturn;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Only Series, ProductType and Shape are handled; any other option returns an empty array.
        /// Values keep the order in which they first appear, and an empty string counts as a value
        /// of its own.
        /// </summary>
        public string[] GetUniquePropertyValues(CommonPropertyOptions TargetProperty)
        {
            List<string> sReturn = new List<string>();

            foreach (BaseUnit oBaseUnit in this)
            {
                switch (TargetProperty)
                {
                    case CommonPropertyOptions.Series:
                        // List<string>.Contains uses ordinal, case-sensitive equality, so "abc"
                        // and "ABC" both appear.
                        if (!sReturn.Contains(oBaseUnit.Series))
                            sReturn.Add(oBaseUnit.Series);
                        break;
                    case CommonPropertyOptions.ProductType:
                        if (!sReturn.Contains(oBaseUnit.ProductType))
                            sReturn.Add(oBaseUnit.ProductType);
                        break;
                    case CommonPropertyOptions.Shape:
                        if (!sReturn.Contains(oBaseUnit.Shape))
                            sReturn.Add(oBaseUnit.Shape);
                        break;
                }
            }

            return sReturn.ToArray();
        }
        /// <summary>
        /// Count the number of instances of a <b>BaseUnit</b> in the list
        /// </summary>
        /// <param name="BaseUnitID">ID of <b>BaseUnit</b> to count</param>
        /// <returns><b>Integer</b> value - number of instances</returns>
        public int GetInstanceCount(string BaseUnitID)
        {
            int iValue = 0;

            // Duplicates count separately; an empty list gives 0.
            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == BaseUnitID)
                {
                    iValue++;
                }
            }

            return iValue;
        }
        /// <summary>
        /// Creates a list of <b>BaseUnit</b> objects, only copying one if the
        /// same <b>BaseUnit</b> exists more than once in the list.
        /// </summary>
        /// <returns></returns>
        public BaseUnitList GetUniqueList()
        {
            // Returns the first instance for each ID in the original order. The result is a new
            // BaseUnitList, so it gets the ID sort column from the parameterless constructor.
            BaseUnitList oReturnList = new BaseUnitList();

            for (int i = 0; i < Count; i++)
            {
                if (!(oReturnList.Contains(this[i].ID)))
                {
                    oReturnList.Add(this[i]);
                }
            }

            return oReturnList;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Uses the same first-match, ordinal lookup as the other lists and returns -1 when no ID
        /// matches.
        /// </summary>
        private int GetIndex(string BaseUnitID)
        {
            int iValue = -1;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == BaseUnitID)
                {
                    iValue = i;
                    break;
                }
            }

            return iValue;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns the <see cref="BaseUnit"/> instance at a given index in the collection.
        /// </summary>
        public BaseUnit this[int index]
        {
            get { return (BaseUnit)List[index]; }
            set { List[index] = value; }
        }
        /// <summary>
        /// Returns the <see cref="BaseUnit"/> instance with a given unique ID in the collection.
        /// </summary>
        public BaseUnit this[string BaseUnitID]
        {
            // An unknown ID gives index -1, which goes straight to the int indexer; this lookup
            // never returns null.
            get { return this[GetIndex(BaseUnitID)]; }
            // Replaces only the first entry with that ID.
            set { this[GetIndex(BaseUnitID)] = value; }
        }
        #endregion

        #region Collection Methods & Properties
        /// <summary>
        /// Add a new <see cref="BaseUnit"/> to this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="BaseUnit"/> is stored.</returns>
        public int Add(BaseUnit value)
        {
            return (List.Add(value));
        }

        /// <summary>
        /// Remove a specifc <see cref="BaseUnit"/> from this collection.
        /// </summary>
        /// <param name="value"></param>
        public void Remove(BaseUnit value)
        {
            // Removes by instance; BaseUnit does not override Equals, so a different object with
            // the same ID is not removed.
            List.Remove(value);
        }
        /// <summary>
        /// Inserts a new <see cref="BaseUnit"/> to this collection at a given index position.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="index"></param>
        public void Insert(int index, BaseUnit value)
        {
            List.Insert(index, value);
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="BaseUnit"/> exists in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(BaseUnit value)
        {
            return (List.Contains(value));
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="BaseUnit"/> exists in this collection.
        /// </summary>
        /// <param name="BaseUnitID"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(string BaseUnitID)
        {
            // Only the index is checked here: true when any entry has this ID.
            if (GetIndex(BaseUnitID) >= 0)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="BaseUnit"/> in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="BaseUnit"/> is stored.</returns>
        public int IndexOf(BaseUnit value)
        {
            return (List.IndexOf(value));
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="BaseUnit"/> in this collection.
        /// </summary>
        /// <param name="BaseUnitID"></param>
        /// <returns>The collection index at which the <see cref="BaseUnit"/> is stored.</returns>
        public int IndexOf(string BaseUnitID)
        {
            return (GetIndex(BaseUnitID));
        }
        /// <summary>
        /// Copies this collection into a specified array starting at the specified array index.
        /// </summary>
        /// <param name="array"></param>
        /// <param name="index"></param>
        public void CopyTo(BaseUnit[] array, int index)
        {
            List.CopyTo(array, index);
        }
        #endregion
    }
    #endregion

    #region CUSTOMBOMFUNCTION
    public class CustomBOMFunction
    {
        private int m_iID;
        private string m_sName;
        private CustomFunctionTypes m_eType;
        private string m_sDescription;

        #region Constructors
        public CustomBOMFunction()
        {}
        public CustomBOMFunction(int ID, string Name, CustomFunctionTypes Type, string Description)
            : this()
        {
            m_iID = ID;
            m_sName = Name;
            m_eType = Type;
            m_sDescription = Description;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// ID has no setter and is fixed by the constructor. The parameterless constructor leaves
        /// it at 0, with Name and Description null.
        /// </summary>
        public int ID { get { return m_iID; } }
        public string Name { get { return m_sName; } set { m_sName = value; } }
        public CustomFunctionTypes Type { get { return m_eType; } set { m_eType = value; } }
        public string Description { get { return m_sDescription; } set { m_sDescription = value; } }
        #endregion
    }
    #endregion

    #region INSTRUCTION
    /// <summary>
    /// Represents a <b>Instruction</b> object in Paradigm PLUS.
    /// </summary>

    public class Instruction : ICloneable, ICopyable
    {
        #region Class Data
        private string sID;
        private string sName;
        private int iOrder;
        private string sValue;
        private string sClasification;
        private Other.InstructionType oInstructionType;
        private IValueRule oAssignedValueRule;
        private AssignedStates oAssignedStatus;
        bool bInherited;
        CheckState oAssigned;
        object oUserData;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of <b>Instruction</b>.
        /// </summary>
        public Instruction()
        {
        }
        /// <summary>
        /// Initializes a new instance of <b>Instruction</b> with the specified ID.
        /// </summary>
        /// <param name="sNewID"></param>
        public Instruction(string sNewID)
            : this()
        {
            sID = sNewID;
        }
        /// <summary>
        /// Initializes a new instance of <b>Instruction</b> with the specified ID and Name.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        public Instruction(string sNewID, string sNewName)
            : this(sNewID)
        {
            sName = sNewName;
        }
        /// <summary>
        /// Initializes a new instance of <b>Instruction</b> with the specified ID and Name and Value.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        /// <param name="sNewValue"></param>
        public Instruction(string sNewID, string sNewName, string sNewValue)
            : this(sNewID, sNewName)
        {
            sValue = sNewValue;
        }
        /// <summary>
        /// Initializes a new instance of <b>Instruction</b> with the specified ID, Name, Value, and Type.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        /// <param name="sNewValue"></param>
        /// <param name="oNewInstructionType"></param>
        public Instruction(string sNewID, string sNewName, string sNewValue, Other.InstructionType oNewInstructionType)
            : this(sNewID, sNewName, sNewValue)
        {
            oInstructionType = oNewInstructionType;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns or sets the ID of the <b>Instruction</b>.
        /// </summary>
        public string ID { get { return sID; } set { sID = value; } }
        /// <summary>
        /// Returns or sets the Name of the <b>Instruction</b>.
        /// </summary>
        public string Name { get { return sName; } set { sName = value; } }
        /// <summary>
        /// Returns or sets the Order of the <b>Instruction</b>.
        /// </summary>
        public int Order { get { return iOrder; } set { iOrder = value; } }
        /// <summary>
        /// Returns or sets the default Value of the <b>Instruction</b>.
        /// </summary>
        public string Value { get { return sValue; } set { sValue = value; } }
        /// <summary>
        /// Returns or sets the default Clasification of the <b>Instruction</b>.
        /// </summary>
        public string Clasification { get { return sClasification; } set { sClasification = value; } }
        /// <summary>
        /// Returns or sets the InstructionType of the <b>Instruction</b>.
        /// </summary>
        public Other.InstructionType InstructionType { get { return oInstructionType; } set { oInstructionType = value; } }
        /// <summary>
        /// Returns the ID of the <b>InstructionType</b>.
        /// </summary>
        public string InstructionTypeID { get { return oInstructionType.ID; } }
        /// <summary>
        /// Returns the Name of the <b>InstructionType</b>.
        /// </summary>
        public string InstructionTypeName { get { return oInstructionType.Name; } }


        public IValueRule AssignedValueRule { get { return oAssignedValueRule; } set { oAssignedValueRule = value; } }


        public AssignedStates AssignedStatus { get { return oAssignedStatus; } set { oAssignedStatus = value; } }
        public bool Inherited { get { return bInherited; } set { bInherited = value; } }
        public CheckState Assigned { get { return oAssigned; } set { oAssigned = value; } }
        public object UserData { get { return oUserData; } set { oUserData = value; } }
        #endregion

        #region Public Methods
        public override string ToString()
        {
            return Name;
        }
        #endregion

        #region ICopyable Members
        /// <summary>
        /// Copies the identity, value, classification and status fields. InstructionType,
        /// AssignedValueRule and UserData are left unchanged on this instance.
        /// </summary>
        public void Copy(object SourceObject)
        {
            Instruction oObject = (Instruction)SourceObject;
            ID = oObject.ID;
            Name = oObject.Name;
            Order = oObject.Order;
            Value = oObject.Value;
            Clasification = oObject.Clasification;
            AssignedStatus = oObject.AssignedStatus;
            Inherited = oObject.Inherited;
            Assigned = oObject.Assigned;
        }

        #endregion

        #region IClonable Members
        public object Clone()
        {
            // The clone therefore has no InstructionType, AssignedValueRule or UserData of its
            // own.
            Instruction oNewClone = new Instruction();
            oNewClone.Copy(this);

            return oNewClone;
        }

        #endregion
    }
    #endregion

    #region INSTRUCTIONLIST
    /// <summary>
    /// Collection class that acts as a collection of <b>Instruction</b> objects.
    /// </summary>
    public class InstructionList : SortableCollectionBase
    {
        #region Constructors
        /// <summary>
        /// Creates a new instance of <b>InstructionList</b>.  
        /// </summary>
        public InstructionList()
        {
            SortObjectType = typeof(Instruction);
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Uses the same first-match, ordinal lookup as the other lists and returns -1 when no ID
        /// matches.
        /// </summary>
        private int GetIndex(string InstructionID)
        {
            int iValue = -1;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == InstructionID)
                {
                    iValue = i;
                    break;
                }
            }

            return iValue;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Count the number of instances of an <b>Instruction</b> in the list
        /// </summary>
        /// <param name="InstructionID">ID of <b>Instruction</b> to count</param>
        /// <returns><b>Integer</b> value - number of instances</returns>
        public int GetInstanceCount(string InstructionID)
        {
            // Duplicates count separately; an empty list gives 0.
            int iValue = 0;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == InstructionID)
                {
                    iValue++;
                }
            }

            return iValue;
        }
        /// <summary>
        /// Creates a list of <b>Instruction</b> objects, only copying one if the 
        /// same <b>Instruction</b> exists more than once in the list.
        /// </summary>
        /// <returns></returns>
        public InstructionList GetUniqueList()
        {
            // Returns the first instance for each ID in the original order, not clones.
            InstructionList oReturnList = new InstructionList();

            for (int i = 0; i < Count; i++)
            {
                if (!(oReturnList.Contains(this[i].ID)))
                {
                    oReturnList.Add(this[i]);
                }
            }

            return oReturnList;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns the <see cref="Instruction"/> instance at a given index in the collection.
        /// </summary>
        public Instruction this[int index]
        {
            get
            {
                return ((Instruction)(List[index]));
            }
            set
            {
                List[index] = value;
            }
        }
        /// <summary>
        /// Returns the <see cref="Instruction"/> instance with a given unique ID in the collection.
        /// </summary>
        public Instruction this[string InstructionID]
        {
            // An unknown ID gives index -1, which goes straight to the int indexer; this lookup
            // never returns null.
            get { return this[GetIndex(InstructionID)]; }
            // Replaces only the first entry with that ID.
            set { this[GetIndex(InstructionID)] = value; }
        }
        #endregion

        #region Collection Methods & Properties
        /// <summary>
        /// Add a new <see cref="Instruction"/> to this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Instruction"/> is stored.</returns>
        public int Add(Instruction value)
        {
            return (List.Add(value));
        }
        /// <summary>
        /// Add a new <see cref="Instruction"/> to this collection depending if it is able to be overwritten.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Instruction"/> is stored.</returns>
        public int Add(Instruction value, bool AddIfExisting)
        {
            // With AddIfExisting false, the entry is added only when its ID is absent, and -1 is
            // returned otherwise. value must be non-null.
            if (AddIfExisting)
                return (Add(value));
            else if (!Contains(value.ID))
                return (Add(value));
            else
                return (-1);
        }
        /// <summary>
        /// Remove a specifc <see cref="Instruction"/> from this collection.
        /// </summary>
        /// <param name="value"></param>
        public void Remove(Instruction value)
        {
            // Removes by instance; Instruction does not override Equals.
            List.Remove(value);
        }
        /// <summary>
        /// Inserts a new <see cref="Instruction"/> to this collection at a given index position.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="index"></param>
        public void Insert(int index, Instruction value)
        {
            List.Insert(index, value);
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Instruction"/> exists in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(Instruction value)
        {
            return (List.Contains(value));
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Instruction"/> exists in this collection.
        /// </summary>
        /// <param name="InstructionID"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(string InstructionID)
        {
            // True when an entry with this ID is found; both checks scan the list.
            if (GetIndex(InstructionID) >= 0 && this[InstructionID] != null)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Instruction"/> in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Instruction"/> is stored.</returns>
        public int IndexOf(Instruction value)
        {
            return (List.IndexOf(value));
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Instruction"/> in this collection.
        /// </summary>
        /// <param name="InstructionID"></param>
        /// <returns>The collection index at which the <see cref="Instruction"/> is stored.</returns>
        public int IndexOf(string InstructionID)
        {
            return (GetIndex(InstructionID));
        }
        /// <summary>
        /// Copies this collection into a specified array starting at the specified array index.
        /// </summary>
        /// <param name="array"></param>
        /// <param name="index"></param>
        public void CopyTo(Instruction[] array, int index)
        {
            List.CopyTo(array, index);
        }
        #endregion
    }
    #endregion

    #region INSTRUCTTOUOM
    public class InstructToUOM
    {
        private bool m_bAssigned;
        private int m_iUOMID;
        private int m_iMeasureType;
        private int m_iInstructID;
        private int m_iPrecisionUOM;
        private string m_sUOM;
        private float m_fPrecision;
        private RoundingDirection m_eRD;
        private UnitOfMeasure m_oUOM;

        #region Constructors
        public InstructToUOM(bool bAssigned, int iInstructID, int iUOMID, string sUOM,
            int iMeasureType, float fPrecision, int PrecisionUOM, RoundingDirection eRD)
        {
            m_bAssigned = bAssigned;
            m_iInstructID = iInstructID;
            m_iUOMID = iUOMID;
            m_sUOM = sUOM;
            m_iMeasureType = iMeasureType;
            m_fPrecision = fPrecision;
            m_iPrecisionUOM = PrecisionUOM;
            m_eRD = eRD;
        }
        public InstructToUOM(bool bAssigned, int iUOMID, string sUOM,
            int iMeasureType, float fPrecision, int iPrecisionUOM,
            RoundingDirection eRD)
        {
            m_bAssigned = bAssigned;
            // -1 marks that no instruction ID was supplied. InstructionID can be set later through
            // its property.
            m_iInstructID = -1;
            m_iUOMID = iUOMID;
            m_sUOM = sUOM;
            m_iMeasureType = iMeasureType;
            m_fPrecision = fPrecision;
            m_iPrecisionUOM = iPrecisionUOM;
            m_eRD = eRD;
        }
        #endregion

        #region Public Properties
        public bool Assigned { get { return m_bAssigned; } set { m_bAssigned = value; } }
        public int InstructionID { get { return m_iInstructID; } set { m_iInstructID = value; } }
        /// <summary>
        /// The unit of measure ID and display name are fixed at construction; only the other fields
        /// can change afterwards.
        /// </summary>
        public int UnitOfMeasureID { get { return m_iUOMID; } }
        public string UnitOfMeasureDisplayName { get { return m_sUOM; } }
        public int MeasureType { get { return m_iMeasureType; } set { m_iMeasureType = value; } }
        public float Precision { get { return m_fPrecision; } set { m_fPrecision = value; } }
        public int PrecisionUnitOfMeasure { get { return m_iPrecisionUOM; } set { m_iPrecisionUOM = value; } }
        public RoundingDirection RoundDirection { get { return m_eRD; } set { m_eRD = value; } }
        #endregion
    }
    #endregion

    #region PART
    /// <summary>
    /// Represents a <b>Part</b> object in Paradigm PLUS.
    /// </summary>
    public class Part : ICloneable, ICopyable
    {
        #region Class Data
        private string sID;
        private string sName;
        private string sDescription;
        private int iOrder;
        private string dValue;
        private string sUnitOfMeasure;
        private string sLeadTime;
        private InstructionList oAssignedInstructions;
        private IValueRule oAssignedValueRule;
        private IValueRule oAssignedIDValueRule;
        private AssignedStates oAssignedStatus;
        bool bInherited;
        CheckState oAssigned;
        object oUserData;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of <b>Part</b>.
        /// </summary>
        public Part()
        {
            oAssignedInstructions = new InstructionList();
        }
        /// <summary>
        /// Initializes a new instance of <b>Part</b> with the specified ID.
        /// </summary>
        /// <param name="sNewID"></param>
        public Part(string sNewID)
            : this()
        {
            sID = sNewID;
        }
        /// <summary>
        /// Initializes a new instance of <b>Part</b> with the specified ID and Name.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        public Part(string sNewID, string sNewName)
            : this(sNewID)
        {
            sName = sNewName;
        }
        /// <summary>
        /// Initializes a new instance of <b>Part</b> with the specified ID and Name and Value.
        /// </summary>
        /// <param name="sNewID"></param>
        /// <param name="sNewName"></param>
        /// <param name="dNewValue"></param>
        public Part(string sNewID, string sNewName, string dNewValue)
            : this(sNewID, sNewName)
        {
            dValue = dNewValue;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns or sets the ID of the <b>Part</b>.
        /// </summary>
        public string ID { get { return sID; } set { sID = value; } }
        /// <summary>
        /// Returns or sets the Name of the <b>Part</b>.
        /// </summary>
        public string Name { get { return sName; } set { sName = value; } }
        /// <summary>
        /// Returns or sets the Description of the <b>Part</b>.
        /// </summary>
        public string Description { get { return sDescription; } set { sDescription = value; } }
        /// <summary>
        /// Returns or sets the Order of the <b>Part</b>.
        /// </summary>
        public int Order { get { return iOrder; } set { iOrder = value; } }
        /// <summary>
        /// Returns or sets the Value of the <b>Part</b>.
        /// </summary>
        public string Value { get { return dValue; } set { dValue = value; } }
        /// <summary>
        /// Returns or sets the UnitOfMeasure of the <b>Part</b>.
        /// </summary>
        public string UnitOfMeasure { get { return sUnitOfMeasure; } set { sUnitOfMeasure = value; } }

        /// <summary>
        /// Returns or sets the leadtime of the <b>Part</b>.
        /// </summary>
        public string LeadTime { get { return sLeadTime; } set { sLeadTime = value; } }

        public InstructionList AssignedInstructions { get { return oAssignedInstructions; } set { oAssignedInstructions = value; } }


        public IValueRule AssignedValueRule { get { return oAssignedValueRule; } set { oAssignedValueRule = value; } }


        public IValueRule AssignedIDValueRule { get { return oAssignedIDValueRule; } set { oAssignedIDValueRule = value; } }


        public AssignedStates AssignedStatus { get { return oAssignedStatus; } set { oAssignedStatus = value; } }
        public bool Inherited { get { return bInherited; } set { bInherited = value; } }
        public CheckState Assigned { get { return oAssigned; } set { oAssigned = value; } }
        public object UserData { get { return oUserData; } set { oUserData = value; } }
        #endregion

        #region Public Methods
        public override string ToString()
        {
            return Name;
        }
        #endregion

        #region ICopyable Members
        /// <summary>
        /// Copies the scalar and status fields. AssignedInstructions, both value rules and UserData
        /// stay as they are on this instance.
        /// </summary>
        public void Copy(object SourceObject)
        {
            Part oObject = (Part)SourceObject;
            ID = oObject.ID;
            Name = oObject.Name;
            Description = oObject.Description;
            Order = oObject.Order;
            Value = oObject.Value;
            this.UnitOfMeasure = oObject.UnitOfMeasure;
            LeadTime = oObject.LeadTime;

            AssignedStatus = oObject.AssignedStatus;
            Inherited = oObject.Inherited;
            Assigned = oObject.Assigned;
        }

        #endregion

        #region IClonable Members
        public object Clone()
        {
            // The clone keeps the empty InstructionList created by the constructor; the source's
            // instructions are not copied.
            Part oNewClone = new Part();
            oNewClone.Copy(this);

            return oNewClone;
        }

        #endregion
    }
    #endregion

    #region PARTLIST
    /// <summary>
    /// Collection class that acts as a collection of <b>Part</b> objects.
    /// </summary>
    public class PartList : SortableCollectionBase
    {
        #region Constructors
        /// <summary>
        /// Creates a new instance of <b>PartList</b>.  
        /// </summary>
        public PartList()
        {
            SortObjectType = typeof(Part);
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Uses the same first-match, ordinal lookup as the other lists and returns -1 when no ID
        /// matches.
        /// </summary>
        private int GetIndex(string PartID)
        {
            int iValue = -1;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == PartID)
                {
                    iValue = i;
                    break;
                }
            }

            return iValue;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Count the number of instances of an <b>Part</b> in the list
        /// </summary>
        /// <param name="PartID">ID of <b>Part</b> to count</param>
        /// <returns><b>Integer</b> value - number of instances</returns>
        public int GetInstanceCount(string PartID)
        {
            // Duplicates count separately; an empty list gives 0.
            int iValue = 0;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == PartID)
                {
                    iValue++;
                }
            }

            return iValue;
        }
        /// <summary>
        /// Creates a list of <b>Part</b> objects, only copying one if the 
        /// same <b>Part</b> exists more than once in the list.
        /// </summary>
        /// <returns></returns>
        public PartList GetUniqueList()
        {
            // Returns the first instance for each ID in the original order, not clones.
            PartList oReturnList = new PartList();

            for (int i = 0; i < Count; i++)
            {
                if (!(oReturnList.Contains(this[i].ID)))
                {
                    oReturnList.Add(this[i]);
                }
            }

            return oReturnList;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Returns the <see cref="Part"/> instance at a given index in the collection.
        /// </summary>
        public Part this[int index]
        {
            get
            {
                return ((Part)(List[index]));
            }
            set
            {
                List[index] = value;
            }
        }
        /// <summary>
        /// Returns the <see cref="Part"/> instance with a given unique ID in the collection.
        /// </summary>
        public Part this[string PartID]
        {
            // An unknown ID gives index -1, which goes straight to the int indexer; this lookup
            // never returns null.
            get { return this[GetIndex(PartID)]; }
            // Replaces only the first entry with that ID.
            set { this[GetIndex(PartID)] = value; }
        }
        #endregion

        #region Collection Methods & Properties
        /// <summary>
        /// Add a new <see cref="Part"/> to this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Part"/> is stored.</returns>
        public int Add(Part value)
        {
            return (List.Add(value));
        }
        /// <summary>
        /// Add a new <see cref="Part"/> to this collection depending if it is able to be overwritten.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Part"/> is stored.</returns>
        public int Add(Part value, bool AddIfExisting)
        {
            // With AddIfExisting false, the entry is added only when its ID is absent, and -1 is
            // returned otherwise. value must be non-null.
            if (AddIfExisting)
                return (Add(value));
            else if (!Contains(value.ID))
                return (Add(value));
            else
                return (-1);
        }
        /// <summary>
        /// Remove a specifc <see cref="Part"/> from this collection.
        /// </summary>
        /// <param name="value"></param>
        public void Remove(Part value)
        {
            // Removes by instance; Part does not override Equals.
            List.Remove(value);
        }
        /// <summary>
        /// Inserts a new <see cref="Part"/> to this collection at a given index position.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="index"></param>
        public void Insert(int index, Part value)
        {
            List.Insert(index, value);
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Part"/> exists in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(Part value)
        {
            return (List.Contains(value));
        }
        /// <summary>
        /// Return <b>true</b> if a <see cref="Part"/> exists in this collection.
        /// </summary>
        /// <param name="PartID"></param>
        /// <returns>true if exists; false if not exists</returns>
        public bool Contains(string PartID)
        {
            // True when an entry with this ID is found; both checks scan the list.
            if (GetIndex(PartID) >= 0 && this[PartID] != null)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Part"/> in this collection.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>The collection index at which the <see cref="Part"/> is stored.</returns>
        public int IndexOf(Part value)
        {
            return (List.IndexOf(value));
        }
        /// <summary>
        /// Gets the index position of a specified <see cref="Part"/> in this collection.
        /// </summary>
        /// <param name="PartID"></param>
        /// <returns>The collection index at which the <see cref="Part"/> is stored.</returns>
        public int IndexOf(string PartID)
        {
            return (GetIndex(PartID));
        }
        /// <summary>
        /// Copies this collection into a specified array starting at the specified array index.
        /// </summary>
        /// <param name="array"></param>
        /// <param name="index"></param>
        public void CopyTo(Part[] array, int index)
        {
            List.CopyTo(array, index);
        }
        #endregion
    }
    #endregion
}
