/*
 * Hosts the shared tracking control in a top-level window and forwards selection and search
 * requests to it. Call Initialize before any search: the control builds its data access and links
 * its search panel to its display panel only there. The form also opens a help topic on F1,
 * remembers whether it was last maximized, and turns the Enter key into a search.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.Tracking
{
    public partial class CompleteTrackingForm : Form
    {

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Accessing_Order_Tracking.htm";

        clsApplicationObject m_clsAppObject;
        bool m_wasMaximized;

        #region Default Constructor

        /// <summary>
        /// Default Constructor
        /// </summary>
        public CompleteTrackingForm()
        {
            InitializeComponent();

            // The help provider points the form at one topic page inside the compiled help file,
            // so F1 or the help button opens that page directly rather than the file's index.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// selects the display info of a line item
        /// </summary>
        /// <param name="intSearchOptions">search option</param>
        /// <param name="sSearchString">searchstring</param>
        public void SelectTrackingDisplay(int intSearchOptions, string sSearchString)
        {
            this.baseTrackingControl1.SelectTrackingDisplay(intSearchOptions, sSearchString);
        }

        /// <summary>
        /// selects highlited item on the control
        /// </summary>
        /// <param name="LineItemID">lineitem ID of a part</param>
        public void SelectHighlightedItemonListView(Guid LineItemID)
        {
            this.baseTrackingControl1.SelectHighlightedItemonListView(LineItemID);
         }

        /// <summary>
        /// method intializes teh forms with appl object, icon and other propeties
        /// </summary>
        /// <param name="icon">icon image</param>
        /// <param name="ClsAppObject">application object</param>
        public void Initialize(Icon icon, clsApplicationObject ClsAppObject)
        {
            m_clsAppObject = ClsAppObject;
            this.Icon = icon;
            // The icon is set on the form here; the control also receives it.
            baseTrackingControl1.Initialize(m_clsAppObject, icon);
        }

        private void CompleteTrackingForm_Activated(object sender, EventArgs e)
        {
            baseTrackingControl1.trackingSearchControl1.SetInitialFocus();
        }

        private void CompleteTrackingForm_Resize(object sender, EventArgs e)
        {
            // A minimized window changes neither branch, so the flag keeps its last value:
            // maximized, then minimized, still reads true, which lets callers reopen the form in
            // the size it had before minimizing.
            if (this.WindowState == FormWindowState.Maximized)
                m_wasMaximized = true;
            else if (this.WindowState == FormWindowState.Normal)
                m_wasMaximized = false;
        }

        /// <summary>Gets whether this form was maximized.</summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool WasMaximized
        {
            get
            {
                return m_wasMaximized;
            }
        }

        #endregion

        #region Private Methods

        private void CompleteTrackingForm_KeyPress(object sender, KeyPressEventArgs e)
        {
            // KeyPreview is set in the designer, so the form sees Enter before the focused child
            // does; setting Handled stops that child from also acting on the key.
            if (e.KeyChar == '\r')
            {
                //search on click of enter key
                baseTrackingControl1.trackingSearchControl1.DoSearch();
                e.Handled = true;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
