using System.Collections.Generic;
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// This class is used for Auto BOM Tester integration
    /// </summary>
    public class BomCustomCompare
    {
        /// <summary>
        /// The file path to the CSV File of Test Results.  Set before calling the ShowCompareResults programming point
        /// </summary>
        public string CSVFilePath { get; set; }

        /// <summary>
        /// The list view of test results.  Set before calling the ShowCompareResults programming point
        /// </summary>
        public ListView lvwTestResults { get; set; }

        /// <summary>
        /// Filter List for MatchScenario_Lookup to verify if the BOM+PK exceptions are acceptable
        /// </summary>
        public IReadOnlyDictionary<string, string> PKTestBedBomExceptionTypes { get; set; }

        /// <summary>
        /// If true, additionally process results to compare 2 versions of Paradigm PK to support
        /// version to version comparison
        /// </summary>
        public bool Compare2PKVersions { get; set; }
    }
}
