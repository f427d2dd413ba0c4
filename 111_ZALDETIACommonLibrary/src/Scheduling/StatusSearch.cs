using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// ToString returns DisplayText so the object can be shown directly in list controls.
    /// </summary>
    public class StatusSearch
    {
        public string DisplayText;

        public List<int> Status;
        public StatusSearch()
        {
            DisplayText = "";
            // Status is never null after either constructor; it starts as an empty list of status
            // codes.
            Status = new List<int>();
        }
        public StatusSearch(string Text)
        {
            DisplayText = Text;
            Status = new List<int>();
        }
        public override string ToString()
        {
            return DisplayText;
        }
    }

    /// <summary>The statuses a search control offers, in the order shown.</summary>
    public class StatusSearchList : List<StatusSearch>
    {
    }

    /// <summary>Which statuses a search control starts on.</summary>
    public enum SchedulingStatusTypes
    {
        All = 0
    }
}
