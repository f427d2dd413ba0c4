using System;
using System.Collections.Generic;
using CommonLibraryResources;
using System.Linq;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class BOMExceptionList : List<BOMException>
    {


        /// <summary>
        /// Returns a CSV string containing all BOM Exceptions for this instance.
        /// Dirty fix for string replace issues using string.Empty, some IE7 versions 
        /// do not recognize the empty string as numeric when used in Infragistic's numeric editor.
        /// The al;ready running database hac been updated to insert "-" instead of an empty string.
        /// </summary>
        /// <param name="IncludeHeader">If True, a header row will be included, if False, not included.</param>
        /// <param name="IncludePK2">If True, PK2 will be included, if False, not included.</param>
        /// <returns>A CSV string containing all BOM Exceptions for this instance</returns>
        public string GetCSVString(IReadOnlyDictionary<string, string> BomExceptionNamesAndTypesAllowed, bool IncludeHeader, bool IncludePK2)
        {
            StringBuilder sb = new StringBuilder();

            if (IncludeHeader)
            {
                sb.Append(CreateHeaderRow(IncludePK2));
            }

            // Each row is emitted with the same columns, in the same order, as CreateHeaderRow.
            foreach (var exceptionResult in this)
            {
                // Don't include this row if its ExceptionType is not defined in the allowed BomExceptionNamesAndTypesAllowed.
                if (BomExceptionNamesAndTypesAllowed.Count > 0)
                {
                    if (!BomExceptionNamesAndTypesAllowed.ContainsKey(exceptionResult.ExceptionType.ToString()))
                    {
                        if (exceptionResult.ExceptionType.ToString() != BOMExceptionType.Other.ToString())
                        {
                            continue;
                        }
                    }
                }

                // If this exception is a custom exception type, then use this value for the exception type instead of the enum value.
                if (exceptionResult.ExceptionType.ToString() == BOMExceptionType.Other.ToString())
                {
                    if (exceptionResult.CustomExceptionType == null)
                    {
                        sb.Append("-");
                    }
                    else if (BomExceptionNamesAndTypesAllowed.ContainsKey(exceptionResult.CustomExceptionType.ToString()))
                    {
                        sb.Append(BomExceptionNamesAndTypesAllowed[exceptionResult.CustomExceptionType.ToString()]);
                    }
                    else
                    {
                        sb.Append(exceptionResult.CustomExceptionType.ToString());
                    }
                }
                else
                {
                    // A known type is written as its mapped display name, falling back to the enum
                    // name.
                    if (BomExceptionNamesAndTypesAllowed.ContainsKey(exceptionResult.ExceptionType.ToString()))
                    {
                        sb.Append(BomExceptionNamesAndTypesAllowed[exceptionResult.ExceptionType.ToString()]);
                    }
                    else
                    {
                        sb.Append(exceptionResult.ExceptionType.ToString());
                    }

                }
                sb.Append(",");
                sb.Append(CSVQuotes(exceptionResult.TestGroupID));
                sb.Append(",");
                sb.Append(CSVQuotes(exceptionResult.TestGroupName));
                sb.Append(",");
                // IDs are always written, even when zero; only the text fields and the count below
                // fall back to "-".
                sb.Append(CSVQuotes(exceptionResult.TestCaseID.ToString()));
                sb.Append(",");
                // Null text is written as "-" so every row keeps the full column count.
                sb.Append(exceptionResult.TestCaseName != null ? CSVQuotes(exceptionResult.TestCaseName.ToString()) : "-");
                sb.Append(",");
                sb.Append(exceptionResult.AssemblyName != null ? CSVQuotes(exceptionResult.AssemblyName.ToString()) : "-");
                sb.Append(",");
                sb.Append(exceptionResult.AssemblyPartName != null ? CSVQuotes(exceptionResult.AssemblyPartName.ToString()) : "-");
                sb.Append(",");
                // A count of zero or less is written as "-".
                sb.Append(exceptionResult.AssemblyCount > 0 ? CSVQuotes(exceptionResult.AssemblyCount.ToString()) : "-");
                sb.Append(",");
                sb.Append(exceptionResult.PartInstructionName != null ? CSVQuotes(exceptionResult.PartInstructionName.ToString()) : "-");
                sb.Append(",");
                sb.Append(exceptionResult.SavedPKValue != null ? CSVQuotes(exceptionResult.SavedPKValue.ToString()) : "-");
                sb.Append(",");
                sb.Append(exceptionResult.PK1Value != null ? CSVQuotes(exceptionResult.PK1Value.ToString()) : "-");
                // Must be called with the same IncludePK2 value as the header, or the PK2 column
                // no longer lines up.
                if (IncludePK2)
                {
                    sb.Append(",");
                    sb.Append(exceptionResult.PK2Value != null ? CSVQuotes(exceptionResult.PK2Value.ToString()) : "-");
                }

                sb.Append(System.Environment.NewLine);
            }

            return sb.ToString();
        }


        /// <summary>
        /// Add double quotes to strings to accomadate strings that contain commas.
        /// Also, strings that already have double quotes within them, will have these replaced with
        /// two double quotes.
        /// Requirement that we add double quotes is to handle CSV control issues in Excel.
        /// </summary>
        /// <param name="InputString"></param>
        /// <returns></returns>
        private String CSVQuotes(String InputString)
        {
            // Null and empty strings come back unchanged.
            if (!String.IsNullOrEmpty(InputString))
            {
                // Only a comma or a double quote triggers quoting. Other text is returned as is.
                if (InputString.Contains('"') || InputString.Contains(','))
                {
                    // Example: a,"b" becomes "a,""b""" — the inner quotes are doubled and the
                    // whole value is wrapped in quotes.
                    InputString = '"' + InputString.Replace("\"", "\"\"") + '"';
                }

            }
            return InputString;
        }


        /// <summary>
        /// Create a header row for the output CSV file.
        /// </summary>
        /// <param name="IncludePK2">If True, PK2 will be included, if False, not included.</param>
        /// <returns></returns>
        private string CreateHeaderRow(bool IncludePK2)
        {
            // Column order here defines the CSV layout; GetCSVString appends row fields in this
            // same order.
            StringBuilder sb = new StringBuilder(80);

            sb.Append(Strings.BOMExceptionHeaderExceptionType);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderTestGroupID);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderTestGroupName);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderTestCaseID);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderTestCaseName);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderAssembly);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderAssemblyPart);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderAssemblyCount);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderInstruction);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderSavedPK);
            sb.Append(",");
            sb.Append(Strings.BOMExceptionHeaderPK1);
            // Adds the PK2 column only when IncludePK2 is set, matching the rows.
            if (IncludePK2)
            {
                sb.Append(",");
                sb.Append(Strings.BOMExceptionHeaderPK2);
            }
            sb.Append(System.Environment.NewLine);

            return sb.ToString();
        }
    }
}
