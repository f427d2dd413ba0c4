using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// For the <see cref="CommonProgrammingPointID.AfterGetCandidateLinesForGlobalChanges"/> programming point
    /// </summary>
    public class AfterGetCandidateLinesForGlobalChangesParameters
    {
        /// <summary>
        /// List of lines that are the candidates to processed by the Global Changes operations.
        /// </summary>
        public List<clsLineItem> LineItemCandidates { get; private set; }
        /// <summary>
        /// The quote being changed
        /// </summary>
        public clsQuotation Quote {get;private set;}

        /// <summary>
        /// Constructor for the AfterGetCandidateLinesForGlobalChanges programming point
        /// </summary>
        /// <param name="linesToProcess"></param>
        /// <param name="quote"></param>
        public AfterGetCandidateLinesForGlobalChangesParameters(List<clsLineItem> linesToProcess, clsQuotation quote )
        {
            // The caller's list is stored, not a copy, so a hook that adds or removes candidates
            // changes the caller's list. The setter is private, so only the list's contents can
            // change.
            this.LineItemCandidates = linesToProcess;
            // Unlike most parameter classes here, this one has no base class and no application
            // object; only the quote is exposed.
            this.Quote = quote;
        }
    }
}
