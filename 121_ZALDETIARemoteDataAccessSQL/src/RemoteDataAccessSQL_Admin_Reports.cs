/*
 * Reads report definitions for the admin side. Two public methods pass a stored-procedure name to
 * one shared reader that turns each row into an ActiveReport. That reader normalises null options
 * and a missing layout type, and for browser-layout reports it adds optional script references.
 * Sub-report listing and single-report lookup instead hand the retry-provided connection to static
 * helpers.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        public override CommonLibrary.ActiveReportList GetAllPKTestActiveReports()
        {
            return this.GetAllActiveReportsByStoredProcedure("GetAllPKTestActiveReports");
        }

        public override CommonLibrary.ActiveReportList GetAllUnitTestActiveReports()
        {
            return this.GetAllActiveReportsByStoredProcedure("GetAllUnitTestActiveReports");
        }

        private CommonLibrary.ActiveReportList GetAllActiveReportsByStoredProcedure(string StoredProcedure)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var reports = new CommonLibrary.ActiveReportList();

                using (var cmd = new SqlCommand(StoredProcedure, conn))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;

                    using (SqlDataReader sqlReader = cmd.ExecuteReader())
                    {
                        while (sqlReader.Read())
                        {
                            var oReport = new CommonLibrary.ActiveReport();

                            // Convert.ToString turns a DBNull column into an empty string, so
                            // these text fields are not null. Convert.ToBoolean on a DBNull
                            // SubReport column throws InvalidCastException instead.
                            oReport.ID = Convert.ToString(sqlReader["ReportID"]);
                            oReport.Name = Convert.ToString(sqlReader["Name"]);
                            oReport.Description = Convert.ToString(sqlReader["Description"]);
                            oReport.Definition = Convert.ToString(sqlReader["XMLDefinition"]);
                            oReport.RecordSetPattern = Convert.ToString(sqlReader["RecordSetPattern"]);
                            oReport.SubReport = Convert.ToBoolean(sqlReader["SubReport"]);

                            // Options are stored trimmed and only when non-blank; a null or
                            // whitespace-only column leaves ReportOptionsXml at its default.
                            if (sqlReader["ReportOptionsXML"] != System.DBNull.Value && sqlReader["ReportOptionsXML"].ToString().Trim().Length > 0)
                            {
                                oReport.ReportOptionsXml = sqlReader["ReportOptionsXML"].ToString().Trim();
                            }

                            var layoutType = sqlReader["LayoutType"];
                            // A null LayoutType falls back to UI. Otherwise the stored integer is
                            // cast directly, so a number outside the enum is kept as an unnamed
                            // enum value rather than rejected.
                            oReport.LayoutType = (ActiveReportLayoutType)((layoutType == System.DBNull.Value) ? (int)ActiveReportLayoutType.UI : Convert.ToInt32(layoutType));
                            if (oReport.LayoutType == ActiveReportLayoutType.WebBrowser)
                            {
                                // Any exception while reading the script columns is caught here,
                                // so the report is still added with whatever references were
                                // collected before it.
                                try
                                {
                                    // Only WebBrowser reports get a list; for other layouts
                                    // ScriptReferences keeps its default. The standard reference,
                                    // when present, is added before the custom one, so the list
                                    // holds zero, one or two entries in that order.
                                    oReport.ScriptReferences = new System.Collections.Generic.List<ZALDETIA.CommonLibrary.ScriptReference>();
                                    if (sqlReader["ScriptReference_Standard"] != System.DBNull.Value)
                                    {
                                        oReport.ScriptReferences.Add(new ZALDETIA.CommonLibrary.ScriptReference()
                                        {
                                            FileName = sqlReader["ScriptReference_Standard"].ToString(),
                                            ScriptReferenceType = CommonLibrary.ScriptReferenceType.Standard
                                        });
                                    }
                                    if (sqlReader["ScriptReference_Custom"] != System.DBNull.Value)
                                    {
                                        oReport.ScriptReferences.Add(new ZALDETIA.CommonLibrary.ScriptReference()
                                        {
                                            FileName = sqlReader["ScriptReference_Custom"].ToString(),
                                            ScriptReferenceType = CommonLibrary.ScriptReferenceType.Custom
                                        });
                                    }
                                }
                                catch { }
                            }

                            reports.Add(oReport);
                        }
                    }
                }
                // An empty result set yields an empty list rather than null.
                return reports;
            }
            );
        }

        public override CommonLibrary.ActiveReportList GetAllSubReports()
        {
            // The static helper does the reading on the connection supplied by each retry attempt;
            // no parameters are added here.
            return m_oRetry.ExecuteWithRetry(conn =>
                RemoteDataAccessSQLStatic.GetAllSubReports(conn)
            );

        }

        public override CommonLibrary.ActiveReport GetReport(Guid reportID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                RemoteDataAccessSQLStatic.GetReportByID(reportID, conn)
            );

        }
    }
}
