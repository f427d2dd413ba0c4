namespace ZALDETIA.BOMGenerator.Logic.BaseObjects
{
    /// <summary>
    /// A routing code of the BOM_RoutingCodes table, with its assignment state to the selected
    /// base units and assemblies.
    /// </summary>
    public class RoutingCode
    {
        public string ID { get; set; }
        public string Code { get; set; }
        public int Order { get; set; }
        public AssignedStates AssignedStatus { get; set; }
        public bool Inherited { get; set; }

        /// <summary>
        /// The code is the routing code's name.
        /// </summary>
        public string Name { get { return Code; } }
    }

    /// <summary>
    /// Collection class that acts as a collection of <b>RoutingCode</b> objects.
    /// </summary>
    public class RoutingCodeList : SortableCollectionBase
    {
        public RoutingCodeList()
        {
            SortObjectType = typeof(RoutingCode);
        }

        private int GetIndex(string RoutingCodeID)
        {
            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == RoutingCodeID)
                    return i;
            }
            return -1;
        }

        public int GetInstanceCount(string RoutingCodeID)
        {
            int iValue = 0;
            for (int i = 0; i < Count; i++)
            {
                if (this[i].ID == RoutingCodeID)
                    iValue++;
            }
            return iValue;
        }

        public RoutingCodeList GetUniqueList()
        {
            RoutingCodeList oReturnList = new RoutingCodeList();
            for (int i = 0; i < Count; i++)
            {
                if (oReturnList.GetIndex(this[i].ID) < 0)
                    oReturnList.Add(this[i]);
            }
            return oReturnList;
        }

        public RoutingCode this[int index]
        {
            get { return (RoutingCode)List[index]; }
            set { List[index] = value; }
        }

        public bool Contains(string RoutingCodeID)
        {
            return GetIndex(RoutingCodeID) >= 0;
        }

        public int Add(RoutingCode value)
        {
            return List.Add(value);
        }
    }
}
