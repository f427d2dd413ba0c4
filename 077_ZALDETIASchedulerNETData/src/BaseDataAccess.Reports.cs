// BaseDataAccess's look-up of stored sub-reports (used by 175's ReportingShared, which loads the sub-reports a
// scheduler report names). The caller hands in the name condition (" Name = 'A' OR Name = 'B'", its quotes
// doubled); the table and columns are those of GetReports.
using System;
using System.Collections;
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The stored sub-reports (SchedulerActiveReports) that meet the caller's name condition.</summary>
        public ArrayList GetAllScheduleActiveSubReports(string nameCondition)
        {
            ArrayList reports = new ArrayList();
            using (SqlConnection conn = new SqlConnection(SchedulerConfiguration.FENMEROConnectionString))
            using (SqlCommand cmd = new SqlCommand("SELECT ID, Name, Definition, RecordSetPattern FROM dbo.SchedulerActiveReports WHERE SubReport = 1 AND (" + nameCondition + ")", conn))
            {
                conn.Open();
                using (SqlDataReader reader = cmd.ExecuteReader())
                    while (reader.Read())
                        reports.Add(new SchedulerActiveReport
                        {
                            ID = Convert.ToString(reader["ID"]), Name = Convert.ToString(reader["Name"]),
                            Definition = Convert.ToString(reader["Definition"]), RecordSetPattern = Convert.ToString(reader["RecordSetPattern"]),
                            SubReport = true
                        });
            }
            return reports;
        }
    }
}
