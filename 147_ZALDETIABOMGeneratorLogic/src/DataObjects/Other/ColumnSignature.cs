namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    /// <summary>
    /// One column of a table signature: its name, position, nullability and SQL data type.
    /// </summary>
    public class ColumnSignature
    {
        public string ColumnName { get; set; }
        public short OrdinalPosition { get; set; }
        public bool IsNullable { get; set; }
        public string DataType { get; set; }
    }

    /// <summary>
    /// The columns of a table signature, found by index or by column name.
    /// </summary>
    public class ColumnSignatureList : SortableCollectionBase
    {
        public ColumnSignatureList()
        {
            SortObjectType = typeof(ColumnSignature);
        }

        public ColumnSignature this[int index]
        {
            get { return (ColumnSignature)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>
        /// An unknown name gives null.
        /// </summary>
        public ColumnSignature this[string ColumnName]
        {
            get
            {
                foreach (ColumnSignature oColumn in List)
                {
                    if (oColumn.ColumnName == ColumnName)
                        return oColumn;
                }
                return null;
            }
        }

        public bool Contains(string ColumnName)
        {
            return this[ColumnName] != null;
        }

        public int Add(ColumnSignature value)
        {
            return List.Add(value);
        }
    }
}
