/*
 * Shows a list of master schedules as stacked child ScheduleAssemblyControls, one per schedule,
 * and re-raises the children's drill-down, rush, rework and paperwork events as its own events.
 * Initialize only stores the settings. DisplaySchedules then throws away the old children, builds
 * new ones with those settings and hands schedule i to child i. Initialize must run before
 * DisplaySchedules, or the children get default settings (false flags and no data access object).
 * The children are rebuilt on every non-null DisplaySchedules call, so their state lasts only
 * until the next call.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;


namespace ZALDETIA.TrackingShared
{
    public partial class ScheduleListControl : UserControl
    {
        /// <summary>
        /// The last list passed to DisplaySchedules; the child at index i of
        /// m_oScheduleAssemblyControls shows the schedule at index i.
        /// </summary>
        private List<MasterSchedule> m_oSchedules;
        /// <summary>
        /// Null until the first rebuild; after that it has one entry per schedule in m_oSchedules.
        /// </summary>
        private ScheduleAssemblyControl[] m_oScheduleAssemblyControls;
        private Color m_AlternateRowColor;
        private bool m_FromMP;
        private bool m_bShowAssemblyDescription;
        private bool m_AllowEditWorkOrder;
        private bool m_AllowTrackSchedulePaperwork;

        private TrackingDataAccess m_oTrackingDataAccess;
        private DisplayOptions m_eCurrentDisplay;
       
        public event DrillUpDownEvent DrillDown;
        public event MoveAssemblyToPending MoveAssmToPending;
        public event MarkWorkOrderRushOrRemoveRush MarkWorkOrderRushOrRemoveRush;
        public event Rework ReworkAssm;
        public event PrintPaperworkForAssemblies PrintPaperworkForAssm;

        public ScheduleListControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores values only; children that already exist keep their old settings until the next
        /// DisplaySchedules rebuilds them.
        /// </summary>
        public void Initialize(bool FromMP, Color AlternateRowColor, 
            DisplayOptions eCurrentDisplay, bool showAssemblyDescription, 
            TrackingDataAccess dataAccess, bool AllowEditWorkOrder, bool AllowTrackSchedulePaperwork)
        {
            m_FromMP = FromMP;
            m_eCurrentDisplay = eCurrentDisplay;
            m_AlternateRowColor = AlternateRowColor;
            m_bShowAssemblyDescription = showAssemblyDescription;
            m_oTrackingDataAccess = dataAccess;
            m_AllowEditWorkOrder = AllowEditWorkOrder;
            m_AllowTrackSchedulePaperwork = AllowTrackSchedulePaperwork;
        }

        /// <summary>
        /// Rebuilds the children for the current m_oSchedules and lays them out within iAreaWidth
        /// pixels.
        /// </summary>
        private void InitializeScheduleAssemblyControls(int iAreaWidth)
        {
            // Old children are unsubscribed before Dispose so that they no longer hold references
            // to this control's handlers.
            if (m_oScheduleAssemblyControls != null &&
            m_oScheduleAssemblyControls.Length != 0)
            {
                for (int i = 0; i < m_oScheduleAssemblyControls.Length; ++i)
                {
                    m_oScheduleAssemblyControls[i].MarkWorkOrderRushOrRemoveRush -= ScheduleListControl_MarkWorkOrderRushOrRemoveRush;
                    m_oScheduleAssemblyControls[i].ReworkAssm -= ScheduleListControl_ReworkAssm;
                    m_oScheduleAssemblyControls[i].PrintPaperworkForAssm -= ScheduleListControl_PrintPaperworkForAssm;
                    m_oScheduleAssemblyControls[i].Dispose();
                }
            }

            // Empties the surface even when m_oSchedules is null, so a rebuild with no schedules
            // leaves the control blank.
            Controls.Clear();

            if (m_oSchedules != null)
            {
                // Layout starts 2 pixels from the top-left corner.
                int X = 2;
                int Y = 2;

                m_oScheduleAssemblyControls = new ScheduleAssemblyControl[m_oSchedules.Count];
                for (int i = 0; i < m_oScheduleAssemblyControls.Length; ++i)
                {
                    m_oScheduleAssemblyControls[i] = new ScheduleAssemblyControl();
                    m_oScheduleAssemblyControls[i].Initialize(m_FromMP, m_eCurrentDisplay, m_AlternateRowColor, m_bShowAssemblyDescription, m_oTrackingDataAccess, m_AllowEditWorkOrder, m_AllowTrackSchedulePaperwork);
                    m_oScheduleAssemblyControls[i].Enabled = true;
                    m_oScheduleAssemblyControls[i].Visible = true;
                    m_oScheduleAssemblyControls[i].Location = new Point(X, Y);
                    m_oScheduleAssemblyControls[i].DrillDown += new DrillUpDownEvent(OnDrillDown);
                    // Each child is 12 pixels narrower than the area; for example, an area of 500
                    // gives children 488 wide.
                    m_oScheduleAssemblyControls[i].Width = iAreaWidth - 12;
                    m_oScheduleAssemblyControls[i].PrintPaperworkForAssm += ScheduleListControl_PrintPaperworkForAssm;
                    m_oScheduleAssemblyControls[i].ReworkAssm += ScheduleListControl_ReworkAssm;
                    m_oScheduleAssemblyControls[i].MarkWorkOrderRushOrRemoveRush += ScheduleListControl_MarkWorkOrderRushOrRemoveRush;
                    Controls.Add(m_oScheduleAssemblyControls[i]);
                    X += m_oScheduleAssemblyControls[i].Width;
                    // With a width of area minus 12, a second child almost never fits beside the
                    // first. Trace with 500: X becomes 2 + 488 = 490, and 490 + 488 > 500, so Y
                    // moves down one child height and X resets to 2, giving one child per row.
                    if ((X + (m_oScheduleAssemblyControls[i].Width)) > iAreaWidth)
                    {
                        Y += m_oScheduleAssemblyControls[i].Height;
                        X = 2;
                    }
                }

                // A second pass sets the width again and anchors the children top, left and right,
                // so they stretch horizontally when this control is resized.
                for (int i = 0; i < m_oScheduleAssemblyControls.Length; ++i)
                {
                    m_oScheduleAssemblyControls[i].Width = iAreaWidth - 12;
                    m_oScheduleAssemblyControls[i].Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
                }
            }
        }

        /// <summary>
        /// This handler and the three below forward a child's event only when this control's own
        /// event has subscribers, so raising is skipped when no one listens.
        /// </summary>
        private void ScheduleListControl_MoveAssmToPending(AssemblySequenceSchedule assm)
        {
            if (MoveAssmToPending != null)
            {
                MoveAssmToPending(assm);
            }
        }

        private void ScheduleListControl_MarkWorkOrderRushOrRemoveRush(int workOrderID, bool MarkAsRush)
        {
            if (MarkWorkOrderRushOrRemoveRush != null)
            {
                MarkWorkOrderRushOrRemoveRush(workOrderID, MarkAsRush);
            }
        }

        void ScheduleListControl_ReworkAssm(string workOrderNumber, int sequenceNumber, int partSequenceNumber)
        {
            if (ReworkAssm != null)
            {
                ReworkAssm(workOrderNumber, sequenceNumber, partSequenceNumber);
            }
        }

        void ScheduleListControl_PrintPaperworkForAssm(List<int> alAssemblySequenceIDs, int masterScheduleID)
        {
            if (PrintPaperworkForAssm != null)
            {
                PrintPaperworkForAssm(alAssemblySequenceIDs, masterScheduleID);
            }
        }
      
        /// <summary>
        /// With a null list, this method stores null but leaves the existing children on screen
        /// untouched. An empty list rebuilds to zero children and clears the control.
        /// </summary>
        public void DisplaySchedules(List<MasterSchedule> schedules, int iAreaWidth)
        {
            m_oSchedules = schedules;

            if (m_oSchedules != null)
            {
                InitializeScheduleAssemblyControls(iAreaWidth);

                for (int i = 0; i < m_oSchedules.Count; ++i)
                {
                    // Safe to index by i here because the rebuild has just sized the array to
                    // m_oSchedules.Count.
                    m_oScheduleAssemblyControls[i].DisplaySchedule(m_oSchedules[i]);
                }
            }
        }

        private void OnDrillDown(DisplayOptions display, string SearchID)
        {
           if (DrillDown != null)
           {
               DrillDown(display, SearchID);
           }
        }

        /// <summary>
        /// Unsubscribes from the children's three forwarded events, then lets the base class
        /// dispose the control tree.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Unsubscribe before disposal    
            if (m_oScheduleAssemblyControls != null && m_oScheduleAssemblyControls.Length != 0)
            {
                for (int i = 0; i < m_oScheduleAssemblyControls.Length; ++i)
                {
                    m_oScheduleAssemblyControls[i].MarkWorkOrderRushOrRemoveRush -= ScheduleListControl_MarkWorkOrderRushOrRemoveRush;
                    m_oScheduleAssemblyControls[i].ReworkAssm -= ScheduleListControl_ReworkAssm;
                    m_oScheduleAssemblyControls[i].PrintPaperworkForAssm -= ScheduleListControl_PrintPaperworkForAssm;
                }
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
