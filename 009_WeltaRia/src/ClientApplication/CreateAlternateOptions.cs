// CreateAlternateOptions, used by FormAlternateQuote, Form1.CreateAlternateAndCopy.cs and
// CreateAlternateFromCustomRegionEventArgs. The alternate form's choices: the base's name, comment and lines, plus the
// change process to run on the new alternate.
using ZALDETIA.GlobalChanges;
using ZALDETIA.HelperClasses;

namespace WeltaRia.ClientApplication
{
    public class CreateAlternateOptions : CreateAlternateOptionsBase
    {
        public enum AlternateChangeTypes
        {
            None,
            GlobalChanges,
            GlobalChangesSeries
        }

        public AlternateChangeTypes ChangeType { get; set; }

        /// <summary>Read when ChangeType is GlobalChanges.</summary>
        public GlobalChangeOptions GlobalChangeOptions { get; set; }

        /// <summary>Read when ChangeType is GlobalChangesSeries.</summary>
        public GlobalSeriesChangeOptions SeriesChangeOptions { get; set; }
    }
}
