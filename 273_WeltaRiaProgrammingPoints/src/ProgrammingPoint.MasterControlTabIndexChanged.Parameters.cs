using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Structure to store the result of the <see cref="CommonProgrammingPointID.MasterControlTabIndexChanged"/>
    /// programming point.
    /// </summary>
    public class MasterControlTabIndexChangedResults
    {
        /// <summary>
        /// Flag returned from the programming point; determines if the lines need to be
        /// refreshed. You can use this flag to determine if the lines are not available, if any
        /// change were made to the configuration.
        /// <para>
        /// When <i>true</i>, the lines are automatically refreshed when switching to the lines tab.
        /// On the other hand, when this flag is <i>false</i>, the lines are not updated.
        /// </para>
        /// </summary>
        public bool RefreshLines { get; set; }
    }

    /// <summary>
    /// This parameter class is related to <see cref="CommonProgrammingPointID.MasterControlTabIndexChanged"/>
    /// programming point.
    /// </summary>
    public class MasterControlTabIndexChangedParam : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Value of the tab which the user is leaving.
        /// </summary>
        public QuoteTabs StartingTab { get; set; }

        /// <summary>
        /// Value of the tab which the user is about to go to.
        /// </summary>
        public QuoteTabs DestinationTab { get; set; }

        /// <summary>
        /// Constructor for the <see cref="MasterControlTabIndexChangedParam"/>.
        /// </summary>
        /// <param name="appObject">Active <see cref="clsApplicationObject"/> object.</param>
        /// <param name="quote">Active <see cref="clsQuotation"/> object.</param>
        /// <param name="startingTab">The tab which the user is leaving.</param>
        /// <param name="destinationTab">The tab which the user is going to.</param>
        public MasterControlTabIndexChangedParam
            (clsApplicationObject appObject, clsQuotation quote, QuoteTabs startingTab, QuoteTabs destinationTab)
            :
            base(appObject, quote)
        {
            // StartingTab and DestinationTab are not checked for being the same tab.
            this.StartingTab = startingTab;
            // The hook decides through MasterControlTabIndexChangedResults.RefreshLines, which
            // starts false, so lines are not refreshed unless the hook sets it.
            this.DestinationTab = destinationTab;
        }
    }
}
