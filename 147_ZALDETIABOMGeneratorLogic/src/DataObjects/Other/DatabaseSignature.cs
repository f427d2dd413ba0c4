using System;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.Other
{
    /// <summary>
    /// A version of the database's signature file (the TableSignatures table of the master
    /// database): its version, the version it upgrades, whether it is final, and its tables.
    /// </summary>
    public class DatabaseSignature
    {
        public string ID { get; set; }
        public string Version { get; set; }
        public string SourceVersion { get; set; }
        public bool Finalized { get; set; }
        public TableSignatureList TableSignatures { get; set; }

        /// <summary>
        /// The version as a comparable number, for sorting the versions.
        /// </summary>
        public Version NumericalVersion { get { return new Version(Version); } }
    }

    /// <summary>
    /// Collection class that acts as a collection of <b>DatabaseSignature</b> objects.
    /// </summary>
    public class DatabaseSignatureList : SortableCollectionBase
    {
        public DatabaseSignatureList()
        {
            SortObjectType = typeof(DatabaseSignature);
        }

        public DatabaseSignature this[int index]
        {
            get { return (DatabaseSignature)List[index]; }
            set { List[index] = value; }
        }

        public int Add(DatabaseSignature value)
        {
            return List.Add(value);
        }
    }
}
