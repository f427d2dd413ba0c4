/*
 * Holds a list of long assembly IDs; the constructor creates it empty so callers can add to
 * AssemblyIDs without a null check.
 */
using System.Collections.Generic;

namespace WeltaRia.LineItemOptions
{
    /*************************************************************/
    /* Class for storing BOM summaries
    /*************************************************************/
    public class BomExtract
    {
        public BomExtract()
        {
            AssemblyIDs = new List<long>();
        }

        public List<long> AssemblyIDs { get; set; }
    }
}
