using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace WeltaRia
{
    /// <summary>
    /// Scheduling details for one part within an assembly sequence. Only PartSeq, AccountCode and
    /// WarehouseLocation are set to non-null by the constructor. The other references stay null
    /// until assigned.
    /// </summary>
    public class PartData
    {
        #region Properties

        /// <summary>
        /// 	<para>Description:  Paradigm part sequence.</para>
        /// </summary>
        public List<int> PartSeq { get; set; }

        /// <summary>
        /// 	<para>Description:  Manufactured type (Assembly or Sub Assembly)</para>
        /// </summary>
        public int ManufacturedType { get; set; }

        /// <summary>
        /// 	<para>Description:  Part Number</para>
        /// </summary>
        public string PartID { get; set; }

        /// <summary>
        /// 	<para>Description:  Special order.</para>
        /// </summary>
        public bool SpecialOrder { get; set; }

        /// <summary>
        /// 	<para>Description:  Work centre.</para>
        /// </summary>
        public Workstation WorkStation { get; set; }

        /// <summary>
        /// 	<para>Description:  Machine group.</para>
        /// </summary>
        public MachineGroup MachineGroup { get; set; }

        /// <summary>
        /// 	<para>Description:  Material account code.</para>
        /// </summary>
        public string AccountCode { get; set; }

        /// <summary>
        /// 	<para>Description:  Warehouse location.</para>
        /// </summary>
        public string WarehouseLocation { get; set; }

        /// <summary>
        /// 	<para>Description:  Assembly BOM Information.</para>
        /// </summary>
        public MultilevelBomPart BOMPartData { get; set; }
        
        /// <summary>
        /// 	<para>Description:  Part Replacement Flag.</para>
        /// </summary>
        public bool IsReplacement { get; set; }

        /// <summary>
        /// 	<para>Description:  Set the Assembly Start Date to be the same as the Assembly Seq Start Date.</para>
        /// </summary>
        public DateTime AssemblyStartDate { get; set; }

        /// <summary>
        /// 	<para>Description:  Assembly Qty.</para>
        /// </summary>
        public Double Quantity { get; set; }
        #endregion Properties

        #region Constructors

        /// <summary>
        /// 	<para>Constructor</para>
        /// </summary>
        public PartData()
        {
            PartSeq = new List<int>();
            AccountCode = string.Empty;
            WarehouseLocation = string.Empty;
        }

        #endregion Constructors
    }
}
