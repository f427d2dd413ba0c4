using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Gives the hook the line before parsing; the hook returns the parsed attributes in
    /// Attributes.
    /// </summary>
    public class ProcessingPKTestCaseGroupingSettings : BaseProgrammingPointParams
    {
        /// <summary>
        /// LineItemMaster has a private setter, so the line is fixed once built; only Attributes is
        /// meant to change.
        /// </summary>
        public ProcessingPKTestCaseGroupingSettings(clsApplicationObject appObject, clsLineItemMaster lineItemMaster) : base(appObject)
        {
            LineItemMaster = lineItemMaster;
        }
        /// <summary>
        /// The line item master before parsing
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; private set; }

        /// <summary>
        /// The attributes after parsing
        /// </summary>
        public PKTestAttributeList Attributes { get; set; }
    }
}
