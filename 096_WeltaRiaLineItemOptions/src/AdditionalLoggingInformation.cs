/*
 * Holds processing and SQL elapsed-time totals in milliseconds and renders both as labelled lines
 * of text for a log.
 */
using System.Text;

namespace WeltaRia.LineItemOptions
{
    /// <summary>
    /// Additional information for logging
    /// </summary>
    public class AdditionalLoggingInformation
    {
        public long TotalProcessingTimeInMilliseconds { get; set; }

        public long TotalSQLTimeInMilliseconds { get; set; }


        public override string ToString()
        {
            StringBuilder output = new StringBuilder();
            // AppendLine adds a line break after each entry, so the returned string ends with a
            // trailing newline.
            output.AppendLine("Total processing time in ms: " + this.TotalProcessingTimeInMilliseconds.ToString());
            output.AppendLine("Total SQL processing time in ms: " + this.TotalSQLTimeInMilliseconds.ToString());
            return output.ToString();
        }
       
    }
}
