// ABTestDefinition: 106 and 121 read and write it in the ABTestDefinitions table; 005's ABTestEvaluator picks a
// test by its code and action.
using System;
using System.Data;

namespace ZALDETIA.CommonLibrary.ABTesting
{
    public class ABTestDefinition
    {
        public string Code { get; set; } = string.Empty;
        public ABTestCodeStatus Status { get; set; }
        public string ActionCode { get; set; } = string.Empty;
        public DateTime StartDate { get; set; }
        public DateTime? EndDate { get; set; }
        public string TestDefinition { get; set; } = string.Empty;
        public DateTime? LastSync { get; set; }

        /// <summary>
        /// Reads the rows of a query of TestCode, Status, ActionCode, StartDate, EndDate, TestDefinition, LastUpdated.
        /// </summary>
        public static ABTestDefinitionCollection FillABTestDefinitions(IDataReader reader)
        {
            ABTestDefinitionCollection tests = new ABTestDefinitionCollection();
            while (reader.Read())
            {
                ABTestDefinition test = new ABTestDefinition();
                test.Code = Convert.ToString(reader["TestCode"]);
                test.Status = (ABTestCodeStatus)Convert.ToInt32(reader["Status"]);
                test.ActionCode = reader["ActionCode"] == DBNull.Value ? string.Empty : Convert.ToString(reader["ActionCode"]);
                test.StartDate = Convert.ToDateTime(reader["StartDate"]);
                test.EndDate = reader["EndDate"] == DBNull.Value ? (DateTime?)null : Convert.ToDateTime(reader["EndDate"]);
                test.TestDefinition = reader["TestDefinition"] == DBNull.Value ? string.Empty : Convert.ToString(reader["TestDefinition"]);
                test.LastSync = reader["LastUpdated"] == DBNull.Value ? (DateTime?)null : Convert.ToDateTime(reader["LastUpdated"]);
                tests.Add(test);
            }
            return tests;
        }
    }
}
