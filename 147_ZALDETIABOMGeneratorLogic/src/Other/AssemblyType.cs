namespace ZALDETIA.BOMGenerator.Logic.Other
{
    /// <summary>
    /// An assembly type of the assembly type table: its name and the index of the enumeration
    /// value that the PK scripts know it by.
    /// </summary>
    public class AssemblyType
    {
        public AssemblyType()
        {
        }

        public AssemblyType(string NewID, string NewName, short NewEnumIndex)
        {
            ID = NewID;
            Name = NewName;
            EnumIndex = NewEnumIndex;
        }

        public string ID { get; set; }
        public string Name { get; set; }
        public short EnumIndex { get; set; }
    }

    /// <summary>
    /// Collection class that acts as a collection of <b>AssemblyType</b> objects.
    /// </summary>
    public class AssemblyTypeList : SortableCollectionBase
    {
        public AssemblyTypeList()
        {
            SortObjectType = typeof(AssemblyType);
        }

        public AssemblyType this[int index]
        {
            get { return (AssemblyType)List[index]; }
            set { List[index] = value; }
        }

        public bool Contains(string AssemblyTypeID)
        {
            foreach (AssemblyType oAssemblyType in List)
            {
                if (oAssemblyType.ID == AssemblyTypeID)
                    return true;
            }
            return false;
        }

        public int Add(AssemblyType value)
        {
            return List.Add(value);
        }
    }
}
