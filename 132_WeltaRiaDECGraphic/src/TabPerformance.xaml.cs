/*
 * Wraps a Windows Forms PerformanceControl so it can sit in a WPF tab. The constructor creates the
 * control, places it as the child of hostPerformanceTab and initializes it with the window group,
 * data access and app object. Setting WindowGroup later initializes it again with the new group.
 * Refresh reloads its data and Destroy disposes the host.
 */
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using WeltaRia.DECGraphic.CustomUIEvents;
using WeltaRia.Data;
using ZALDETIA.CustomUIFramework.Events;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabPerformance.xaml
    /// </summary>
    public partial class TabPerformance : System.Windows.Controls.UserControl, IUXConfiguratorTab
    {
        #region Members
        AWindowGroup m_oWindowGroup;
        PerformanceControl ctlPerformance;
        #endregion

        #region Properties
        /// <summary>
        /// Every set re-runs Initialize, so assigning the same group still reinitializes the
        /// control.
        /// </summary>
        public AWindowGroup WindowGroup 
        { 
            get
            {
                return m_oWindowGroup;
            }
            set
            {
                this.m_oWindowGroup = value;
                // AppDataAccess must also implement IDataAccess, or this cast throws
                // InvalidCastException.
                ctlPerformance.Initialize(value, (IDataAccess)this.AppDataAccess, this.ConfigurationApplicationObject);
            }
        }

        public IAppDataAccess AppDataAccess { get; set; }

        private ConfiguratorAppObject ConfigurationApplicationObject { get; set; }
        #endregion

        #region Methods
        #region IUXConfiguratorTab Members
        public void Destroy()
        {
            hostPerformanceTab.Dispose();
        }

        public void Refresh()
        {
            ctlPerformance.RefreshData();
        }

        public void SetStyles(System.Windows.ResourceDictionary Styles)
        {
            //No Styles to Set.
        }

        /// <summary>
        ///  Clears any set Customer Styles.
        /// </summary>
        public void ClearStyles()
        {
            //No Styles to Clear.
        }
        #endregion
		
		public TabPerformance(AWindowGroup WindowGroup, IAppDataAccess AppDataAccess, ConfiguratorAppObject ConfiguratorApplicationObject)
        {
            this.InitializeComponent();

            ctlPerformance = new PerformanceControl();
            
            ctlPerformance.Dock = DockStyle.Fill;
            ctlPerformance.Location = new System.Drawing.Point(0, 0);
            ctlPerformance.Name = "ctlPerformance";
            // With Fill docking the host's size decides the control's real size, so these numbers
            // are only a starting value.
            ctlPerformance.Size = new System.Drawing.Size(464, 269);
            ctlPerformance.TabIndex = 0;

            hostPerformanceTab.Child = this.ctlPerformance;
            // The setter runs here while AppDataAccess and the app object are still unset, so it
            // initializes with nulls; the explicit Initialize below repeats it with all three
            // values.
            this.WindowGroup = WindowGroup;
            this.AppDataAccess = AppDataAccess;
            this.ConfigurationApplicationObject = ConfiguratorApplicationObject;
            ctlPerformance.Initialize(this.WindowGroup, (IDataAccess)this.AppDataAccess, ConfiguratorApplicationObject);
        }
        /// <summary>
        /// This method exists to hide the Performance tab until Step 11, when it does need to show up
        /// </summary>
        /// <param name="Show"> Pass in a boolean that determines if it should show or hide</param>
        public void ShowOrHideForUnitConfigurator(bool Show)
        {
            // Hidden keeps the host's layout space, whereas Collapsed would free it.
            this.hostPerformanceTab.Visibility = Show == true ? Visibility.Visible : Visibility.Hidden;
        }
        #endregion
    }
}
