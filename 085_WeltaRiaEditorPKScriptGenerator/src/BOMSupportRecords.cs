/*
 * Gathers the lookup lists BOMRule uses to resolve target, function and lookup table IDs. The
 * connection-string constructor loads all nine lists from the database one after another. The
 * parameterless constructor leaves every list null, and BOMRule then skips its own lookups and
 * reports no missing records.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMSupportRecords
    {
        public BOMBaseUnitList BaseUnits = null;
        public BOMAssemblyList Assemblies = null;
        public BOMInstructionList Instructions = null;
        public BOMPartList Parts = null;
        public BOMRoutingCodeList RCodes = null;
        public CustomFunctionList CustomConditions = null;
        public CustomFunctionList CustomValues = null;
        public BOMVirtualFunctionList VirutalFunctions = null;
        public BOMLookupTableList LookupTables = null;

        public BOMSupportRecords()
        {
            BaseUnits = null;
            Assemblies = null;
            Instructions = null;
            Parts = null;
            RCodes = null;
            VirutalFunctions = null;
            CustomConditions = null;
            CustomValues = null;
            LookupTables = null;
        }

        /// <summary>
        /// Each list opens and closes its own connection. An exception from any load propagates out
        /// of the constructor, so no partly filled object is returned.
        /// </summary>
        public BOMSupportRecords(String sPPlusConn)
        {
            BaseUnits = new BOMBaseUnitList();
            BaseUnits.LoadFromDB(sPPlusConn);
            Assemblies = new BOMAssemblyList();
            Assemblies.LoadFromDB(sPPlusConn);
            Instructions = new BOMInstructionList();
            Instructions.LoadFromDB(sPPlusConn);
            Parts = new BOMPartList();
            Parts.LoadFromDB(sPPlusConn);
            RCodes = new BOMRoutingCodeList();
            RCodes.LoadFromDB(sPPlusConn);
            VirutalFunctions = new BOMVirtualFunctionList();
            VirutalFunctions.LoadFromDB(sPPlusConn);
            // Conditions and values share one list type and are told apart by the function type
            // passed to LoadFromDB. Conditions go to the SimpleRule base, and values go to each
            // rule's CustomValueFunction.
            CustomConditions = new CustomFunctionList();
            CustomConditions.LoadFromDB(sPPlusConn, CustomFunctionTypes.BOMCondition, 0);
            CustomValues = new CustomFunctionList();
            CustomValues.LoadFromDB(sPPlusConn, CustomFunctionTypes.BOMValue, 0);
            LookupTables = new BOMLookupTableList();
            LookupTables.LoadFromDB(sPPlusConn, false);
        }
    }
}
