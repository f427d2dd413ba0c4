// WorkflowLinkList: the links of a workflow (QuoteWFLinkList derives from it, 121 fills one per workflow).
using System;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowLinkList : WELLERIABinarySerializationList<WorkflowLink>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(WorkflowLink); }
        }

        /// <summary>Removes the link from the parent task to the child task, if there is one.</summary>
        public void Remove(int parentID, int childID)
        {
            WorkflowLink link = Find(l => l.ParentID == parentID && l.ChildID == childID);
            if (link != null)
                Remove(link);
        }
    }
}
