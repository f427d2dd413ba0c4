/*
 * Holds one BOM exception: its type or free-text CustomExceptionType, the test group and case, the
 * assembly, part and instruction names, and primary-key values.
 */
namespace ZALDETIA.CommonLibrary
{
    public class BOMException
    {
        public BOMExceptionType ExceptionType { get; set; }

        public int TestCaseID { get; set; }

        public string TestCaseName { get; set; }
        
        public string AssemblyName { get; set; }

        public string AssemblyPartName { get; set; }

        public string PartInstructionName { get; set; }

        public string PK1Value { get; set; }

        public string PK2Value { get; set; }

        public string SavedPKValue { get; set; }

        public string CustomExceptionType { get; set; }

        public string TestGroupID { get; set; }

        public string TestGroupName { get; set; }

        /// <summary>
        /// BOMExceptionList writes a dash instead of this count when it is zero or less.
        /// </summary>
        public int AssemblyCount { get; set; }

        public string AssemblyPath { get; set; }
    }
}
