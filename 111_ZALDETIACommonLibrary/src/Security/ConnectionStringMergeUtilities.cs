using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.Data.Common;

namespace ZALDETIA.CommonLibrary.Security
{
    public static class ConnectionStringMergeUtilities
    {
        #region public functions

        /// <summary>
        /// The merge and update connection strings.
        /// /// </summary>
        /// <param name="original">
        /// The original.
        /// </param>
        /// <param name="replacement">
        /// The replacement.
        /// </param>
        /// <param name="result">
        /// The result.
        /// </param>
        #region Methods

        public static void MergeConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement, ref DbConnectionStringBuilder result)
        {
            result.Clear();
            result.ConnectionString = original.ConnectionString;
            foreach (KeyValuePair<string, object> item in replacement)
            {
                result[item.Key] = item.Value;
            }
            ReorderConnectionString(result);
        }

        /// <summary>
        /// The merge and update connection strings.
        /// /// </summary>
        /// <param name="original">
        /// The original.
        /// </param>
        /// <param name="replacement">
        /// The replacement.
        /// </param>
        public static void MergeAndUpdateConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement)
        {
            foreach (KeyValuePair<string, object> item in replacement)
            {
                original[item.Key] = item.Value;
            }
            ReorderConnectionString(original);
        }

        /// <summary>
        /// The merge and update connection strings.
        /// /// </summary>
        /// <param name="original">
        /// The original.
        /// </param>
        /// <param name="replacement">
        /// The replacement.
        /// </param>
        public static DbConnectionStringBuilder MergeConnectionStrings(DbConnectionStringBuilder original, DbConnectionStringBuilder replacement)
        {
            DbConnectionStringBuilder result = new DbConnectionStringBuilder();
            foreach (KeyValuePair<string, object> item in original)
            {
                result.Add(item.Key,item.Value);
            }
            foreach (KeyValuePair<string, object> item in replacement)
            {
                result[item.Key] = item.Value;
            }
            ReorderConnectionString(result);
            return result;
        }

        /// <summary>
        /// The merge and update connection strings.
        /// /// </summary>
        /// <param name="original">
        /// The original.
        /// </param>
        /// <param name="replacement">
        /// The replacement.
        /// </param>
        public static string MergeConnectionStrings(string original, string replacement)
        {
            DbConnectionStringBuilder stringbuilder_original = new DbConnectionStringBuilder();
            stringbuilder_original.ConnectionString = original;
            DbConnectionStringBuilder stringbuilder_replacement = new DbConnectionStringBuilder();
            stringbuilder_replacement.ConnectionString = replacement;
            MergeAndUpdateConnectionStrings(stringbuilder_original,stringbuilder_replacement);
            return stringbuilder_original.ToString();
        }

        public static string MergeConnectionStringsSimple(string original, string replacement)
        {
            string sOutput = string.Empty;
            string sDatabase = string.Empty;

            List<string> originalValues = new List<string>(original.Split(';'));
            List<string> replacementValues = new List<string>(replacement.Split(';'));

            foreach (string originalValue in originalValues)
            {
                bool foundInReplacement = false;
                if (originalValue.IndexOf('=') > 0)
                {
                    string sOriginalKey = originalValue.Substring(0, originalValue.IndexOf('=')).Trim();
                    foreach (string replacementValue in replacementValues)
                    {
                        if (replacementValue.IndexOf('=') > 0)
                        {
                            string sReplacementKey = replacementValue.Substring(0, replacementValue.IndexOf('=')).Trim();
                            if (sOriginalKey.Equals(sReplacementKey, StringComparison.InvariantCultureIgnoreCase))
                            {
                                // when we find a wild card we need to replace the replacement
                                if (string.Compare(sOriginalKey, "database", true) == 0 || string.Compare(sOriginalKey, "initial catalog", true) == 0)
                                {
                                    sDatabase = replacementValue;
                                }
                                else
                                {
                                    sOutput += replacementValue + ";";
                                }

                                foundInReplacement = true;
                                break;
                            }
                        }
                    }
                    if (!foundInReplacement)
                    {
                        // use the settings from the master config
                        if (string.Compare(sOriginalKey, "database", true) == 0 || string.Compare(sOriginalKey, "initial catalog", true) == 0)
                        {
                            sDatabase = originalValue;
                        }
                        else
                        {
                            sOutput += originalValue + ";";
                        }
                    }
                }
                else if (originalValue.Trim().Length > 0)
                {
                    return original;
                }
            }
            return sOutput + sDatabase;
        }
        #endregion        
        #endregion

        #region private functions

        /// <summary>
        /// The reorder connection string.
        /// /// </summary>
        /// <param name="value">
        /// The value.
        /// </param>
        private static void ReorderConnectionString(DbConnectionStringBuilder value)
        {
            // find the wild card database 
            KeyValuePair<string, object>? wildCard = null;
            foreach (KeyValuePair<string, object> item in value)
            {
                if (item.Key.Equals("database", StringComparison.OrdinalIgnoreCase) || item.Key.Equals("initial catalog", StringComparison.OrdinalIgnoreCase))
                {
                    wildCard = item; 
                    break;
                }
            }
            // if we found a wild card then reorder it at the end of the string
            if (wildCard.HasValue)
            {
                // remove it from the original set then it will beappended at the end
                value.Remove(wildCard.Value.Key);
                StringBuilder connBuilder = new StringBuilder(value.ConnectionString);
                DbConnectionStringBuilder.AppendKeyValuePair(connBuilder, wildCard.Value.Key, wildCard.Value.Value.ToString());
                value.ConnectionString = connBuilder.ToString();
            }
        }
        #endregion
    }
}
