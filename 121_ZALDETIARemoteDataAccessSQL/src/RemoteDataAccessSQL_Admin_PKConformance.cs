/*
 * Loads PK conformance rules through a stored procedure, filtered by an active-only flag and a
 * rule context. It attaches to each rule the parameters read by a second stored procedure keyed on
 * that rule's ID. Both reads go through the retry helper. The parameter read is a separate retry
 * call made once per rule while the rule reader is still open, so N rules cost N+1 procedure
 * calls.
 */
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        public override CommonLibrary.PKConformanceRules.PKConformanceRuleList GetPKConformanceRules(bool activeOnly, CommonLibrary.PKConformanceRules.AvailableRuleContexts context)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var pkConformanceRules = new CommonLibrary.PKConformanceRules.PKConformanceRuleList();

                using (var cmd = new SqlCommand("dbo.GetPKConformanceRules", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ActiveOnly", activeOnly);
                    // One context flag is sent for each of the three listed contexts. For example,
                    // PKTest sends @ActiveOnly plus @ForPKTests = true, while any other context
                    // value sends @ActiveOnly alone.
                    switch (context)
                    {
                        case CommonLibrary.PKConformanceRules.AvailableRuleContexts.PKDatabase:
                            cmd.Parameters.AddWithValue("@ForPKDatabase", true);
                            break;
                        case CommonLibrary.PKConformanceRules.AvailableRuleContexts.PKTest:
                            cmd.Parameters.AddWithValue("@ForPKTests", true);
                            break;
                        case CommonLibrary.PKConformanceRules.AvailableRuleContexts.UnitTest:
                            cmd.Parameters.AddWithValue("@ForUnitTests", true);
                            break;
                    }

                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            var pkConformanceRule = new CommonLibrary.PKConformanceRules.PKConformanceRule();
                            // The rule must be filled before the parameter lookup because the ID
                            // read from this row is the key for that lookup.
                            pkConformanceRule.FillFromDataReader(rdr);
                            // ID is nullable; if the row leaves it null, .Value throws
                            // InvalidOperationException before any parameters are read.
                            pkConformanceRule.Parameters = this.GetPKConformanceRuleParameters(pkConformanceRule.ID.Value);
                            pkConformanceRules.Add(pkConformanceRule);
                        }
                    }
                }
                return pkConformanceRules;
            }
            );
        }


        /// <summary>
        /// Get the Parameters (and their values) for the PKConformanceRule that is specified
        /// </summary>
        /// <param name="PKConformanceRuleID">PKConformance ID associated with the parameters and values being returned</param>
        private CommonLibrary.PKConformanceRules.PKConformanceRuleParameterList GetPKConformanceRuleParameters(int PKConformanceRuleID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // A rule ID with no parameter rows yields an empty list, not null.
                var pkConformanceRuleParameters = new CommonLibrary.PKConformanceRules.PKConformanceRuleParameterList();

                using (var cmd = new SqlCommand("GetPKConformanceRuleParametersForRule", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@PKConformanceRuleID", PKConformanceRuleID);

                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            var pkConformanceRuleParameter = new CommonLibrary.PKConformanceRules.PKConformanceRuleParameter();
                            pkConformanceRuleParameter.FillFromDataReader(rdr);
                            pkConformanceRuleParameters.Add(pkConformanceRuleParameter);
                        }
                    }
                }
                return pkConformanceRuleParameters;
            }
            );
        }
    }
}
