using System.Collections.Generic;
namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// Holds info about a part allowed to be used for rework (from CountMove.aspx and ReworkOrder2.aspx)
    /// 1.7.8.47
    /// </summary>
    public class ReworkPartInfo
    {
        //This class is to hold info about a part allowed to be used for rework.
        public int           PartID { get; set; }
        /// <summary>
        /// PartSequenceID and AssemblyInstanceID link this rework part to its sequence and
        /// instance.
        /// </summary>
        public int           PartSequenceID { get; set; }
        public int           AssemblyInstanceID { get; set; }
        public bool          ReusePart { get; set; }
        public string        Code { get; set; }
        public int           SequenceNumber { get; set; }
        public string        Description { get; set; }
        public bool          SpecialOrder { get; set; }
        public string        PurchaseDescription { get; set; }

    }

    /// <summary>
    /// 1.7.8.46
    /// </summary>
    public class ReworkAssemblyParts
    {
        public int            AssemblyInstanceID { get; set; }
        /// <summary>
        /// Not created by default, so it is null until a caller assigns a list.
        /// </summary>
        public List<int> PartSequenceIDs { get; set; }
    }
}
