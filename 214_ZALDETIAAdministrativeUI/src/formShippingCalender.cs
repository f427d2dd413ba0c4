/*
 * Edits a client's weekly shipping calendar. Each weekday has a check box that marks it as a
 * shipping day and a drop-down that picks a load day, stored as a DayOfWeek index. The constructor
 * stores the data-access object and the two IDs, fills the drop-downs and applies default load
 * days, then LoadData overlays the saved calendar read by ship ID. Each check box handler enables
 * its drop-down only while the box is checked. Submit builds a new calendar object from the
 * controls, saves it under both IDs and closes with OK.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.IDataAccess;


namespace ZALDETIA.AdministrativeUI
{
    public partial class formShippingCalender : Form
    {
        /// <summary>
        /// Opens the shipping-calendar topic from the compiled help file when help is requested for
        /// this form.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Shipping_Calendar_Form.htm";
        ARemoteDataAccessSQL m_RDA;
        Guid gClientIDShipID;
        Guid gClientID;
        
        /// <summary>
        /// RDA is used both to read and to save the calendar; ClientIDShipID keys the lookup, and
        /// both IDs are passed when saving.
        /// </summary>
        public formShippingCalender(ARemoteDataAccessSQL RDA, Guid ClientIDShipID, Guid ClientID)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // These fields must be set before Initialize runs, because LoadData reads the calendar
            // through m_RDA and gClientIDShipID.
            m_RDA = RDA;
            gClientIDShipID = ClientIDShipID;
            gClientID = ClientID;
            Initialize();
        }

        private void Initialize()
        {            
            // Enum.GetValues lists DayOfWeek in numeric order, Sunday (0) through Saturday (6), so
            // each combo index equals that day's integer value.
            foreach (DayOfWeek objValue in Enum.GetValues(typeof(DayOfWeek)))
            {
                comboFriday.Items.Add(objValue);
                comboMonday.Items.Add(objValue);
                comboSaturday.Items.Add(objValue);
                comboSunday.Items.Add(objValue);
                comboThursday.Items.Add(objValue);
                comboTuesday.Items.Add(objValue);
                comboWenesday.Items.Add(objValue);
            }

            // These are the defaults used when no load day was saved. By the index-to-day mapping,
            // index 4 is Thursday, 5 Friday, 3 Wednesday, 1 Monday and 2 Tuesday, so for example
            // Friday defaults to a Thursday load day.
            comboFriday.SelectedIndex = 4;
            comboMonday.SelectedIndex = 5;
            comboSaturday.SelectedIndex = 5;
            comboSunday.SelectedIndex = 5;
            comboThursday.SelectedIndex = 3;
            comboTuesday.SelectedIndex = 1;
            comboWenesday.SelectedIndex = 2;
            // Must run after the combos are filled, or the saved indexes would have no items to
            // select.
            LoadData();
        }

        private void LoadData()
        {
            WeltaRia.WebCommon.ClientShipCalenderData cShipCal = m_RDA.GetClientShipCalendarData(gClientIDShipID);
            // Changing Checked raises CheckedChanged, which updates the drop-downs. Enabled is
            // also set below, so the drop-downs match even when Checked does not change and no
            // event fires.
            checkFriday.Checked = cShipCal.ShipFriday;
            checkMonday.Checked = cShipCal.ShipMonday;
            checkSaturday.Checked = cShipCal.ShipSaturday;
            checkSunday.Checked = cShipCal.ShipSunday;
            checkThursday.Checked = cShipCal.ShipThursday;
            checkTuesday.Checked = cShipCal.ShipTuesday;
            checkWenesday.Checked = cShipCal.ShipWenesday;
            
            comboFriday.Enabled = cShipCal.ShipFriday;
            comboMonday.Enabled = cShipCal.ShipMonday;
            comboSaturday.Enabled = cShipCal.ShipSaturday;
            comboSunday.Enabled = cShipCal.ShipSunday;
            comboThursday.Enabled = cShipCal.ShipThursday;
            comboTuesday.Enabled = cShipCal.ShipTuesday;
            comboWenesday.Enabled = cShipCal.ShipWenesday;

            // A negative load day keeps the default set in Initialize; a value above 6 would make
            // SelectedIndex throw ArgumentOutOfRangeException.
            if (cShipCal.ShipFridayLoadDay > -1) { comboFriday.SelectedIndex = cShipCal.ShipFridayLoadDay; }
            if (cShipCal.ShipMondayLoadDay > -1) { comboMonday.SelectedIndex = cShipCal.ShipMondayLoadDay; }
            if (cShipCal.ShipSaturdayLoadDay > -1) { comboSaturday.SelectedIndex = cShipCal.ShipSaturdayLoadDay; }
            if (cShipCal.ShipSundayLoadDay > -1) { comboSunday.SelectedIndex = cShipCal.ShipSundayLoadDay; }
            if (cShipCal.ShipThursdayLoadDay > -1) { comboThursday.SelectedIndex = cShipCal.ShipThursdayLoadDay; }
            if (cShipCal.ShipTuesdayLoadDay > -1) { comboTuesday.SelectedIndex = cShipCal.ShipTuesdayLoadDay; }
            if (cShipCal.ShipWenesdayLoadDay > -1) { comboWenesday.SelectedIndex = cShipCal.ShipWenesdayLoadDay; }

        }

        /// <summary>
        /// Setting DialogResult closes the dialog with OK; if SaveData throws, this line is skipped
        /// and the form stays open.
        /// </summary>
        private void btn_Submit_Click(object sender, EventArgs e)
        {
            SaveData();
            this.DialogResult = DialogResult.OK;
        }

        private void SaveData()
        {
            // A fresh object is filled from the controls instead of editing the loaded one. Load
            // days are saved as combo indexes, the same DayOfWeek scale that LoadData reads back.
            WeltaRia.WebCommon.ClientShipCalenderData cShipCal = new WeltaRia.WebCommon.ClientShipCalenderData();
            cShipCal.ShipMonday = checkMonday.Checked;
            if (checkMonday.Checked)
            {
                cShipCal.ShipMondayLoadDay = comboMonday.SelectedIndex;
            }
            cShipCal.ShipTuesday = checkTuesday.Checked;
            cShipCal.ShipTuesdayLoadDay = comboTuesday.SelectedIndex;
            cShipCal.ShipWenesday = checkWenesday.Checked;
            cShipCal.ShipWenesdayLoadDay = comboWenesday.SelectedIndex;
            cShipCal.ShipThursday = checkThursday.Checked;
            cShipCal.ShipThursdayLoadDay = comboThursday.SelectedIndex;
            cShipCal.ShipFriday = checkFriday.Checked;
            cShipCal.ShipFridayLoadDay = comboFriday.SelectedIndex;
            cShipCal.ShipSaturday = checkSaturday.Checked;
            cShipCal.ShipSaturdayLoadDay = comboSaturday.SelectedIndex;
            cShipCal.ShipSunday = checkSunday.Checked;
            cShipCal.ShipSundayLoadDay = comboSunday.SelectedIndex;



            // Both the ship ID and the client ID are passed to the save, whereas loading uses only
            // the ship ID.
            m_RDA.SaveClientShipCalenderData(gClientIDShipID, gClientID, cShipCal);

        }

        /// <summary>
        /// Each weekday handler ties its drop-down's Enabled state to its check box, so a load day
        /// can be picked only for days marked as shipping days.
        /// </summary>
        private void checkMonday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkMonday.Checked)
            {
                comboMonday.Enabled = true;
            }
            else
            {
                comboMonday.Enabled = false;
            }
        }

        private void checkTuesday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkTuesday.Checked)
            {
                comboTuesday.Enabled = true;
            }
            else
            {
                comboTuesday.Enabled = false;
            }
        }

        private void checkWenesday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkWenesday.Checked)
            {
                comboWenesday.Enabled = true;
            }
            else
            {
                comboWenesday.Enabled = false;
            }
        }

        private void checkThursday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkThursday.Checked)
            {
                comboThursday.Enabled = true;
            }
            else
            {
                comboThursday.Enabled = false;
            }
        }

        private void checkFriday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkFriday.Checked)
            {
                comboFriday.Enabled = true;
            }
            else
            {
                comboFriday.Enabled = false;
            }
        }

        private void checkSaturday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkSaturday.Checked)
            {
                comboSaturday.Enabled = true;
            }
            else
            {
                comboSaturday.Enabled = false;
            }
        }

        private void checkSunday_CheckedChanged(object sender, EventArgs e)
        {
            if (checkSunday.Checked)
            {
                comboSunday.Enabled = true;
            }
            else
            {
                comboSunday.Enabled = false;
            }
        }

    }
}
