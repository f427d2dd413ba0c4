/*
 * Builds CSV report lines for test results, one row class per report type. CSVReportRowBase owns
 * four shared columns and a list of type-specific header names that each subclass fills in its
 * constructor. WriteHeaderCSV joins the shared names and then the specific names with commas.
 * WriteCSVString walks the same lists in the same order, maps each name to a property through a
 * switch and passes the value through ResultData.CSVSafeString. Because both methods iterate the
 * lists, the order of the Add calls sets column order and keeps header and data cells aligned.
 */
using System;
using System.Text;
using System.Linq;
using System.Collections.Generic;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Subclasses get the shared columns from this class's constructor, which runs before theirs,
    /// so base headers come first in every row.
    /// </summary>
    public class CSVReportRowBase
    {
        /// <summary>
        /// Both lists start null and are created on first read through their properties.
        /// </summary>
        private List<string> m_alHeaderRowColumns = null;
        private List<string> m_alSpecificHeaderRowColumns = null;
        
        public List<string> SpecificHeaderRowColumns
        {
            // A null list, including one assigned through the setter, is replaced by a new empty
            // list on the next read, so this getter never returns null.
            get { if (m_alSpecificHeaderRowColumns == null) { m_alSpecificHeaderRowColumns = new List<string>(); } return m_alSpecificHeaderRowColumns; }
            set { m_alSpecificHeaderRowColumns = value; }
        }

        public List<string> BaseHeaderRowColumns
        {
            get { if (m_alHeaderRowColumns == null) { m_alHeaderRowColumns = new List<string>(); } return m_alHeaderRowColumns; }
            set { m_alHeaderRowColumns = value; }
        }

        public int GroupID { get; set; }
        public string GroupName { get; set; }
        public int TestID { get; set; }
        public string TestName { get; set; }

        /// <summary>
        /// Adds only the four shared header names; GroupName and TestName stay null until set.
        /// </summary>
        public CSVReportRowBase()
        {
            CreateHeaderColumns();
        }

        /// <summary>
        /// Subclass constructors do not chain to this one; they call the parameterless base
        /// constructor implicitly and set these four properties themselves.
        /// </summary>
        public CSVReportRowBase(int groupID, string groupName, int testID, string testName)
        {
            this.GroupID = groupID;
            this.GroupName = groupName;
            this.TestID = testID;
            this.TestName = testName;

            CreateHeaderColumns();
        }

        /// <summary>
        /// Private, so the base constructor runs this method, and each subclass's same-named
        /// private method runs separately afterwards instead of overriding it.
        /// </summary>
        private void CreateHeaderColumns()
        {
            this.BaseHeaderRowColumns.Add("Group ID");
            this.BaseHeaderRowColumns.Add("Group Name");
            this.BaseHeaderRowColumns.Add("Test ID");
            this.BaseHeaderRowColumns.Add("Test Name");
        }

        /// <summary>
        /// For CSVReportRowFatalErrors this yields "Group ID,Group Name,Test ID,Test Name,Error
        /// Level,Message".
        /// </summary>
        public string WriteHeaderCSV()
        {
            StringBuilder sbRow = new StringBuilder(1000);

            foreach (string sHeaderName in this.BaseHeaderRowColumns)
            {
                // A comma is written only once the builder holds text, so the first name has no
                // leading separator.
                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sHeaderName);
            }

            // The specific names continue in the same builder, so the comma rule spans both lists.
            foreach (string sHeaderName in this.SpecificHeaderRowColumns)
            {
                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sHeaderName);
            }
            
            return sbRow.ToString();
        }

        /// <summary>
        /// Subclasses call this first and then append their own cells, so the shared cells lead
        /// every data row in header order.
        /// </summary>
        public virtual string WriteCSVString()
        {
            StringBuilder sbRow = new StringBuilder(1000);

            string sStringToWrite = "";

            foreach (string sHeaderName in this.BaseHeaderRowColumns)
            {
                // Reset for each column, so a header name without a matching case writes an empty
                // cell instead of the previous value.
                sStringToWrite = "";

                // Case labels must equal the strings added in CreateHeaderColumns exactly; a
                // renamed header falls through to an empty cell.
                switch (sHeaderName)
                {
                    case "Group ID":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.GroupID.ToString());
                            break;
                        }
                    case "Group Name":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.GroupName);
                            break;
                        }
                    case "Test ID":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.TestID.ToString());
                            break;
                        }
                    case "Test Name":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.TestName);
                            break;
                        }
                }


                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sStringToWrite);
            }

            return sbRow.ToString();
        }
    }

    /// <summary>
    /// Object class for tests of group PricingModifiers
    /// </summary>
    public class CSVReportRowPricing : CSVReportRowBase
    {
        public string PriceModNameSavedPK { get; set; }
        public string PriceModNamePK1 { get; set; }

        public string PriceModValueSavedPK { get; set; }
        public string PriceModValuePK1 { get; set; }

        /// <summary>
        /// Match flags are held as text, not bool, and are written as given.
        /// </summary>
        public string PriceModValuesMatch { get; set; }
        public string PriceModValuesMatchPK1PK2 { get; set; }

        public string PriceModNamePK2 { get; set; }
        public string PriceModValuePK2 { get; set; }

        public string ErrorMessage { get; set; }

        /// <summary>
        /// The implicit base() call adds the four shared headers first, then this adds nine more,
        /// giving 13 columns.
        /// </summary>
        public CSVReportRowPricing()
        {
            CreateHeaderColumns();
        }
        
        /// <summary>
        /// Sets the shared fields itself because it chains to the parameterless base constructor,
        /// not the four-argument one.
        /// </summary>
        public CSVReportRowPricing(int groupID, string groupName, int testID, string testName)
        {
            this.GroupID = groupID;
            this.GroupName = groupName;
            this.TestID = testID;
            this.TestName = testName;

            CreateHeaderColumns();
        }
        
        /// <summary>
        /// The Add order here, not the order of cases in WriteCSVString, decides column order;
        /// Message is last even though its case comes before the PK 2 cases.
        /// </summary>
        private void CreateHeaderColumns()
        {
            SpecificHeaderRowColumns.Add("Saved Price Mod Name");
            SpecificHeaderRowColumns.Add("Saved Price Mod Value");
            SpecificHeaderRowColumns.Add("PK 1 Price Mod Name");
            SpecificHeaderRowColumns.Add("PK 1 Price Mod Value");
            SpecificHeaderRowColumns.Add("Saved to PK1 Price Mods Match");
            SpecificHeaderRowColumns.Add("PK 2 Price Mod Name");
            SpecificHeaderRowColumns.Add("PK 2 Price Mod Value");
            SpecificHeaderRowColumns.Add("PK1 to Pk2 Price Mods Match");
            SpecificHeaderRowColumns.Add("Message");
        }

        /// <summary>
        /// Appends the base cells, then walks SpecificHeaderRowColumns in order so each cell lands
        /// under its header.
        /// </summary>
        public override string WriteCSVString()
        {
            StringBuilder sbRow = new StringBuilder(1000);
            string sStringToWrite = "";

            // The base text goes in first, so the comma check below separates it from the first
            // specific cell.
            sbRow.Append(base.WriteCSVString());

            foreach (string sHeaderName in SpecificHeaderRowColumns)
            {
                sStringToWrite = "";

                switch (sHeaderName)
                {
                    case "Saved Price Mod Name":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModNameSavedPK);
                            break;
                        }
                    case "Saved Price Mod Value":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModValueSavedPK);
                            break;
                        }
                    case "PK 1 Price Mod Name":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModNamePK1);
                            break;
                        }
                    case "PK 1 Price Mod Value":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModValuePK1);
                            break;
                        }
                    case "Saved to PK1 Price Mods Match":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModValuesMatch);
                            break;
                        }
                    case "Message":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.ErrorMessage);
                            break;
                        }
                    case "PK 2 Price Mod Name":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModNamePK2);
                            break;
                        }
                    case "PK 2 Price Mod Value":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModValuePK2);
                            break;
                        }
                    // The "Pk2" spelling here must match the Add call exactly for this column to
                    // be filled.
                    case "PK1 to Pk2 Price Mods Match":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.PriceModValuesMatchPK1PK2);
                            break;
                        }

                }

                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sStringToWrite);
            }

            return sbRow.ToString();
        }
    }

    /// <summary>
    /// Adds two columns, Error Level and Message, after the shared four.
    /// </summary>
    public class CSVReportRowFatalErrors : CSVReportRowBase
    {
        public string ErrorLevel { get; set; }
        public string ErrorMessage { get; set; }

        public CSVReportRowFatalErrors()
        {
            CreateHeaderColumns();
        }

        /// <summary>
        /// As in the pricing row, the four shared values are set here because only the
        /// parameterless base constructor runs.
        /// </summary>
        public CSVReportRowFatalErrors(int groupID, string groupName, int testID, string testName)
        {
            this.GroupID = groupID;
            this.GroupName = groupName;
            this.TestID = testID;
            this.TestName = testName;
            
            CreateHeaderColumns();
        }

        private void CreateHeaderColumns()
        {
            SpecificHeaderRowColumns.Add("Error Level");
            SpecificHeaderRowColumns.Add("Message");
        }

        /// <summary>
        /// Follows the same pattern as the pricing row: base cells first, then Error Level and
        /// Message in header order.
        /// </summary>
        public override string WriteCSVString()
        {
            StringBuilder sbRow = new StringBuilder(1000);
            string sStringToWrite = "";

            sbRow.Append(base.WriteCSVString());

            foreach (string sHeaderName in SpecificHeaderRowColumns)
            {
                sStringToWrite = "";

                switch (sHeaderName)
                {
                    case "Error Level":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.ErrorLevel);
                            break;
                        }
                    case "Message":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.ErrorMessage);
                            break;
                        }
                }

                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sStringToWrite);
            }

            return sbRow.ToString();
        }
    }

    /// <summary>
    /// Adds five columns after the shared four; ErrorCount is a string, so counts arrive already
    /// formatted as text.
    /// </summary>
    public class CSVReportRowConformanceRule : CSVReportRowBase
    {
        public string RuleType { get; set; }
        public string RuleParameters { get; set; }
        public string RuleResult { get; set; }
        public string ErrorCount { get; set; }
        public string ErrorMessage { get; set; }

        public CSVReportRowConformanceRule()
        {
            CreateHeaderColumns();
        }

        public CSVReportRowConformanceRule(int groupID, string groupName, int testID, string testName)
        {
            this.GroupID = groupID;
            this.GroupName = groupName;
            this.TestID = testID;
            this.TestName = testName;

            CreateHeaderColumns();
        }

        /// <summary>
        /// This order gives the row Rule Type, Rule Parameters, Result, Error Count and Message;
        /// the "Result" label maps to RuleResult.
        /// </summary>
        private void CreateHeaderColumns()
        {
            SpecificHeaderRowColumns.Add("Rule Type");
            SpecificHeaderRowColumns.Add("Rule Parameters");
            SpecificHeaderRowColumns.Add("Result");
            SpecificHeaderRowColumns.Add("Error Count");
            SpecificHeaderRowColumns.Add("Message");
        }

        /// <summary>
        /// Writes the base cells, then each rule column; an unmatched header still gets an empty
        /// cell after its comma.
        /// </summary>
        public override string WriteCSVString()
        {
            StringBuilder sbRow = new StringBuilder(1000);
            string sStringToWrite = "";

            sbRow.Append(base.WriteCSVString());

            foreach (string sHeaderName in SpecificHeaderRowColumns)
            {
                sStringToWrite = "";

                switch (sHeaderName)
                {
                    case "Rule Type":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.RuleType);
                            break;
                        }
                    case "Rule Parameters":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.RuleParameters);
                            break;
                        }
                    case "Result":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.RuleResult);
                            break;
                        }
                    case "Error Count":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.ErrorCount);
                            break;
                        }
                    case "Message":
                        {
                            sStringToWrite = ResultData.CSVSafeString(this.ErrorMessage);
                            break;
                        }
                }

                if (sbRow.Length > 0)
                {
                    sbRow.Append(",");
                }

                sbRow.Append(sStringToWrite);
            }

            // Returns a single line with no line terminator.
            return sbRow.ToString();
        }
    }
}
