// The IConfigurator members that this part's NonConfiguredParts, older than 176's interface, lacks: the window
// configurator's calls, which the other line configurators (021, 138) don't implement either.
using System;
using WeltaRia;

namespace ZALDETIA.NonConfiguredParts
{
    public partial class NonConfiguredParts
    {
        /// <summary>
        /// Every member in this part throws NotImplementedException at once. None of them returns a
        /// value or assigns its ref or out arguments, so a caller gets the exception rather than a
        /// false result.
        /// </summary>
        public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results) { throw new NotImplementedException(); }
        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable) { throw new NotImplementedException(); }
        public bool GetWindowsetsForPKTesting(ref string windowsets) { throw new NotImplementedException(); }
        public bool GetAttributeListForPKTesting(ref string attributes) { throw new NotImplementedException(); }
        public bool NewLineItemMasterFromWindowSetID(ref string sParams) { throw new NotImplementedException(); }
        /// <summary>
        /// This member returns a string but throws as well, so a caller never gets a null or empty
        /// string to test.
        /// </summary>
        public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView) { throw new NotImplementedException(); }
        public bool NewLineItemMasterFromStockUnit(ref string lom) { throw new NotImplementedException(); }
        /// <summary>
        /// HashCodes and OverridePriceModsPerLine are out parameters. Because the body throws
        /// first, a call leaves the caller's variables unassigned.
        /// </summary>
        public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine) { throw new NotImplementedException(); }
        public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes) { throw new NotImplementedException(); }
        public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes) { throw new NotImplementedException(); }
        public bool LoadNewLineItemMasterFromUnitConfig(ref string sLIM) { throw new NotImplementedException(); }
        public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized) { throw new NotImplementedException(); }
        /// <summary>
        /// There is no PKTestingReconstructConfigurationOutput to hand back, so the exception is
        /// the only outcome of a call.
        /// </summary>
        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized) { throw new NotImplementedException(); }
        /// <summary>
        /// This member takes only an int and returns bool, yet it throws like the rest.
        /// </summary>
        public bool NewWindowGroupFromWSIDAndLayout(int WSID) { throw new NotImplementedException(); }
    }
}
