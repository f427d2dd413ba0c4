// One row of a security group's limited actions, and their list: the server fills them from its limited-action table,
// the client turns them into status rules.
using System;
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    [Serializable]
    public class LimitedActions
    {
        public string GroupName { get; set; }
        public string AssociatedSecurity { get; set; }
        public string StatusName { get; set; }
        public int StatusLevel { get; set; }
        public LimitedActionsAcceptedActions AcceptedActions { get; set; }
    }

    [Serializable]
    public class LimitedActionsList : List<LimitedActions>
    {
        public LimitedActionsList() { }

        public LimitedActionsList(int capacity) : base(capacity) { }
    }
}
