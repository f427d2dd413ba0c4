/*
 * Defines the parameters and events for custom workflow tabs. Tab change and refresh events
 * identify the tab by name. Quote selection changes carry the quote's Guid. A view-diagram click
 * wraps the original sender and EventArgs unchanged. CustomWorkflowTaskParameters has no event
 * class in this file and bundles the app object, tab control, workflow helper and read-only flag.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.WorkflowProject;

namespace ZALDETIA.CenterpointQuoteControls.CustomUI
{
    public class CustomWorkflowTaskParameters
    {
        #region Properties

        public clsApplicationObject AppObject { get; set; }
        public TabControl WorkflowTabControl { get; set; }
        public WorkflowHelper WorkflowHelper { get; set; }
        public bool ReadOnly { get; set; }

        #endregion
    }

    public class CustomWorkflowTabChangeEventParameters
    {
        #region Properties

        public string TabName { get; set; }

        #endregion
    }

    public class CustomWorkflowTaskTabQuoteSelectionChangeEventParameters
    {
        #region Properties

        public Guid QuoteID { get; set; }

        #endregion
    }

    public class CustomWorkflowTabRefreshEventParameters
    {
        #region Properties

        public string TabName { get; set; }

        #endregion
    }

    public class CustomWorkflowTabViewDiagramClickParameters
    {
        #region Properties

        /// <summary>
        /// Sender and Event are passed through as received, so subscribers cast them to the
        /// concrete types.
        /// </summary>
        public object Sender { get; set; }
        public EventArgs Event { get; set; }

        #endregion
    }

    public class CustomWorkflowTabChangeEvent : PubSubEvent<CustomWorkflowTabChangeEventParameters>
    {
    }

    public class CustomWorkflowTaskTabQuoteSelectionChangeEvent : PubSubEvent<CustomWorkflowTaskTabQuoteSelectionChangeEventParameters>
    {
    }

    public class CustomWorkflowTabRefreshEvent : PubSubEvent<CustomWorkflowTabRefreshEventParameters>
    {
    }

    public class CustomWorkflowTaskTabViewDiagramClickEvent : PubSubEvent<CustomWorkflowTabViewDiagramClickParameters>
    {
    }
}
