/*
 * Carries a list of branch IDs to subscribers of an AddItemLocationsHandler event; the constructor
 * stores the given list reference as it is.
 */
using System;
using System.Collections.Generic;

namespace TrackPointMaintenance
{
    public delegate void AddItemLocationsHandler(object sender, AddItemLocationsEventArgs e);

    public class AddItemLocationsEventArgs : EventArgs
    {
        public AddItemLocationsEventArgs(List<int> alBranchIDs)
        {
            BranchIDs = alBranchIDs;
        }

        public List<int> BranchIDs { get; set; }
    }
}
