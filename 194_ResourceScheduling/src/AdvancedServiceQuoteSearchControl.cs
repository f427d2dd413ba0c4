/*
 * A search control for service quotes. The user filters by appointment type, status, client, ship
 * and appointment dates, shipping branch and zone, and touch-time criteria, and sees the matching
 * quotes in a grid. Init must run once after construction: it fills the filter combos, most with a
 * blank first entry meaning "no filter", builds the grid columns, and loads any custom filter
 * regions, whose published values collect in a shared dictionary. RefreshSearch turns the controls
 * into an AppointmentSearchFilter and passes it, with the custom filters and one shared DataTable,
 * to a programming-points hook that fills the table, then starts a background worker that fills
 * quote-note cells in batches. Selection changes drive the toolbar state and raise
 * MarkAvailableUsers; the details, confirm and drag actions all read the hidden QuoteID column.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Linq;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;

using ResourceSchedulingClassLibrary;

using ResourceScheduling.CustomUI;

namespace ResourceScheduling
{
	/// <summary>
	/// The main user control for searching and displaying service lines.
	/// </summary>
	public class AdvancedServiceQuoteSearchControl : UserControl
	{
		#region Members
		/// <summary>
		/// Scheduling data service used for client lists, per-quote service info, confirmation
		/// updates and the batched quote-note lookup.
		/// </summary>
		private IResourceSchedulingDataAccess m_oData;
		private ResourceSchedulingConfiguration m_oConfig;
		/// <summary>
		/// Status choices built in Init; the set depends on ConfirmationProcess, and
		/// BuildSeachFilter reads the Key of the selected pair.
		/// </summary>
		private KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>[] QuoteAppointmentStatusValues;
		/// <summary>
		/// Appointment-type choices; the first entry has key -1 and a blank label, and the other
		/// entries depend on configuration flags.
		/// </summary>
		private List<KeyValuePair<int, string>> AppointmentTypeValues;
		/// <summary>
		/// Client rows with a blank row inserted at index 0; both client combo handlers search it
		/// to keep name and integration ID in step.
		/// </summary>
		private DataTable m_dtClientInfo;
		/// <summary>
		/// Drag threshold box centred on the last mouse-down point; Rectangle.Empty when the press
		/// was not on a row, which stops MouseMove from starting a drag.
		/// </summary>
		private Rectangle m_dragBoxFromMouseDown;
		/// <summary>
		/// Grid row index under the last mouse-down, or -1 when the press missed every row.
		/// </summary>
		private int m_iRowIndexFromMouseDown;
		/// <summary>
		/// Application object whose DataAccess property is swapped for the duration of some
		/// programming-point calls and then put back.
		/// </summary>
		private clsApplicationObject m_oAppObject;
		private AProgrammingPoints m_oProgrammingPoints;
		/// <summary>
		/// Set by CancelSearchBackgroundWorker; the worker completion handler reads it to decide
		/// whether a cancelled run should restart the search.
		/// </summary>
		private bool m_CancelSearchFromParent;
		/// <summary>
		/// Wrapper for the custom search-filter region; null when no custom UI framework or region
		/// was loaded, and every use checks for that.
		/// </summary>
		private IRegionWrapper m_oRegionWrapper;
		/// <summary>
		/// Wrapper for the custom date-range region; null under the same conditions as the filter
		/// region wrapper.
		/// </summary>
		private IRegionWrapper m_oDataRangeRegionWrapper;
		/// <summary>
		/// Custom filter values keyed by name; merged from region events, cleared by Clear, and
		/// passed to both the search hook and the result-modify hook.
		/// </summary>
		private Dictionary<string, string> m_dCustomFilters;
		/// <summary>
		/// User IDs from the last UpdateShippingBranchBySelectedUsers call, forwarded to the custom
		/// filter region on each zone change; null until that call.
		/// </summary>
		private List<string> m_aCurrentSelectedUserIds;
		/// <summary>
		/// Data access passed to Init, placed into the application object while branch and zone
		/// lookups run.
		/// </summary>
		private IDataAccess m_oDataAccess;
		/// <summary>
		/// Binding between the shared results table and the grid; its list-change events are paused
		/// while the worker writes quote notes into a row.
		/// </summary>
		private BindingSource m_bsDataGridViewBinding;
		/// <summary>
		/// Optional callback that returns the users currently selected by the host; invoked with a
		/// null check, so a null callback sends a null user list to the hook.
		/// </summary>
		public GetUsersAction m_oGetSelectedUsersAction;
		/// <summary>
		/// True while RefreshSearch reloads rows, so SelectionChanged skips the user lookup during
		/// the reload; RefreshSearch makes a single lookup itself once loading ends.
		/// </summary>
		private bool m_bLoadingSearchResults;
		/// <summary>
		/// One table for the control's lifetime: cleared and refilled by each search, bound to the
		/// grid, and read by the background worker.
		/// </summary>
		private DataTable m_dtSearchResults = new DataTable();

		public delegate List<string> GetUsersAction();
		#endregion

		#region Constructors
		/// <summary>
		/// The default constructor.
		/// </summary>
		public AdvancedServiceQuoteSearchControl()
		{
			// Builds only the designer controls; data sources, columns and custom regions come
			// from Init, which must run before any search or grid event.
			InitializeComponent();
		}
		#endregion

		#region Init/Local Methods
		/// <summary>
		/// This method will allow the user control to initialize its current objects.
		/// </summary>
		/// <param name="DataAccess">Data access object</param>
		/// <param name="Config">Configuration object</param>
		public void Init(IResourceSchedulingDataAccess DataAccess, ResourceSchedulingConfiguration Config, IDataAccess IDataAccess, clsApplicationObject appObject, AProgrammingPoints programmingPoints,
			GetUsersAction GetUsersAction = null)
		{
			// Init stores the services and fills every filter control; RefreshSearch,
			// BuildSeachFilter and the grid handlers depend on the sources and columns set up
			// here.
			m_oGetSelectedUsersAction = GetUsersAction;
			m_oData = DataAccess;
			m_oConfig = Config;
			m_oAppObject = appObject;
			m_oProgrammingPoints = programmingPoints;

			// Row striping colour comes from configuration.
			dgvSearchResults.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;

			m_dtClientInfo = m_oData.GetClientInformation(m_oAppObject.User.UserID, m_oAppObject.User.Manufacturer, (int)m_oAppObject.User.UserContext);

			// The blank row at index 0 gives both client combos a " " entry that BuildSeachFilter
			// turns into a null client filter.
			DataRow drBlank = m_dtClientInfo.NewRow();
			drBlank["ClientName"] = " ";
			drBlank["ClientIntegrationID"] = " ";
			m_dtClientInfo.Rows.InsertAt(drBlank, 0);

			cbClientName.DataSource = m_dtClientInfo;
			cbClientName.DisplayMember = "ClientName";
			cbClientName.ValueMember = "ClientName";
			cbClientName.Text = " ";

			// The ID combo gets a copy of the table, so each combo keeps its own position; two
			// combos bound to the same table in one binding context would move together.
			cbClientID.DataSource = m_dtClientInfo.Copy();
			cbClientID.DisplayMember = "ClientIntegrationID";
			cbClientID.ValueMember = "ClientIntegrationID";
			cbClientID.Text = " ";

			// These remain null when no IDataAccess is supplied, and the matching combos are then
			// left unbound.
			ShippingBranchList branches = null;
			ShippingZoneList shippingZones = null;
			TouchTimeDataList lstTouchTimeServices = null;
			TouchTimeDataList lstTouchTimeProblems = null;
			TouchTimeDataList lstTouchTimeComponents = null;

			m_oDataAccess = IDataAccess;
			// The programming-point calls read data access from the application object, so the
			// supplied instance is swapped in here and the previous one is restored after the
			// lookups.
			IDataAccess oldIDataAccess = appObject.DataAccess;
			appObject.DataAccess = m_oDataAccess;

			if (IDataAccess != null)
			{
				branches = m_oProgrammingPoints.GetShippingBranches(new GetShippingBranchesParameters(appObject) { UserIdList = null });

				// Walks backwards so that RemoveAt does not shift entries that have not been
				// checked yet; with 5 branches, removing index 3 leaves indices 0 to 2 untouched.
				for (int i = branches.Count - 1; i >= 0; i--)
				{
					if (!branches[i].IsActive)
					{
						branches.RemoveAt(i);
					}
				}

				// The branch combo is bound only further down, so at this point SelectedIndex is
				// -1 and the zones are requested for Guid.Empty.
				Guid branch = Guid.Empty;
				if (cboShipBranch.SelectedIndex > 0)
				{
					branch = (Guid) cboShipBranch.SelectedValue;
				}

				shippingZones = m_oProgrammingPoints.GetShippingZones(new GetShippingZonesParameters(m_oAppObject) { ShippingBranchID = branch });

				// Stays 0 when the user has no ImagingXP license entry; int.Parse throws if the
				// stored value is not an integer.
				int nXpLicenseId = 0;
				if (m_oAppObject.User.LicenseIDs[LicensedModules.ImagingXP.ToString()] != null)
				{
					nXpLicenseId = int.Parse(m_oAppObject.User.LicenseIDs[LicensedModules.ImagingXP.ToString()].Value);
				}

				// Three touch-time lists: the Parts context feeds the components combo and the
				// Events context feeds the problems combo.
				lstTouchTimeServices = IDataAccess.GetAllTouchTimeData(TouchTimesContext.Services, nXpLicenseId);
				lstTouchTimeComponents = IDataAccess.GetAllTouchTimeData(TouchTimesContext.Parts, nXpLicenseId);
				lstTouchTimeProblems = IDataAccess.GetAllTouchTimeData(TouchTimesContext.Events, nXpLicenseId);
			}

			appObject.DataAccess = oldIDataAccess;

			// A blank branch with Guid.Empty is placed first, so index 0 means "any branch" both
			// here and in cboShipBranch_SelectedIndexChanged.
			if (branches != null)
			{
				ShippingBranch shippingBranch = new ShippingBranch();
				shippingBranch.Name = " ";
				shippingBranch.ShippingBranchID = Guid.Empty;

				branches.Insert(0, shippingBranch);
				bindComboBox(cboShipBranch, branches, "Name", "ShippingBranchID");
			}

			if (shippingZones != null)
			{
				BindShipZoneComboBox(shippingZones);
			}

			// Each touch-time list gets a blank entry with ID 0 at the front; BuildSeachFilter
			// maps index 0 to a null filter instead of reading the ID.
			if (lstTouchTimeServices != null)
			{
				TouchTimeData firstService = new TouchTimeData();
				firstService.Name = " ";
				firstService.ID = 0;
				lstTouchTimeServices.Insert(0, firstService);
				bindComboBox(cboTouchTimeService, lstTouchTimeServices, "Name", "ID");
			}

			if (lstTouchTimeProblems != null)
			{
				TouchTimeData firstEntity = new TouchTimeData();
				firstEntity.Name = " ";
				firstEntity.ID = 0;
				lstTouchTimeProblems.Insert(0, firstEntity);
				bindComboBox(cboTouchTimeProblems, lstTouchTimeProblems, "Name", "ID");
			}

			if (lstTouchTimeComponents != null)
			{
				TouchTimeData firstComponent = new TouchTimeData();
				firstComponent.Name = " ";
				firstComponent.ID = 0;
				lstTouchTimeComponents.Insert(0, firstComponent);
				bindComboBox(cboTouchTimeComponents, lstTouchTimeComponents, "Name", "ID");
			}

			// Rate types are anonymous Name/Value objects headed by a blank with Value -1;
			// configured integers that are not defined in TouchTimeRateType are skipped.
			List<object> touchTimeRateTypes = new List<object>();
			touchTimeRateTypes.Add(new { Name = " ", Value = -1 });
			foreach (int nTouchTimeRateType in m_oAppObject.AppConfig.TouchTimeConfiguration.RateTypes)
			{
				if (Enum.IsDefined(typeof(TouchTimeRateType), nTouchTimeRateType))
				{
					TouchTimeRateType ttRate = (TouchTimeRateType)nTouchTimeRateType;
					touchTimeRateTypes.Add(new { Name = ttRate.ToString(), Value = (int)ttRate });
				}
			}
			bindComboBox(cboTouchTimeType, touchTimeRateTypes, "Name", "Value");

			// With the confirmation process enabled, Unconfirmed is added as an eighth choice;
			// both lists otherwise hold the same seven entries in the same order.
			if (m_oConfig.ConfirmationProcess)
			{
				QuoteAppointmentStatusValues = new[] {
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.All, " "),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Incomplete, "Appointments Remaining"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.NotCompleted, "No Completed Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Completed, "Only Completed Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Unscheduled, "Unscheduled Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.NotScheduled, "No Appointments Scheduled"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.CompletedApptAPLVersion, "Any Completed Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Unconfirmed, "Unconfirmed Appointments")
				};
			}
			else
			{
				QuoteAppointmentStatusValues = new[] {
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.All, " "),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Incomplete, "Appointments Remaining"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.NotCompleted, "No Completed Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Completed, "Only Completed Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Unscheduled, "Unscheduled Appointments"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.NotScheduled, "No Appointments Scheduled"),
					new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.CompletedApptAPLVersion, "Any Completed Appointments")
				};
			}


			// Wrapped in a BindingSource so the array of pairs can be bound; Value is the shown
			// text and Key the enum sent to the filter.
			cbQuoteAppointmentStatus.DataSource = new BindingSource(QuoteAppointmentStatusValues, null);
			cbQuoteAppointmentStatus.DisplayMember = "Value";
			cbQuoteAppointmentStatus.ValueMember = "Key";

			// A freshly built pair can select the existing entry because KeyValuePair is a struct
			// compared by value, so Unscheduled is the starting status.
			cbQuoteAppointmentStatus.SelectedItem = new KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>(AppointmentSearchFilter.QuoteAppointmentStatus.Unscheduled, "Unscheduled Appointments");


			// Service is added unconditionally; Install, Held Items and Return appear only when
			// their configuration flags are on, all after the -1 blank.
			AppointmentTypeValues = new List<KeyValuePair<int, string>>();
			AppointmentTypeValues.Add(new KeyValuePair<int, string>(-1, " "));
			if (m_oConfig.ShowInstallLines)
			{
				AppointmentTypeValues.Add(new KeyValuePair<int, string>((int)ResourceSchedulingClassLibrary.AppointmentType.Install, "Install"));
			}
			AppointmentTypeValues.Add(new KeyValuePair<int, string>((int)ResourceSchedulingClassLibrary.AppointmentType.Service, "Service"));
			if (m_oConfig.RetentionEnabled)
			{
				AppointmentTypeValues.Add(new KeyValuePair<int, string>((int)ResourceSchedulingClassLibrary.AppointmentType.HeldItems, "Held Items"));
			}
			if (m_oConfig.ReturnsAvailable)
			{
				AppointmentTypeValues.Add(new KeyValuePair<int, string>((int)ResourceSchedulingClassLibrary.AppointmentType.Return, "Return"));
			}

			cbAppointmentType.DataSource = new BindingSource(AppointmentTypeValues, null);
			cbAppointmentType.DisplayMember = "Value";
			cbAppointmentType.ValueMember = "Key";

			// Automatic columns are off, so the grid shows only the columns added in
			// ConfigureGridColumns and not one column per table column.
			dgvSearchResults.AutoGenerateColumns = false;
			m_bsDataGridViewBinding = new BindingSource();
			m_bsDataGridViewBinding.DataSource = m_dtSearchResults;
			dgvSearchResults.DataSource = m_bsDataGridViewBinding;

			// Without the confirmation process, the confirm button, the confirm menu item and the
			// view switcher are hidden.
			if (!m_oConfig.ConfirmationProcess)
			{
				tsbtnConfirm.Visible = false;
				tsmnuConfirm.Visible = false;
				tsDDView.Visible = false;
			}

			// by default we'll show the next 30 days scheduled shipments
			dtpShipDateFrom.Checked = true;
			// A search straight after Init therefore covers ship dates from today through 30 days
			// ahead.
			dtpShipDateFrom.Value = DateTime.Today;
			dtpShipDateTo.Checked = true;
			dtpShipDateTo.Value = DateTime.Today.AddDays(30);

			// Needs m_oConfig and the view menu check states, both of which are set by this point.
			ConfigureGridColumns();

			// We want to disable the buttons initally
			tsbtnEditServiceDetails.Enabled = false;

			// Created here, so UpdateCustomFilters and Clear depend on Init having run first.
			m_dCustomFilters = new Dictionary<string, string>();

			// loads the custom filter control if defined
			ABootstrapper cbs = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

			// With no custom UI framework, neither region is loaded and the standard date panel
			// stays visible.
			if (cbs != null)
			{
				// The filter region is loaded into customPanel; its view controls are docked to
				// the top of the panel.
				m_oRegionWrapper = cbs.LoadCustomRegion(customPanel, "CustomSearchFilterControlModule", new ResourceSchedulingCustomUIParameters { AppObject = m_oAppObject, UserID = m_oAppObject.User.UserID });

				if (m_oRegionWrapper != null)
				{
					foreach (Control ctrl in customPanel.Controls)
					{
						if (ctrl is ZALDETIA.CustomUIFramework.Views.IView)
						{
							ctrl.Dock = DockStyle.Top;
						}
					}

					// Region events carry filter dictionaries that UpdateCustomFilters merges into
					// m_dCustomFilters.
					m_oRegionWrapper.RegionEventAggregator.GetEvent<EventFromCustomToStdUIEvent>().Subscribe(args => UpdateCustomFilters(args));
				}


				// The date-range region is loaded into panelDateRange; its view controls are
				// anchored so they stretch with the panel's width.
				m_oDataRangeRegionWrapper = cbs.LoadCustomRegion(panelDateRange, "DatePanelRegion", new ResourceSchedulingCustomUIParameters { AppObject = m_oAppObject, UserID = m_oAppObject.User.UserID });
				if (m_oDataRangeRegionWrapper != null)
				{
					foreach (Control ctrl in panelDateRange.Controls)
					{
						if (ctrl is ZALDETIA.CustomUIFramework.Views.IView)
						{
							ctrl.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
						}
					}

					m_oDataRangeRegionWrapper.RegionEventAggregator.GetEvent<EventFromCustomToStdUIEvent>().Subscribe(args => UpdateCustomFilters(args));
				}

				// The custom filters rely on the date controls being present, so only the date panel is hidden.
				DatePanel.Visible = false;
			}
		}

		public void UpdateShippingBranchBySelectedUsers(List<string> userIds)
		{
			// Rebinds the branch list to the active branches for the given users, then tries to
			// put the earlier branch and zone selection back.
			m_aCurrentSelectedUserIds = userIds;

			// Both selections are read before rebinding, because binding a new source resets them.
			object oldLocationBranch = cboShipBranch.SelectedValue;
			object oldZone = cboShipZone.SelectedValue;

			ShippingBranchList branches = null;

			IDataAccess oldIDataAccess = m_oAppObject.DataAccess;
			m_oAppObject.DataAccess = m_oDataAccess;

			branches = m_oProgrammingPoints.GetShippingBranches(new GetShippingBranchesParameters(m_oAppObject) { UserIdList = userIds });

			m_oAppObject.DataAccess = oldIDataAccess;

			// Walks backwards for the same reason as in Init: RemoveAt must not shift entries that
			// are still unchecked.
			for (int i = branches.Count - 1; i >= 0; i--)
			{
				if (!branches[i].IsActive)
				{
					branches.RemoveAt(i);
				}
			}

			if (branches != null)
			{
				ShippingBranch shippingBranch = new ShippingBranch();
				shippingBranch.Name = " ";
				shippingBranch.ShippingBranchID = Guid.Empty;

				branches.Insert(0, shippingBranch);

				// Both handlers are detached so rebinding does not reload zones or publish zone
				// changes for intermediate selections.
				cboShipBranch.SelectedIndexChanged -= cboShipBranch_SelectedIndexChanged;
				cboShipZone.SelectedValueChanged -= cboShipZone_SelectedValueChanged;

				bindComboBox(cboShipBranch, branches, "Name", "ShippingBranchID");

				// The branch handler is reattached before the old branch is restored, so restoring
				// it reloads the zones for that branch while the zone handler is still detached.
				cboShipBranch.SelectedIndexChanged += cboShipBranch_SelectedIndexChanged;
				if (oldLocationBranch != null)
				{
					cboShipBranch.SelectedValue = oldLocationBranch;
				}

				// The zone handler is reattached last, so restoring the old zone publishes that
				// single zone change to the custom filter region.
				cboShipZone.SelectedValueChanged += cboShipZone_SelectedValueChanged;
				if (oldZone != null)
				{
					cboShipZone.SelectedValue = oldZone;
				}
			}
		}

		/// <summary>
		/// Ignores arguments that are not string dictionaries; existing keys are overwritten and no
		/// key is removed, so {A:1} followed by {A:2, B:3} leaves {A:2, B:3}.
		/// </summary>
		private void UpdateCustomFilters(object args)
		{
			if (args is Dictionary<string, string>)
			{
				foreach (KeyValuePair<string, string> filter in args as Dictionary<string, string>)
				{
					if (m_dCustomFilters.ContainsKey(filter.Key))
					{
						m_dCustomFilters[filter.Key] = filter.Value;
					}
					else
					{
						m_dCustomFilters.Add(filter.Key, filter.Value);
					}
				}
			}
		}

		/// <summary>
		/// Binds comboBox to any data source.
		/// </summary>
		/// <param name="comboBox">The combo box control to bind.</param>
		/// <param name="dataSource">An IList, IListSource or any object implementing the IEnumerable interface.</param>
		/// <param name="displayMember">A text that represents the member of the data source to display when the data-bound ComboBox control is drawn.</param>
		/// <param name="valueMember">A text that represents the member of the data source to stored in SelectedValue property.</param>
		private void bindComboBox(ComboBox comboBox, object dataSource, string displayMember, string valueMember)
		{
			// A null source leaves the combo untouched. Sorted is cleared so the list keeps its
			// source order, which keeps the inserted blank at index 0 where callers expect it.
			if (dataSource != null)
			{
				comboBox.Sorted = false;
				comboBox.DataSource = dataSource;
				comboBox.DisplayMember = displayMember;
				comboBox.ValueMember = valueMember;
			}
		}

		/// <summary>
		/// This method refreshes the data grid view based on any current search criteria.
		/// </summary>
		public void RefreshSearch()
		{
			// The running worker writes into the shared table, so it is cancelled first; its
			// completion handler sees the cancelled run and calls RefreshSearch again.
			if (bwSearchWorker.IsBusy)
			{
				// Cancel the running worker; its completion handler starts the search again.
				bwSearchWorker.CancelAsync();
				return;
			}
			Cursor = Cursors.WaitCursor;
			// The "results out of date" label is hidden at the start of each search.
			lblResultsDirty.Visible = false;

			// The filter is read from the controls before the table is cleared.
			AppointmentSearchFilter searchFilters = BuildSeachFilter();

			m_bLoadingSearchResults = true;

			// Lets clear out the datatable and prepare to get new info
			m_dtSearchResults.BeginLoadData();
			// Clear removes the rows but keeps the columns, so a QuoteNumberDisplay column added
			// by an earlier search stays in place.
			m_dtSearchResults.Clear();

			// The hook fills SearchResults in place, using the filter, the custom filters and the
			// configuration.
			RunResourceSchedulingSearchParameters runResourceSchedulingSearchParameters = new RunResourceSchedulingSearchParameters();
			runResourceSchedulingSearchParameters.ResourceSchedulingDataAccess = m_oData;
			runResourceSchedulingSearchParameters.Filters = searchFilters;
			runResourceSchedulingSearchParameters.CustomFilters = m_dCustomFilters;
			runResourceSchedulingSearchParameters.ResourceSchedulingConfig = m_oConfig;
			runResourceSchedulingSearchParameters.SearchResults = m_dtSearchResults;
			m_oProgrammingPoints.RunResourceSchedulingSearch(runResourceSchedulingSearchParameters);

			// Runs while data loading is still suspended, so the display-value pass over every row
			// also avoids per-row notifications.
			ModifySearchResults(m_dtSearchResults);

			m_dtSearchResults.EndLoadData();
			// The QuoteID of the first row the grid reports as selected after the reload;
			// SelectServiceLine then makes that row the current cell.
			Guid selectedQuote = Guid.Empty;
			if (dgvSearchResults.SelectedRows.Count > 0)
			{
				selectedQuote = (Guid)dgvSearchResults.SelectedRows[0].Cells["QuoteID"].Value;
			}
			if (selectedQuote != Guid.Empty)
			{// Trying to reselect the same quote we were on before refresh
				SelectServiceLine(selectedQuote);
			}

			// Notify listeners of the initial selection so the matching users can be highlighted.
			m_bLoadingSearchResults = false;
			// SelectionChanged skipped the user lookup during the reload, so one lookup is made
			// here with the final selection and the host's selected users.
			GetUsersToServiceQuoteResultsParameters getUsersToServiceQuoteResultsParameters = m_oProgrammingPoints.GetUsersToServiceQuote(new GetUsersToServiceQuoteParameters(m_oAppObject) { QuoteID = selectedQuote, UserIdList = m_oGetSelectedUsersAction?.Invoke() });

			// The event is raised only when the hook returned a user list and something is
			// subscribed.
			if (getUsersToServiceQuoteResultsParameters.UserIdList != null && MarkAvailableUsers != null)
			{// Highlight the users returned for the selected service quote.
				MarkAvailableUsers(getUsersToServiceQuoteResultsParameters.UserIdList);
			}

			// The cursor is restored before the background worker starts filling quote notes.
			Cursor = Cursors.Default;

			// Retrieve extra information after we have shown the results.
			bwSearchWorker.RunWorkerAsync();
		}

		public void ClearSelectedServiceQuote()
		{
			// Clearing a non-empty selection raises SelectionChanged, which sends Guid.Empty to
			// the user hook when no search is loading.
			dgvSearchResults.ClearSelection();
		}

		/// <summary>
		/// Builds the search filter from the current search controls.
		/// </summary>
		private ResourceSchedulingClassLibrary.AppointmentSearchFilter BuildSeachFilter()
		{
			// Each control maps to one filter field; blank entries become null, the All status or
			// Guid.Empty, depending on the field.
			AppointmentSearchFilter filters = new AppointmentSearchFilter();

			if (cbAppointmentType.SelectedItem != null)
			{
				// The key is cast to the nullable enum as it stands, so the blank entry sends -1
				// and not null.
				filters.AppointmentType = (ResourceSchedulingClassLibrary.AppointmentType?)((KeyValuePair<int, string>)cbAppointmentType.SelectedItem).Key;
			}

			if (cbQuoteAppointmentStatus.SelectedItem != null)
			{
				// The blank status entry carries QuoteAppointmentStatus.All.
				filters.QuoteApptStatus = ((KeyValuePair<AppointmentSearchFilter.QuoteAppointmentStatus, string>)cbQuoteAppointmentStatus.SelectedItem).Key;
			}

			filters.QuoteNumber = txtQuoteNumber.Text.Trim();

			// The client combos accept typed text; only the exact blank " " means "no client
			// filter".
			filters.ClientName = cbClientName.Text == " " ? null : cbClientName.Text;

			filters.ClientIntegration = cbClientID.Text == " " ? null : cbClientID.Text;

			// Ship dates count only while their pickers are visible and checked; when a custom
			// date region replaces DatePanel the pickers report not visible, and both stay null.
			filters.ShipFrom = dtpShipDateFrom.Visible && dtpShipDateFrom.Checked ? dtpShipDateFrom.Value : (DateTime?)null;
			filters.ShipTo = dtpShipDateTo.Visible && dtpShipDateTo.Checked ? dtpShipDateTo.Value : (DateTime?)null;

			// Appointment dates are cut to midnight with .Date, whereas ship dates are passed with
			// whatever time of day the picker holds.
			if (dtpAppointmentDateFrom.Checked)
			{
				filters.AppointmentFrom = dtpAppointmentDateFrom.Value.Date;
			}
			else
			{
				filters.AppointmentFrom = null;
			}

			if (dtpAppointmentDateTo.Checked)
			{
				filters.AppointmentTo = dtpAppointmentDateTo.Value.Date;
			}
			else
			{
				filters.AppointmentTo = null;
			}

			// This user ID will be used if the current user isn't a super user for any branch.
			// This limits the search to appointments for the current users only.
			if (!m_oAppObject.User.Manufacturer)
			{
				filters.UserID = m_oAppObject.User.UserID;
			}

			// Context is sent for every user, manufacturer or not.
			filters.UserContext = (int)m_oAppObject.User.UserContext;

			if (cboShipBranch.SelectedValue != null)
			{
				// From the combobox, the branch may be an empty guid only if the default value, ' ', we inserted into the comboBox is selected
				// otherwise we're doing an advanced brand ID search.
				filters.ShippingBranchID = (Guid)cboShipBranch.SelectedValue;
			}

			if (cboShipZone.SelectedValue != null)
			{
				// From the combobox, the zone may be an empty guid only if the default value, ' ', we inserted into the comboBox is selected
				// otherwise we're doing an advanced zone ID search.
				filters.ShippingZoneID = (Guid)cboShipZone.SelectedValue;
			}

			if (cboTouchTimeComponents.SelectedValue != null)
			{
				// From the combobox, the touch time may be zero only if the default value, ' ', we inserted into the comboBox is selected
				// otherwise we're doing an advanced service ID search.
				if (cboTouchTimeComponents.SelectedIndex == 0)
				{
					filters.TouchTimeComponentID = null;
				}
				else
				{
					filters.TouchTimeComponentID = (int)cboTouchTimeComponents.SelectedValue;
				}
			}

			// Same mapping as for components: index 0 is the inserted blank and gives null; any
			// other index passes its ID.
			if (cboTouchTimeProblems.SelectedValue != null)
			{
				if (cboTouchTimeProblems.SelectedIndex == 0)
				{
					filters.TouchTimeProblemID = null;
				}
				else
				{
					filters.TouchTimeProblemID = (int)cboTouchTimeProblems.SelectedValue;
				}
			}

			// The blank's Value of -1 never reaches the filter, because index 0 is turned into
			// null before SelectedValue is read.
			if (cboTouchTimeType.SelectedValue != null)
			{
				if (cboTouchTimeType.SelectedIndex == 0)
				{
					filters.TouchTimeRateTypeID = null;
				}
				else
				{
					filters.TouchTimeRateTypeID = (int)cboTouchTimeType.SelectedValue;
				}
			}

			// Same blank-to-null mapping for services.
			if (cboTouchTimeService.SelectedValue != null)
			{
				if (cboTouchTimeService.SelectedIndex == 0)
				{
					filters.TouchTimeServiceID = null;
				}
				else
				{
					filters.TouchTimeServiceID = (int)cboTouchTimeService.SelectedValue;
				}
			}

			return filters;
		}

		/// <summary>
		/// Modify the search results.
		/// </summary>
		private void ModifySearchResults(DataTable SearchResults)
		{
			// Quote numbers are displayed and sorted through the QuoteNumberDisplay column rather than QuoteNumber.
			if (!m_dtSearchResults.Columns.Contains("QuoteNumberDisplay"))
			{
				// Added only once; later searches clear rows, not columns, and reuse it.
				m_dtSearchResults.Columns.Add("QuoteNumberDisplay", typeof(ResourceSchedulingClassLibrary.QuoteNumberDisplay));
			}
			// Every row gets a QuoteNumberDisplay built from the text of its QuoteNumber cell.
			foreach (DataRow dRow in m_dtSearchResults.Rows)
			{
				dRow["QuoteNumberDisplay"] = new QuoteNumberDisplay(dRow["QuoteNumber"].ToString());
			}
			// A default sort is applied only when the view has none, so an existing sort is kept
			// across searches.
			if (string.IsNullOrEmpty(m_dtSearchResults.DefaultView.Sort))
			{
				m_dtSearchResults.DefaultView.Sort = "[QuoteNumberDisplay]";
			}

			// The hook receives the table and the custom filters and may hand back a different
			// table.
			ModifyResourceSchedulingSearchResultsParameters modifyResourceSchedulingSearchResultsParameters = new ModifyResourceSchedulingSearchResultsParameters();
			modifyResourceSchedulingSearchResultsParameters.SearchResults = m_dtSearchResults;
			modifyResourceSchedulingSearchResultsParameters.CustomFilters = m_dCustomFilters;
			m_oProgrammingPoints.ModifyResourceSchedulingSearchResults(modifyResourceSchedulingSearchResultsParameters);
			// Whatever table the hook returns is stored as the shared results table.
			m_dtSearchResults = modifyResourceSchedulingSearchResultsParameters.SearchResults;
		}

		/// <summary>
		/// Selects service line
		/// </summary>
		/// <param name="QuoteID">Service line to selected</param>
		public void SelectServiceLine(Guid QuoteID)
		{
			// Linear scan that stops at the first row whose QuoteID matches.
			foreach (DataGridViewRow dgvr in dgvSearchResults.Rows)
			{
				// Equals on the boxed cell value is true only for an equal Guid, so null or DBNull
				// cells never match.
				if (QuoteID.Equals(dgvr.Cells["QuoteID"].Value))
				{
					dgvr.Selected = true;
					// set current cell so that it shows up in the middle
					dgvSearchResults.CurrentCell = dgvr.Cells[dgvSearchResults.Columns.GetFirstColumn(DataGridViewElementStates.Visible).Index];
					break;
				}
			}
		}

		/// <summary>
		/// This method configures various grid columns.
		/// </summary>
		private void ConfigureGridColumns()
		{
			// Add order sets the initial column order. QuoteNumber holds the raw number hidden,
			// while QuoteNumberDisplay is the visible and sortable copy.
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeImageColumn("RushTiny", ResourceSchedulingResource.Strings.DgvColumnRush, true));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("QuoteNumber", ResourceSchedulingResource.Strings.DgvColumnQuoteHide, false));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("QuoteNumberDisplay", ResourceSchedulingResource.Strings.DgvColumnQuote, true));
			dgvSearchResults.Columns.Add(new DataGridViewEnumLookupColumn<QuoteStatus>("QuoteStatus", ResourceSchedulingResource.Strings.DgvColumnStatus));
			dgvSearchResults.Columns.Add(new DataGridViewEnumLookupColumn<ScheduledStatus>("ManufacturingStatus", ResourceSchedulingResource.Strings.DgvColumnMfgStatus));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("Weight", ResourceSchedulingResource.Strings.DgvColumnProductWeight, true));
			dgvSearchResults.Columns.Add(new DataGridViewEnumLookupColumn<ResourceSchedulingClassLibrary.AppointmentType>("ServiceType", ResourceSchedulingResource.Strings.DgvColumnService));

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ClientName", ResourceSchedulingResource.Strings.DgvColumnClient, true));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ClientIntegrationID", ResourceSchedulingResource.Strings.DgvColumnClientID, true));

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingName", ResourceSchedulingResource.Strings.DgvColumnShippingName, true));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingAddress1", ResourceSchedulingResource.Strings.DgvColumnShippingAddress1, true));
			// Standard-view columns start visible only while the standard view menu item is
			// checked.
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingZone", ResourceSchedulingResource.Strings.DgvColumnShippingZone, tsmnuStandardView.Checked));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingCity", ResourceSchedulingResource.Strings.DgvColumnShippingCity, true));

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShipDate", ResourceSchedulingResource.Strings.DgvColumnPlanShipDate, tsmnuStandardView.Checked));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingBranch", ResourceSchedulingResource.Strings.DgvColumnShippingBranch, tsmnuStandardView.Checked));

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("AppointmentDate", ResourceSchedulingResource.Strings.DgvColumnApptDate, true));

			// These conditional columns must follow the same configuration checks as
			// ShowHideColumnsBasedOnView, which looks them up by name and sets Visible on the
			// result.
			if (m_oConfig.ShowTouchTimes)
			{
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("MaxCrew", ResourceSchedulingResource.Strings.DgvColumnCrewSize, tsmnuStandardView.Checked));
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("MaxSkill", ResourceSchedulingResource.Strings.DgvColumnSkillLvl, tsmnuStandardView.Checked));
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("TouchTime", ResourceSchedulingResource.Strings.DgvColumnTouchTime, tsmnuStandardView.Checked));
			}

			if (m_oConfig.RetentionEnabled)
			{
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("UnscheduledHeldItems", ResourceSchedulingResource.Strings.DgvColumnHeldItems, tsmnuStandardView.Checked));
			}

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ScheduledTime", ResourceSchedulingResource.Strings.DgvColumnScheduled, tsmnuStandardView.Checked));

			if (m_oConfig.AppointmentLengthIgnoresCompletedTouchTimes)
			{
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("CompletedTouchTime", ResourceSchedulingResource.Strings.DgvColumnCompleted, tsmnuStandardView.Checked));
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("TimeRemaining", ResourceSchedulingResource.Strings.DgvColumnTimeRemaining, tsmnuStandardView.Checked));
			}
			else
			{
				dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("CompletedTime", ResourceSchedulingResource.Strings.DgvColumnCompleted, tsmnuStandardView.Checked));
			}

			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("HasPurchasedParts", ResourceSchedulingResource.Strings.DgvColumnPurchasedParts, tsmnuStandardView.Checked && m_oConfig.ShowPurchasedPartsColumn));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("UserName", ResourceSchedulingResource.Strings.DgvColumnUser, true));

			//Confirmation Columns
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingPhone", ResourceSchedulingResource.Strings.DgvColumnContactPhone, tsmnuConfirmationView.Checked));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingFax", ResourceSchedulingResource.Strings.DgvColumnContactFax, tsmnuConfirmationView.Checked));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("ShippingCustom3", ResourceSchedulingResource.Strings.DgvColumnContactCustomField3, tsmnuConfirmationView.Checked));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("DateRequested", ResourceSchedulingResource.Strings.DgvColumnDateRequested, tsmnuConfirmationView.Checked));
			// The configuration tells if a quote note should be present on the quote search results.
			if (m_oConfig.QuoteNoteConfigs != null)
			{
				// The position in QuoteNoteConfigs picks the column: entries 0 to 4 become
				// QuoteNote1 to QuoteNote5; with six configured notes, the sixth gets no column
				// here.
				for (int i = 0; i < m_oConfig.QuoteNoteConfigs.Count; i++)
				{
					QuoteNoteConfiguration qnc = m_oConfig.QuoteNoteConfigs[i];
					if (qnc.VisibleAtQuoteLevel)
					{
						string colName = null;
						switch (i)
						{
							case 0:
								colName = "QuoteNote1";
								break;
							case 1:
								colName = "QuoteNote2";
								break;
							case 2:
								colName = "QuoteNote3";
								break;
							case 3:
								colName = "QuoteNote4";
								break;
							case 4:
								colName = "QuoteNote5";
								break;
						}
						//Not all the columns may be visible.
						if (colName != null)
						{
							// Quote-note columns start hidden, and CustomizeGridColumns can make
							// them visible from the view settings.
							dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn(colName, qnc.Name, false));
						}
					}
				}
			}

			// Hidden columns read by code: NeedsConfirmation controls the confirm buttons, and
			// QuoteID identifies the quote for details, confirm, drag and selection.
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("NeedsConfirmation", ResourceSchedulingResource.Strings.DgvColumnNeedsConfirmation, false));
			dgvSearchResults.Columns.Add(DataGridViewHelper.MakeTextColumn("QuoteID", ResourceSchedulingResource.Strings.DgvColumnQuoteID, false));

			// The hook adds its own columns, using the current view for their visibility.
			m_oProgrammingPoints.ConfigureGridCustomColumns(dgvSearchResults, tsmnuStandardView.Checked);

			// Runs last so the configured names, order, widths and visibility also apply to the
			// hook's columns.
			CustomizeGridColumns();
		}

		/// <summary>
		/// This method configures grid columns' name, width, order and visibility from the config file. 
		/// Note: honors whether the column is shown/hidden in the current view (e.g standard/confirmation view)
		/// </summary>
		private void CustomizeGridColumns()
		{
			if (m_oConfig.ViewSetupSettings != null && m_oConfig.ViewSetupSettings.Count > 0)
			{
				// A copy is sorted by Order so the configuration list itself is not reordered.
				// List.Sort is not stable, so entries with equal Order may be applied in either
				// order.
				List<ResourceSchedulingViewSetup> settings = new List<ResourceSchedulingViewSetup>(m_oConfig.ViewSetupSettings);
				settings.Sort((ResourceSchedulingViewSetup v1, ResourceSchedulingViewSetup v2) => v1.Order.CompareTo(v2.Order));

				foreach (ResourceSchedulingViewSetup s in settings)
				{
					ResourceSchedulingSearchViews targetSearchView = tsmnuConfirmationView.Checked == true ? ResourceSchedulingSearchViews.Confirmation : ResourceSchedulingSearchViews.Standard;
					// Only apply the settings that is show in the current view.
					if ((s.SearchView & targetSearchView) == targetSearchView)
					{
						DataGridViewColumn column = null;
						// Figure out which grid column is configured
						column = dgvSearchResults.Columns[GetColumnNameForSearchColumn((ResourceSchedulingSearchColumn)s.SearchColumn.Value)];

						if (column == null)
						{
							// checks if this is a custom search column
							column = dgvSearchResults.Columns[m_oProgrammingPoints.GetColumnNameForCustomSearchColumn(s.SearchColumn)];
						}

						if (column != null)
						{
							/* We don't want to define the default name of the column, since the grid column may already have a languange specific name.
							 * Only change the column when a user wants to overwrite the name.
							 */
							if (!string.IsNullOrEmpty(s.Name))
							{
								column.HeaderText = s.Name;
							}

							if (s.Visible.HasValue)
							{
								column.Visible = s.Visible.Value;
							}

							if (s.Order >= 0)
							{
								//Make sure the order is in the range of the total number of columns (DisplayIndex is 0 based)
								column.DisplayIndex = s.Order < dgvSearchResults.Columns.Count ? s.Order : dgvSearchResults.Columns.Count - 1;
							}

							// A width of 0 or less keeps the current width.
							if (s.Width > 0)
							{
								column.Width = s.Width;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Gets grid column's name based on the search column that is defined in the config file.
		/// </summary>
		/// <param name="searchColumn">Search column name</param>
		/// <returns>Name of the column</returns>
		private string GetColumnNameForSearchColumn(ResourceSchedulingSearchColumn? searchColumn)
		{
			// Returns an empty string for null or unmapped values. Several names differ from their
			// enum: QuoteNumber maps to QuoteNumberDisplay, Rush to RushTiny, AppointmentType to
			// ServiceType, ProductWeight to Weight, and the Contact fields to Shipping columns.
			string name = string.Empty;
			if (searchColumn != null)
			{
				switch (searchColumn)
				{
					case ResourceSchedulingSearchColumn.AppointmentDates:
						name = "AppointmentDate";
						break;
					case ResourceSchedulingSearchColumn.AppointmentType:
						name = "ServiceType";
						break;
					case ResourceSchedulingSearchColumn.ClientIntegrationID:
						name = "ClientIntegrationID";
						break;
					case ResourceSchedulingSearchColumn.ClientName:
						name = "ClientName";
						break;
					case ResourceSchedulingSearchColumn.CompletedTime:
						name = "CompletedTime";
						break;
					case ResourceSchedulingSearchColumn.ContactCustom3:
						name = "ShippingCustom3";
						break;
					case ResourceSchedulingSearchColumn.ContactFax:
						name = "ShippingFax";
						break;
					case ResourceSchedulingSearchColumn.ContactPhone:
						name = "ShippingPhone";
						break;
					case ResourceSchedulingSearchColumn.HasPurchasedParts:
						name = "HasPurchasedParts";
						break;
					case ResourceSchedulingSearchColumn.HeldItems:
						name = "UnscheduledHeldItems";
						break;
					case ResourceSchedulingSearchColumn.MaxCrew:
						name = "MaxCrew";
						break;
					case ResourceSchedulingSearchColumn.MaxSkill:
						name = "MaxSkill";
						break;
					case ResourceSchedulingSearchColumn.QuoteNumber:
						name = "QuoteNumberDisplay";
						break;
					case ResourceSchedulingSearchColumn.QuoteStatus:
						name = "QuoteStatus";
						break;
					case ResourceSchedulingSearchColumn.ManufacturingStatus:
						name = "ManufacturingStatus";
						break;
					case ResourceSchedulingSearchColumn.ProductWeight:
						name = "Weight";
						break;
					case ResourceSchedulingSearchColumn.Rush:
						name = "RushTiny";
						break;
					case ResourceSchedulingSearchColumn.ScheduledTime:
						name = "ScheduledTime";
						break;
					case ResourceSchedulingSearchColumn.ShipDate:
						name = "ShipDate";
						break;
					case ResourceSchedulingSearchColumn.ShippingAddress1:
						name = "ShippingAddress1";
						break;
					case ResourceSchedulingSearchColumn.ShippingBranch:
						name = "ShippingBranch";
						break;
					case ResourceSchedulingSearchColumn.ShippingCity:
						name = "ShippingCity";
						break;
					case ResourceSchedulingSearchColumn.ShippingName:
						name = "ShippingName";
						break;
					case ResourceSchedulingSearchColumn.ShippingZone:
						name = "ShippingZone";
						break;
					case ResourceSchedulingSearchColumn.TouchTime:
						name = "TouchTime";
						break;
					case ResourceSchedulingSearchColumn.UserName:
						name = "UserName";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote1:
						name = "QuoteNote1";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote2:
						name = "QuoteNote2";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote3:
						name = "QuoteNote3";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote4:
						name = "QuoteNote4";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote5:
						name = "QuoteNote5";
						break;
					case ResourceSchedulingSearchColumn.QuoteNote6:
						name = "QuoteNote6";
						break;
					case ResourceSchedulingSearchColumn.TimeRemaining:
						name = "TimeRemaining";
						break;
					case ResourceSchedulingSearchColumn.DateRequested:
						name = "DateRequested";
						break;
				}
			}
			return name;
		}

		/// <summary>
		/// Validates user's search requests
		/// </summary>
		/// <returns>Returns true if validated, otherwise false</returns>
		public bool ValidateUserSearchParams()
		{
			// A filter is built only to test IsEmpty; for an empty filter any answer other than
			// Yes stops the search.
			if (BuildSeachFilter().IsEmpty)
			{
				//The user did not have any of the input fields filled out.  Warn them that the would be searching for a lot of data
				if (MessageBox.Show(this, ResourceSchedulingResource.Strings.EmptySearch, ResourceSchedulingResource.Strings.Search, MessageBoxButtons.YesNo) != DialogResult.Yes)
					return false;
			}

			return true;
		}

		/// <summary>
		/// This method shows/hide columns based on the current used view (e.g standard/confirmation view)
		/// </summary>
		private void ShowHideColumnsBasedOnView()
		{
			// Core columns are forced visible on each view switch; the rest follow the checked
			// view and the same configuration flags that ConfigureGridColumns used.
			dgvSearchResults.Columns["RushTiny"].Visible = true;
			dgvSearchResults.Columns["QuoteNumber"].Visible = true;
			dgvSearchResults.Columns["QuoteStatus"].Visible = true;
			dgvSearchResults.Columns["ServiceType"].Visible = true;
			dgvSearchResults.Columns["ClientName"].Visible = true;
			dgvSearchResults.Columns["ClientIntegrationID"].Visible = true;
			dgvSearchResults.Columns["ShippingCity"].Visible = true;
			dgvSearchResults.Columns["ShippingName"].Visible = true;
			dgvSearchResults.Columns["ShippingAddress1"].Visible = true;
			dgvSearchResults.Columns["UserName"].Visible = true;
			if (m_oConfig.ShowTouchTimes)
			{
				dgvSearchResults.Columns["MaxCrew"].Visible = tsmnuStandardView.Checked;
				dgvSearchResults.Columns["MaxSkill"].Visible = tsmnuStandardView.Checked;
				dgvSearchResults.Columns["TouchTime"].Visible = tsmnuStandardView.Checked;
			}
			if (m_oConfig.RetentionEnabled)
			{
				dgvSearchResults.Columns["UnscheduledHeldItems"].Visible = tsmnuStandardView.Checked;
			}
			dgvSearchResults.Columns["ScheduledTime"].Visible = tsmnuStandardView.Checked;
			if (m_oConfig.AppointmentLengthIgnoresCompletedTouchTimes)
			{
				dgvSearchResults.Columns["CompletedTouchTime"].Visible = tsmnuStandardView.Checked;
				dgvSearchResults.Columns["TimeRemaining"].Visible = tsmnuStandardView.Checked;
			}
			else
			{
				dgvSearchResults.Columns["CompletedTime"].Visible = tsmnuStandardView.Checked;
			}
			dgvSearchResults.Columns["ShipDate"].Visible = tsmnuStandardView.Checked;
			dgvSearchResults.Columns["HasPurchasedParts"].Visible = tsmnuStandardView.Checked;
			dgvSearchResults.Columns["ShippingZone"].Visible = tsmnuStandardView.Checked;
			dgvSearchResults.Columns["ShippingBranch"].Visible = tsmnuStandardView.Checked;

			//Confirmation Columns
			dgvSearchResults.Columns["NeedsConfirmation"].Visible = false;
			// QuoteID stays hidden in both views, but code still reads it.
			dgvSearchResults.Columns["QuoteID"].Visible = false;
			dgvSearchResults.Columns["ShippingPhone"].Visible = tsmnuConfirmationView.Checked;
			dgvSearchResults.Columns["ShippingFax"].Visible = tsmnuConfirmationView.Checked;
			dgvSearchResults.Columns["ShippingCustom3"].Visible = tsmnuConfirmationView.Checked;

			// The hook sets visibility for its own columns in the current view.
			m_oProgrammingPoints.ShowHideCustomColumnsBasedOnView(dgvSearchResults, tsmnuConfirmationView.Checked);

			// Configured overrides are applied again so they win over the defaults just set.
			CustomizeGridColumns();
		}

		/// <summary>
		/// Call by parent to cancel the background worker.
		/// </summary>
		public bool CancelSearchBackgroundWorker()
		{
			// Returns true only when a running worker was asked to cancel. The flag stops the
			// completion handler from restarting the search, and the worker stops at its next
			// per-row cancellation check.
			if (bwSearchWorker != null && bwSearchWorker.IsBusy)
			{
				m_CancelSearchFromParent = true;
				bwSearchWorker.CancelAsync();
				return true;
			}
			return false;
		}
		#endregion

		#region Control Events
		/// <summary>
		/// Searches based on the search criteria.
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void btnSearch_Click(object sender, EventArgs e)
		{
			// The search runs only if the filter is not empty or the user agrees to an unfiltered
			// search.
			if (ValidateUserSearchParams())
			{
				RefreshSearch();
			}
		}

		/// <summary>
		/// Event that will handle the drag over event
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_DragOver(object sender, DragEventArgs e)
		{
			// Every drag over the grid is shown with the Move effect, whatever data it carries.
			e.Effect = DragDropEffects.Move;
		}

		/// <summary>
		/// Event that will handle the mouse move event
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_MouseMove(object sender, MouseEventArgs e)
		{
			// A drag starts only while the left button is held and the pointer has left the
			// threshold box recorded at mouse-down.
			if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
			{
				// If the mouse moves outside the rectangle, start the drag.
				if (m_dragBoxFromMouseDown != Rectangle.Empty && !m_dragBoxFromMouseDown.Contains(e.X, e.Y))
				{
					// The drag data is the service info fetched for the QuoteID of the pressed
					// row, not of the selected row.
					dgvSearchResults.DoDragDrop(m_oData.GetServiceInfoForQuote((Guid)dgvSearchResults["QuoteID", m_iRowIndexFromMouseDown].Value, (int)m_oAppObject.User.UserContext), DragDropEffects.Move);
				}
			}
		}

		/// <summary>
		/// Event that will handle the mouse down event
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_MouseDown(object sender, MouseEventArgs e)
		{
			// Get the index of the item the mouse is below.
			m_iRowIndexFromMouseDown = dgvSearchResults.HitTest(e.X, e.Y).RowIndex;
			// With DragSize 4x4 and a press at (100, 50), the box is (98, 48, 4, 4); moving to
			// (103, 50) leaves it and starts the drag.
			if (m_iRowIndexFromMouseDown != -1)
			{
				// Remember the point where the mouse down occurred.
				// The DragSize indicates the size that the mouse can move before a drag event should be started.
				Size dragSize = SystemInformation.DragSize;

				// Create a rectangle using the DragSize, with the mouse position being
				// at the center of the rectangle.
				m_dragBoxFromMouseDown = new Rectangle(new Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize);
			}
			else
				m_dragBoxFromMouseDown = Rectangle.Empty;
		}

		/// <summary>
		/// Event that will handle a cell mouse down event
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
		{
			// Header clicks report row -1 and are ignored.
			if (e.RowIndex >= 0)
			{
				// A second press in a double-click opens the details dialog from the mouse-down
				// event itself.
				if (e.Button == MouseButtons.Left && e.Clicks == 2)
				{
					ShowDetails();
				}

				// A right-click first makes the clicked cell current, which selects its row, so
				// the context menu acts on that row.
				if (e.Button == MouseButtons.Right && e.ColumnIndex >= 0)
				{
					dgvSearchResults.Select();
					dgvSearchResults.CurrentCell = dgvSearchResults.Rows[e.RowIndex].Cells[e.ColumnIndex];
					// e.Location is relative to the cell, so adding the cell's origin gives grid
					// coordinates; a cell at (200, 40) clicked at (15, 8) shows the menu at (215,
					// 48).
					Point p = dgvSearchResults.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, true).Location;
					p.Offset(e.Location);

					this.cmsServiceLines.Show(dgvSearchResults, p);
				}
			}
		}

		/// <summary>
		/// Raised with user IDs from the hook after each search and on each selection change that
		/// happens outside a reload.
		/// </summary>
		public delegate void MarkAvailableUsersHandler(List<string> UserIDs);
		public event MarkAvailableUsersHandler MarkAvailableUsers;

		/// <summary>
		/// This handler handles the selection change event for the search results grid.
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_SelectionChanged(object sender, EventArgs e)
		{
			// Stays Guid.Empty when nothing is selected, and that value is still passed to the
			// user lookup below.
			Guid selectedQuoteID = Guid.Empty;
			if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count > 0)
			{
				// Only the first selected row decides which quote is sent to the user lookup.
				selectedQuoteID = (Guid)dgvSearchResults.SelectedRows[0].Cells["QuoteID"].Value;

				for (int i = 0; i < dgvSearchResults.SelectedRows.Count; i++)
				{
					if (dgvSearchResults.Columns.Contains("NeedsConfirmation"))
					{
						// Confirm stays enabled only while no selected row has NeedsConfirmation
						// equal to false. The first such row disables it and ends the scan. A null
						// or DBNull value counts as needing confirmation.
						if (dgvSearchResults.SelectedRows[i].Cells["NeedsConfirmation"].Value != null &&
							dgvSearchResults.SelectedRows[i].Cells["NeedsConfirmation"].Value != DBNull.Value &&
							(bool)dgvSearchResults.SelectedRows[i].Cells["NeedsConfirmation"].Value == false)
						{
							tsbtnConfirm.Enabled = false;
							tsmnuConfirm.Enabled = false;
							break;
						}
						else
						{
							tsbtnConfirm.Enabled = true;
							tsmnuConfirm.Enabled = true;
						}
					}
				}

				// Editing is enabled only for a single selected row, as ShowDetails opens just the
				// first one.
				if (dgvSearchResults.SelectedRows.Count == 1)
				{
					tsbtnEditServiceDetails.Enabled = true;
				}
				else
				{
					// We only allow editing service details from one row
					tsbtnEditServiceDetails.Enabled = false;
				}
			}
			else
			{
				// Without a selection, edit and both confirm actions are disabled.
				tsbtnEditServiceDetails.Enabled = false;
				tsbtnConfirm.Enabled = false;
				tsmnuConfirm.Enabled = false;
			}

			if (!m_bLoadingSearchResults)
			{// Notify listeners of the new selection so they know which users to highlight; skipped while results are loading.
				// The hook gets the selected quote and the host's selected users and returns the
				// users to highlight.
				GetUsersToServiceQuoteResultsParameters getUsersToServiceQuoteResultsParameters = m_oProgrammingPoints.GetUsersToServiceQuote(new GetUsersToServiceQuoteParameters(m_oAppObject) { QuoteID = selectedQuoteID, UserIdList = m_oGetSelectedUsersAction?.Invoke() });

				if (getUsersToServiceQuoteResultsParameters.UserIdList != null && MarkAvailableUsers != null)
				{// Highlight the users returned for the selected service quote.
					MarkAvailableUsers(getUsersToServiceQuoteResultsParameters.UserIdList);
				}
			}
		}

		/// <summary>
		/// Event that will handle the edit details tool strip menu click event
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void editDetailsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ShowDetails();
		}

		/// <summary>
		/// This method is to show service line's detail dialog.
		/// </summary>
		private void ShowDetails()
		{
			// Only the first selected row is opened.
			if (dgvSearchResults.SelectedRows.Count > 0)
			{
				ServiceDetail sd = null;
				// The finally block restores the cursor even if fetching service info or building
				// the dialog throws; the exception still propagates.
				try
				{
					Cursor = System.Windows.Forms.Cursors.WaitCursor;

					// The license ID is read the same way as in Init: 0 without an ImagingXP
					// entry.
					int nResourceSchedulingLicenseId = 0;
					if (m_oAppObject.User.LicenseIDs[LicensedModules.ImagingXP.ToString()] != null)
					{
						nResourceSchedulingLicenseId = int.Parse(m_oAppObject.User.LicenseIDs[LicensedModules.ImagingXP.ToString()].Value);
					}
					sd = new ServiceDetail(m_oData.GetServiceInfoForQuote((Guid)dgvSearchResults.SelectedRows[0].Cells["QuoteID"].Value, (int)m_oAppObject.User.UserContext),
											m_oData,
											m_oConfig,
											nResourceSchedulingLicenseId,
											this.ParentForm.Icon,
											m_oAppObject,
											m_oProgrammingPoints);
				}
				finally
				{
					Cursor = System.Windows.Forms.Cursors.Default;
				}

				// Reached only when the try block completed, so sd is set here.
				if (sd.ShowDialog() == DialogResult.OK)
				{
					// After an OK the results are refreshed, which can prompt again if the filter
					// is empty.
					if (ValidateUserSearchParams())
					{
						RefreshSearch();
					}
				}
			}
		}

		/// <summary>
		/// When standard view is clicked
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void tsmnuStandardView_Click(object sender, EventArgs e)
		{
			// The two view items are kept mutually exclusive by hand because column visibility
			// reads their Checked state.
			tsmnuStandardView.Checked = true;
			tsmnuConfirmationView.Checked = false;

			ShowHideColumnsBasedOnView();
		}

		/// <summary>
		/// When confirmation view is clicked
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void tsmnuConfirmationView_Click(object sender, EventArgs e)
		{
			tsmnuConfirmationView.Checked = true;
			tsmnuStandardView.Checked = false;

			ShowHideColumnsBasedOnView();
		}

		/// <summary>
		/// When confirm service is clicked
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void tsbtnConfirm_Click(object sender, EventArgs e)
		{
			ConfirmQuotes();
		}

		/// <summary>
		/// Edit service details when Edit Service Details toolstrip button is clicked.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void tsbtnEditServiceDetails_Click(object sender, EventArgs e)
		{
			// Guards the toolbar path in case selection changed after the button state was last
			// set.
			if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count == 1)
			{
				ShowDetails();
			}
			else
			{
				MessageBox.Show(ResourceSchedulingResource.Strings.OnlyOneRecordCanBeEditedAtATime, ResourceSchedulingResource.Strings.ServiceDetails, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}

		}

		/// <summary>
		/// When confirm service is clicked via shortcut menu
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void tsmnuConfirm_Click(object sender, EventArgs e)
		{
			ConfirmQuotes();
		}

		/// <summary>
		/// Confirm service(s)
		/// </summary>
		private void ConfirmQuotes()
		{
			// IDs and quote numbers are joined with commas in selected-row order; two rows give
			// "idA,idB" and "Q1,Q2".
			if (dgvSearchResults.SelectedRows != null && dgvSearchResults.SelectedRows.Count > 0)
			{
				StringBuilder strIDs = new StringBuilder();
				StringBuilder strQuoteNumbers = new StringBuilder();

				for (int i = 0; i < dgvSearchResults.SelectedRows.Count; i++)
				{
					if (strIDs.Length > 0)
					{
						strIDs.Append(",");
					}
					// A Guid's ToString gives its hyphenated form.
					strIDs.Append(dgvSearchResults.SelectedRows[i].Cells["QuoteID"].Value.ToString());

					if (strQuoteNumbers.Length > 0)
					{
						strQuoteNumbers.Append(",");
					}
					strQuoteNumbers.Append(dgvSearchResults.SelectedRows[i].Cells["QuoteNumber"].Value.ToString());
				}

				// The prompt lists the quote numbers, while the update call receives the
				// comma-separated quote IDs and the current user.
				if (MessageBox.Show(ResourceSchedulingResource.Strings.DoYouWantToConfirmTheFollowingQuotes +
							Environment.NewLine + strQuoteNumbers.ToString(),
							ResourceSchedulingResource.Strings.ConfirmService, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				{
					m_oData.UpdateConfirmedByForQuotes(strIDs.ToString(), m_oAppObject.User.UserID);

					// The refresh after confirming goes through the same empty-filter check as a
					// normal search.
					if (ValidateUserSearchParams())
					{
						RefreshSearch();
					}
				}
			}
		}


		/// <summary>
		/// Converts a value vefore it's displayed in the grid
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void dgvSearchResults_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
		{
			// Only a byte value of 1 shows the rush image; 0, DBNull, or a 1 stored as another
			// numeric type shows the blank image.
			if (e.ColumnIndex == dgvSearchResults.Columns["RushTiny"].Index)
			{
				if (e.Value is byte && (byte)e.Value == 1)
				{
					e.Value = Properties.Resources.XpRushSmall;
				}
				else
				{
					e.Value = Properties.Resources.Blank;
				}
			}
			else if (e.ColumnIndex == dgvSearchResults.Columns["Weight"].Index)
			{
				// The tooltip is attached when each Weight cell is formatted, so only rows that
				// get formatted carry it.
				dgvSearchResults.Rows[e.RowIndex].Cells["Weight"].ToolTipText = ResourceSchedulingResource.Strings.TotalProductWeightForAllServiceLines;
			}
		}

		/// <summary>
		/// Event that will handle the index changed event for the client info combo box.
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void cbClientName_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Finds the first client row with this name and copies its integration ID into the ID
			// combo; a name not in the list gives " ", the blank row's value.
			if (cbClientName.Items.Count > 0)
			{
				string strClientID = ' '.ToString();
				string strClientName = cbClientName.Text;
				foreach (DataRow dr in m_dtClientInfo.Rows)
				{
					if (dr["ClientName"].ToString() == strClientName)
					{
						strClientID = dr["ClientIntegrationID"].ToString();
						break;
					}
				}

				// Setting the text only when it differs stops the two client handlers from
				// triggering each other without end: the other handler finds a match and makes no
				// change.
				if (cbClientID.Text != strClientID)
				{
					cbClientID.Text = strClientID;
				}
			}
		}

		/// <summary>
		/// Event that will handle the index changed event for the client info combo box.
		/// </summary>
		/// <param name="sender">The reference to the object that raised the event.</param>
		/// <param name="e">Caches information about the event.</param>
		private void cbClientID_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Mirror of the name handler: the first row with this integration ID supplies the
			// name, otherwise " ".
			if (cbClientID.Items.Count > 0)
			{
				string strClientName = ' '.ToString();
				string strClientID = cbClientID.Text;
				foreach (DataRow dr in m_dtClientInfo.Rows)
				{
					if (dr["ClientIntegrationID"].ToString() == strClientID)
					{
						strClientName = dr["ClientName"].ToString();
						break;
					}
				}

				if (cbClientName.Text != strClientName)
				{
					cbClientName.Text = strClientName;
				}
			}
		}

		delegate void SetColumnSortModeDelegate(DataGridViewColumnSortMode sortMode);

		/// <summary>
		/// Sets the column sort mode for all the columns in the Data Grid view
		/// </summary>
		/// <param name="sortMode"></param>
		private void SetColumnSortMode(DataGridViewColumnSortMode sortMode)
		{
			// Headers get a copy of the grid's default style, shown in slate grey when sorting is
			// turned off.
			DataGridViewCellStyle defaultStyle = new DataGridViewCellStyle(dgvSearchResults.DefaultCellStyle);

			if (sortMode == DataGridViewColumnSortMode.NotSortable)
				defaultStyle.ForeColor = Color.SlateGray;

			foreach (DataGridViewColumn col in dgvSearchResults.Columns)
			{
				// We'll set the sort mode to none while we're editing because sorting
				// can cause a crash if a value becomes null before it is saved.
				col.SortMode = sortMode;
				// The same style object is assigned to every header cell.
				col.HeaderCell.Style = defaultStyle;
			}
		}

		/// <summary>
		/// Loads the quote notes for the search results in the background when a quote note column is configured.
		/// The background worker doesn't run on the UI thread.  If any changes that affect the search results from this
		/// custom business logic are called on the background thread, it may not be threadsafe.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void bwSearchWorker_DoWork(object sender, DoWorkEventArgs e)
		{
			// Runs on a worker thread. Quote notes are loaded only when some view setting, in any
			// view, names a QuoteNote column.
			bool bRefreshMoreData = false;

			if (m_oConfig.ViewSetupSettings != null && m_oConfig.ViewSetupSettings.Count > 0)
			{
				foreach (ResourceSchedulingViewSetup s in m_oConfig.ViewSetupSettings)
				{
					ResourceSchedulingSearchColumn col = (ResourceSchedulingSearchColumn)s.SearchColumn.Value;
					if (col == ResourceSchedulingSearchColumn.QuoteNote1 ||
						col == ResourceSchedulingSearchColumn.QuoteNote2 ||
						col == ResourceSchedulingSearchColumn.QuoteNote3 ||
						col == ResourceSchedulingSearchColumn.QuoteNote4 ||
						col == ResourceSchedulingSearchColumn.QuoteNote5 ||
						col == ResourceSchedulingSearchColumn.QuoteNote6)
					{
						bRefreshMoreData = true;
						break;
					}
				}
			}

			// Rows are sent in batches of 10: with 25 rows, batches of 10, 10 and 5; with 20 rows,
			// the second batch empties the dictionary and no final call is made.
			if (bRefreshMoreData && m_dtSearchResults != null && m_dtSearchResults.Rows != null && m_dtSearchResults.Rows.Count > 0)
			{
				/*
				 * Bug 19740 - Fill in more data without waiting for all the data to show up in the datagrid.
				 * Keep track of all the rows in the loop that we are about to access.  Also, track how frequently we're going
				 * to access the line quotes to call the 'GetQuoteNotesForQuotes' data access procedure, so we can pass in the right
				 * number of line quotes to minimize no data gaps in the datagrid.
				 */
				int intLoopStopCount = 10; //Set this at the intLoopCount to the number of quotes we want to hit to have more data present.
				int intLoopCount = 1;
				// Keyed by QuoteID, so the same QuoteID twice within one batch makes Add throw,
				// and the worker ends with an error instead of a cancellation.
				Dictionary<Guid, DataRow> dictQuotesWithDataRows = new Dictionary<Guid, DataRow>();
				foreach (DataRow dr in m_dtSearchResults.Rows)
				{
					// Cancellation is checked before each row, so a cancelled run leaves notes
					// filled only for the batches already sent.
					if (bwSearchWorker.CancellationPending)
					{
						e.Cancel = true;
						return;
					}
					// The tenth row joins the batch before the flush, then the count restarts at
					// 1.
					if (intLoopCount == intLoopStopCount)
					{
						//Call the code to fill in the data for this many rows.
						dictQuotesWithDataRows.Add((Guid)dr["QuoteID"], dr);
						UpdateDataRowsWithQuoteNotes(dictQuotesWithDataRows);
						intLoopCount = 1;
						dictQuotesWithDataRows.Clear();
					}
					else
					{
						//We still haven't reached the point where we need to add data to the rows.
						dictQuotesWithDataRows.Add((Guid)dr["QuoteID"], dr);
						intLoopCount++;
					}
				}
				// A count above 1 means a partial batch is still waiting.
				if (intLoopCount > 1)
				{
					//We still have more rows to update.
					UpdateDataRowsWithQuoteNotes(dictQuotesWithDataRows);
				}
			}
			// A cancel requested after the loop still marks the run as cancelled, so the
			// completion handler treats it like an interrupted run.
			e.Cancel = bwSearchWorker.CancellationPending;
		}

		/// <summary>
		/// Updates the datarows specificed by the sql query call GetQuoteNotesForQuotes.  Datarows have to passed in as
		/// a parameter into the dictionary because we don't know how many rows at a time we're going to select 
		/// and we don't know how often we're going to hit the database (can't redo this code to check for a click on the
		/// datagrid by the user)
		/// </summary>
		private void UpdateDataRowsWithQuoteNotes(Dictionary<Guid, DataRow> quoteIDsWithRows)
		{
			// Comments and whitespace are skipped so the successive ReadElementString calls land
			// on consecutive elements.
			XmlReaderSettings settings = new XmlReaderSettings();
			settings.IgnoreComments = true;
			settings.IgnoreWhitespace = true;

			// One data call per batch returns each quote's notes as an XML string.
			Dictionary<Guid, string> dictQuoteIDsWithXMLNotesString = m_oData.GetQuoteNotesForQuotes(new List<Guid>(quoteIDsWithRows.Keys));
			if (dictQuoteIDsWithXMLNotesString != null && dictQuoteIDsWithXMLNotesString.Count > 0)
			{
				//Now, parse the XML to get the data for every column we want.
				foreach (Guid quoteID in quoteIDsWithRows.Keys)
				{
					Dictionary<int, string> dictQuoteNoteNumberToNotes = new Dictionary<int, string>();
					// Quotes missing from the result keep their current note cells.
					if (dictQuoteIDsWithXMLNotesString.ContainsKey(quoteID))
					{
						using (XmlReader reader = XmlReader.Create(new StringReader(dictQuoteIDsWithXMLNotesString[quoteID]), settings))
						{
							// Reads from the first note1 element on; the five elements after it
							// are taken by position with their names unchecked, and
							// ReadElementString throws an XmlException if the reader is not on an
							// element.
							if (reader.ReadToFollowing("note1"))
							{
								//Read all 6 notes
								string tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(1, tmpString);
								tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(2, tmpString);
								tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(3, tmpString);
								tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(4, tmpString);
								tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(5, tmpString);
								tmpString = reader.ReadElementString();
								dictQuoteNoteNumberToNotes.Add(6, tmpString);
							}
						}
						// A string without a note1 element leaves that row unchanged.
						if (dictQuoteNoteNumberToNotes.Count == 0)
						{
							continue;
						}
						//Now, update the datatable that will be used in the datagrid.
						m_bsDataGridViewBinding.RaiseListChangedEvents = false;
						// Only note columns named in the view settings are written, each with the
						// note at the matching position.
						foreach (ResourceSchedulingViewSetup s in m_oConfig.ViewSetupSettings)
						{
							ResourceSchedulingSearchColumn col = (ResourceSchedulingSearchColumn)s.SearchColumn.Value;
							if (col == ResourceSchedulingSearchColumn.QuoteNote1)
							{
								quoteIDsWithRows[quoteID]["QuoteNote1"] = dictQuoteNoteNumberToNotes[1];
							}
							else if (col == ResourceSchedulingSearchColumn.QuoteNote2)
							{
								quoteIDsWithRows[quoteID]["QuoteNote2"] = dictQuoteNoteNumberToNotes[2];
							}
							else if (col == ResourceSchedulingSearchColumn.QuoteNote3)
							{
								quoteIDsWithRows[quoteID]["QuoteNote3"] = dictQuoteNoteNumberToNotes[3];
							}
							else if (col == ResourceSchedulingSearchColumn.QuoteNote4)
							{
								quoteIDsWithRows[quoteID]["QuoteNote4"] = dictQuoteNoteNumberToNotes[4];
							}
							else if (col == ResourceSchedulingSearchColumn.QuoteNote5)
							{
								quoteIDsWithRows[quoteID]["QuoteNote5"] = dictQuoteNoteNumberToNotes[5];
							}
							else if (col == ResourceSchedulingSearchColumn.QuoteNote6)
							{
								quoteIDsWithRows[quoteID]["QuoteNote6"] = dictQuoteNoteNumberToNotes[6];
							}
						}
						m_bsDataGridViewBinding.RaiseListChangedEvents = true;
					}
				}
			}
		}

		private void bwSearchWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			// Shows the loading bar at the reported percentage.
			tspbOnDemandLoading.Visible = true;
			tspbOnDemandLoading.Value = e.ProgressPercentage;
		}

		private void bwSearchWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			// A cancelled run restarts the search unless the cancel came from the parent; a
			// finished run hides the loading bar.
			if (e.Cancelled)
			{
				//Only if this refresh was from the dgv, refresh the results
				if (!m_CancelSearchFromParent)
				{
					RefreshSearch();
				}
			}
			else
			{
				tspbOnDemandLoading.Visible = false;
			}

			// Listeners are told the worker ended whether it finished, was cancelled or failed.
			if (SearchBackgroundWorkerCompleted != null)
			{
				SearchBackgroundWorkerCompleted();
			}
		}

		public delegate void OnSearchBackgroundWorkerCompleted();
		public event OnSearchBackgroundWorkerCompleted SearchBackgroundWorkerCompleted;

		private void tsbtnClear_Click(object sender, EventArgs e)
		{
			// Index 0 is the blank entry in each combo. Setting it raises the usual handlers, so
			// the client combos resync and the branch change reloads the zones for Guid.Empty.
			txtQuoteNumber.Text = string.Empty;

			cbAppointmentType.SelectedIndex = 0;

			cbClientID.SelectedIndex = 0;

			cbClientName.SelectedIndex = 0;

			cboShipBranch.SelectedIndex = 0;
			// The zone list can be empty, so index 0 is set only when it exists.
			if (cboShipZone.Items != null && cboShipZone.Items.Count > 0)
			{
				cboShipZone.SelectedIndex = 0;
			}

			// Index 0 is the All status, not the Unscheduled status that Init selects.
			cbQuoteAppointmentStatus.SelectedIndex = 0;

			// clear the date picker to today, the default value.
			dtpShipDateFrom.Value = DateTime.Today;
			// Unlike Init, both ship dates reset to today, and the pickers are then unchecked so
			// no date filter applies.
			dtpShipDateTo.Value = DateTime.Today;

			// clear the date picker to today, the default value.
			dtpAppointmentDateFrom.Value = DateTime.Today;
			dtpAppointmentDateTo.Value = DateTime.Today;

			// uncheck all the date cbs
			dtpShipDateFrom.Checked = false;
			dtpShipDateTo.Checked = false;

			dtpAppointmentDateFrom.Checked = false;
			dtpAppointmentDateTo.Checked = false;

			cboTouchTimeService.SelectedIndex = 0;
			cboTouchTimeProblems.SelectedIndex = 0;
			cboTouchTimeComponents.SelectedIndex = 0;
			cboTouchTimeType.SelectedIndex = 0;

			if (m_oRegionWrapper != null)
			{
				// Each loaded region is told to clear its content before the stored custom filters
				// are emptied.
				m_oRegionWrapper.RegionEventAggregator.GetEvent<EventClearContentEvent>().Publish(null);
			}
			if (m_oDataRangeRegionWrapper != null)
			{
				m_oDataRangeRegionWrapper.RegionEventAggregator.GetEvent<EventClearContentEvent>().Publish(null);
			}
			m_dCustomFilters.Clear();
		}

		private void cboShipZone_SelectedValueChanged(object sender, EventArgs e)
		{
			// Only the custom filter region receives zone changes; without it the handler does
			// nothing.
			if (m_oRegionWrapper != null)
			{
				Guid shippingZoneID = Guid.Empty;

				// Any selected value that is not blank text is cast to a Guid; the blank zone
				// carries Guid.Empty.
				if (cboShipZone.SelectedValue != null && !string.IsNullOrWhiteSpace(cboShipZone.SelectedValue.ToString()))
				{
					shippingZoneID = (Guid)cboShipZone.SelectedValue;
				}

				// The region receives the zone and the user IDs last given to
				// UpdateShippingBranchBySelectedUsers.
				ResourceSchedulingCustomUIParameters crp = new ResourceSchedulingCustomUIParameters { ShippingZoneID = shippingZoneID, CurrentSelectedUserIDs = m_aCurrentSelectedUserIds };

				m_oRegionWrapper.RegionEventAggregator.GetEvent<EventFromStdUIToCustomEvent>().Publish(crp);
			}
		}

		private void cbAppointmentType_SelectedValueChanged(object sender, EventArgs e)
		{
			if (cbAppointmentType.SelectedItem != null)
			{
				// Touch-time filters are disabled when the selected entry's label is "Return"; the
				// test compares display text, not the key.
				gbTouchTime.Enabled = ((KeyValuePair<int, string>)cbAppointmentType.SelectedItem).Value != "Return";

				// Touch-time choices reset on each type change. Init binds these combos before the
				// appointment-type combo, so the first call from binding finds their blank entries
				// in place.
				cboTouchTimeComponents.SelectedIndex = 0;
				cboTouchTimeProblems.SelectedIndex = 0;
				cboTouchTimeService.SelectedIndex = 0;
				cboTouchTimeType.SelectedIndex = 0;
			}
		}

		private void cboShipBranch_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Index 0 is the blank branch, so zones are then requested for Guid.Empty.
			Guid branch = Guid.Empty;
			if (cboShipBranch.SelectedIndex > 0)
			{
				// From the combobox, the branch may be an empty guid only if the default value, ' ', we inserted into the comboBox is selected
				// otherwise we're doing an add branches.
				branch = (Guid)cboShipBranch.SelectedValue;
			}

			// Zones for the selected branch with no user restriction; a null result clears the
			// zone items instead.
			ShippingZoneList shippingZones = m_oProgrammingPoints.GetShippingZones(new GetShippingZonesParameters(m_oAppObject) { ShippingBranchID = branch, UserIdList = null });

			if (shippingZones != null)
			{
				BindShipZoneComboBox(shippingZones);
			}
			else
			{
				cboShipZone.Items.Clear();
			}
		}

		private void BindShipZoneComboBox(ShippingZoneList alShippingZones)
		{
			// The blank zone is inserted into the caller's list itself before binding.
			ShippingZone shippingZone = new ShippingZone();
			shippingZone.Name = " ";
			shippingZone.ShippingZoneID = Guid.Empty;

			alShippingZones.Insert(0, shippingZone);

			bindComboBox(cboShipZone, alShippingZones, "Name", "ShippingZoneID");
		}
		#endregion

		#region Component Designer generated code
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			// Designer components such as the tooltip and context menu are disposed here;
			// base.Dispose disposes the child controls.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdvancedServiceQuoteSearchControl));
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.panel1 = new System.Windows.Forms.Panel();
			this.gbTouchTime = new System.Windows.Forms.GroupBox();
			this.cboTouchTimeType = new System.Windows.Forms.ComboBox();
			this.lblTouchTimeType = new System.Windows.Forms.Label();
			this.cboTouchTimeComponents = new System.Windows.Forms.ComboBox();
			this.lblTouchTimeComponents = new System.Windows.Forms.Label();
			this.cboTouchTimeProblems = new System.Windows.Forms.ComboBox();
			this.lblTouchTimeProblems = new System.Windows.Forms.Label();
			this.cboTouchTimeService = new System.Windows.Forms.ComboBox();
			this.lblTouchTimeService = new System.Windows.Forms.Label();
			this.panelDateRange = new System.Windows.Forms.Panel();
			this.DatePanel = new System.Windows.Forms.Panel();
			this.grpShipDate = new System.Windows.Forms.GroupBox();
			this.lblShipDateFrom = new System.Windows.Forms.Label();
			this.lblShipDateTo = new System.Windows.Forms.Label();
			this.dtpShipDateFrom = new System.Windows.Forms.DateTimePicker();
			this.dtpShipDateTo = new System.Windows.Forms.DateTimePicker();
			this.grpAppointmentDate = new System.Windows.Forms.GroupBox();
			this.lblApptDateFrom = new System.Windows.Forms.Label();
			this.lblApptDateTo = new System.Windows.Forms.Label();
			this.dtpAppointmentDateFrom = new System.Windows.Forms.DateTimePicker();
			this.dtpAppointmentDateTo = new System.Windows.Forms.DateTimePicker();
			this.customPanel = new System.Windows.Forms.Panel();
			this.panel2 = new System.Windows.Forms.Panel();
			this.cboShipBranch = new System.Windows.Forms.ComboBox();
			this.lblClientName = new System.Windows.Forms.Label();
			this.lblClientID = new System.Windows.Forms.Label();
			this.txtQuoteNumber = new System.Windows.Forms.TextBox();
			this.lblService = new System.Windows.Forms.Label();
			this.lblQuoteNumber = new System.Windows.Forms.Label();
			this.cbAppointmentType = new System.Windows.Forms.ComboBox();
			this.cboShipZone = new System.Windows.Forms.ComboBox();
			this.lblStatus = new System.Windows.Forms.Label();
			this.lblShipZone = new System.Windows.Forms.Label();
			this.cbQuoteAppointmentStatus = new System.Windows.Forms.ComboBox();
			this.cbClientName = new System.Windows.Forms.ComboBox();
			this.lblShipBranch = new System.Windows.Forms.Label();
			this.cbClientID = new System.Windows.Forms.ComboBox();
			this.tsSearch = new System.Windows.Forms.ToolStrip();
			this.btnSearch = new System.Windows.Forms.ToolStripButton();
			this.tsbtnClear = new System.Windows.Forms.ToolStripButton();
			this.lblResultsDirty = new System.Windows.Forms.ToolStripLabel();
			this.dgvSearchResults = new System.Windows.Forms.DataGridView();
			this.tsSearchResults = new System.Windows.Forms.ToolStrip();
			this.tsbtnConfirm = new System.Windows.Forms.ToolStripButton();
			this.tsbtnEditServiceDetails = new System.Windows.Forms.ToolStripButton();
			this.tsDDView = new System.Windows.Forms.ToolStripDropDownButton();
			this.tsmnuStandardView = new System.Windows.Forms.ToolStripMenuItem();
			this.tsmnuConfirmationView = new System.Windows.Forms.ToolStripMenuItem();
			this.tspbOnDemandLoading = new System.Windows.Forms.ToolStripProgressBar();
			this.cmsServiceLines = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.tsmnuConfirm = new System.Windows.Forms.ToolStripMenuItem();
			this.editDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.bwSearchWorker = new System.ComponentModel.BackgroundWorker();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.panel1.SuspendLayout();
			this.gbTouchTime.SuspendLayout();
			this.DatePanel.SuspendLayout();
			this.grpShipDate.SuspendLayout();
			this.grpAppointmentDate.SuspendLayout();
			this.panel2.SuspendLayout();
			this.tsSearch.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).BeginInit();
			this.tsSearchResults.SuspendLayout();
			this.cmsServiceLines.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitContainer1
			// 
			resources.ApplyResources(this.splitContainer1, "splitContainer1");
			this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			resources.ApplyResources(this.splitContainer1.Panel1, "splitContainer1.Panel1");
			this.splitContainer1.Panel1.Controls.Add(this.panel1);
			this.splitContainer1.Panel1.Controls.Add(this.panelDateRange);
			this.splitContainer1.Panel1.Controls.Add(this.DatePanel);
			this.splitContainer1.Panel1.Controls.Add(this.customPanel);
			this.splitContainer1.Panel1.Controls.Add(this.panel2);
			this.splitContainer1.Panel1.Controls.Add(this.tsSearch);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.dgvSearchResults);
			this.splitContainer1.Panel2.Controls.Add(this.tsSearchResults);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.gbTouchTime);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// gbTouchTime
			// 
			resources.ApplyResources(this.gbTouchTime, "gbTouchTime");
			this.gbTouchTime.Controls.Add(this.cboTouchTimeType);
			this.gbTouchTime.Controls.Add(this.lblTouchTimeType);
			this.gbTouchTime.Controls.Add(this.cboTouchTimeComponents);
			this.gbTouchTime.Controls.Add(this.lblTouchTimeComponents);
			this.gbTouchTime.Controls.Add(this.cboTouchTimeProblems);
			this.gbTouchTime.Controls.Add(this.lblTouchTimeProblems);
			this.gbTouchTime.Controls.Add(this.cboTouchTimeService);
			this.gbTouchTime.Controls.Add(this.lblTouchTimeService);
			this.gbTouchTime.Name = "gbTouchTime";
			this.gbTouchTime.TabStop = false;
			// 
			// cboTouchTimeType
			// 
			resources.ApplyResources(this.cboTouchTimeType, "cboTouchTimeType");
			this.cboTouchTimeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTouchTimeType.FormattingEnabled = true;
			this.cboTouchTimeType.Name = "cboTouchTimeType";
			this.cboTouchTimeType.Sorted = true;
			// 
			// lblTouchTimeType
			// 
			resources.ApplyResources(this.lblTouchTimeType, "lblTouchTimeType");
			this.lblTouchTimeType.Name = "lblTouchTimeType";
			// 
			// cboTouchTimeComponents
			// 
			resources.ApplyResources(this.cboTouchTimeComponents, "cboTouchTimeComponents");
			this.cboTouchTimeComponents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTouchTimeComponents.FormattingEnabled = true;
			this.cboTouchTimeComponents.Name = "cboTouchTimeComponents";
			this.cboTouchTimeComponents.Sorted = true;
			// 
			// lblTouchTimeComponents
			// 
			resources.ApplyResources(this.lblTouchTimeComponents, "lblTouchTimeComponents");
			this.lblTouchTimeComponents.Name = "lblTouchTimeComponents";
			// 
			// cboTouchTimeProblems
			// 
			resources.ApplyResources(this.cboTouchTimeProblems, "cboTouchTimeProblems");
			this.cboTouchTimeProblems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTouchTimeProblems.FormattingEnabled = true;
			this.cboTouchTimeProblems.Name = "cboTouchTimeProblems";
			this.cboTouchTimeProblems.Sorted = true;
			// 
			// lblTouchTimeProblems
			// 
			resources.ApplyResources(this.lblTouchTimeProblems, "lblTouchTimeProblems");
			this.lblTouchTimeProblems.Name = "lblTouchTimeProblems";
			// 
			// cboTouchTimeService
			// 
			resources.ApplyResources(this.cboTouchTimeService, "cboTouchTimeService");
			this.cboTouchTimeService.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTouchTimeService.FormattingEnabled = true;
			this.cboTouchTimeService.Name = "cboTouchTimeService";
			this.cboTouchTimeService.Sorted = true;
			// 
			// lblTouchTimeService
			// 
			resources.ApplyResources(this.lblTouchTimeService, "lblTouchTimeService");
			this.lblTouchTimeService.Name = "lblTouchTimeService";
			// 
			// panelDateRange
			// 
			resources.ApplyResources(this.panelDateRange, "panelDateRange");
			this.panelDateRange.Name = "panelDateRange";
			// 
			// DatePanel
			// 
			this.DatePanel.Controls.Add(this.grpShipDate);
			this.DatePanel.Controls.Add(this.grpAppointmentDate);
			resources.ApplyResources(this.DatePanel, "DatePanel");
			this.DatePanel.Name = "DatePanel";
			// 
			// grpShipDate
			// 
			resources.ApplyResources(this.grpShipDate, "grpShipDate");
			this.grpShipDate.Controls.Add(this.lblShipDateFrom);
			this.grpShipDate.Controls.Add(this.lblShipDateTo);
			this.grpShipDate.Controls.Add(this.dtpShipDateFrom);
			this.grpShipDate.Controls.Add(this.dtpShipDateTo);
			this.grpShipDate.Name = "grpShipDate";
			this.grpShipDate.TabStop = false;
			// 
			// lblShipDateFrom
			// 
			resources.ApplyResources(this.lblShipDateFrom, "lblShipDateFrom");
			this.lblShipDateFrom.Name = "lblShipDateFrom";
			// 
			// lblShipDateTo
			// 
			resources.ApplyResources(this.lblShipDateTo, "lblShipDateTo");
			this.lblShipDateTo.Name = "lblShipDateTo";
			// 
			// dtpShipDateFrom
			// 
			resources.ApplyResources(this.dtpShipDateFrom, "dtpShipDateFrom");
			this.dtpShipDateFrom.Checked = false;
			this.dtpShipDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtpShipDateFrom.Name = "dtpShipDateFrom";
			this.dtpShipDateFrom.ShowCheckBox = true;
			// 
			// dtpShipDateTo
			// 
			resources.ApplyResources(this.dtpShipDateTo, "dtpShipDateTo");
			this.dtpShipDateTo.Checked = false;
			this.dtpShipDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtpShipDateTo.Name = "dtpShipDateTo";
			this.dtpShipDateTo.ShowCheckBox = true;
			// 
			// grpAppointmentDate
			// 
			resources.ApplyResources(this.grpAppointmentDate, "grpAppointmentDate");
			this.grpAppointmentDate.Controls.Add(this.lblApptDateFrom);
			this.grpAppointmentDate.Controls.Add(this.lblApptDateTo);
			this.grpAppointmentDate.Controls.Add(this.dtpAppointmentDateFrom);
			this.grpAppointmentDate.Controls.Add(this.dtpAppointmentDateTo);
			this.grpAppointmentDate.Name = "grpAppointmentDate";
			this.grpAppointmentDate.TabStop = false;
			// 
			// lblApptDateFrom
			// 
			resources.ApplyResources(this.lblApptDateFrom, "lblApptDateFrom");
			this.lblApptDateFrom.Name = "lblApptDateFrom";
			// 
			// lblApptDateTo
			// 
			resources.ApplyResources(this.lblApptDateTo, "lblApptDateTo");
			this.lblApptDateTo.Name = "lblApptDateTo";
			// 
			// dtpAppointmentDateFrom
			// 
			resources.ApplyResources(this.dtpAppointmentDateFrom, "dtpAppointmentDateFrom");
			this.dtpAppointmentDateFrom.Checked = false;
			this.dtpAppointmentDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtpAppointmentDateFrom.Name = "dtpAppointmentDateFrom";
			this.dtpAppointmentDateFrom.ShowCheckBox = true;
			// 
			// dtpAppointmentDateTo
			// 
			resources.ApplyResources(this.dtpAppointmentDateTo, "dtpAppointmentDateTo");
			this.dtpAppointmentDateTo.Checked = false;
			this.dtpAppointmentDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtpAppointmentDateTo.Name = "dtpAppointmentDateTo";
			this.dtpAppointmentDateTo.ShowCheckBox = true;
			// 
			// customPanel
			// 
			resources.ApplyResources(this.customPanel, "customPanel");
			this.customPanel.Name = "customPanel";
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.cboShipBranch);
			this.panel2.Controls.Add(this.lblClientName);
			this.panel2.Controls.Add(this.lblClientID);
			this.panel2.Controls.Add(this.txtQuoteNumber);
			this.panel2.Controls.Add(this.lblService);
			this.panel2.Controls.Add(this.lblQuoteNumber);
			this.panel2.Controls.Add(this.cbAppointmentType);
			this.panel2.Controls.Add(this.cboShipZone);
			this.panel2.Controls.Add(this.lblStatus);
			this.panel2.Controls.Add(this.lblShipZone);
			this.panel2.Controls.Add(this.cbQuoteAppointmentStatus);
			this.panel2.Controls.Add(this.cbClientName);
			this.panel2.Controls.Add(this.lblShipBranch);
			this.panel2.Controls.Add(this.cbClientID);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// cboShipBranch
			// 
			resources.ApplyResources(this.cboShipBranch, "cboShipBranch");
			this.cboShipBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboShipBranch.FormattingEnabled = true;
			this.cboShipBranch.Name = "cboShipBranch";
			this.cboShipBranch.Sorted = true;
			this.cboShipBranch.SelectedIndexChanged += new System.EventHandler(this.cboShipBranch_SelectedIndexChanged);
			// 
			// lblClientName
			// 
			resources.ApplyResources(this.lblClientName, "lblClientName");
			this.lblClientName.Name = "lblClientName";
			// 
			// lblClientID
			// 
			resources.ApplyResources(this.lblClientID, "lblClientID");
			this.lblClientID.Name = "lblClientID";
			// 
			// txtQuoteNumber
			// 
			resources.ApplyResources(this.txtQuoteNumber, "txtQuoteNumber");
			this.txtQuoteNumber.Name = "txtQuoteNumber";
			// 
			// lblService
			// 
			resources.ApplyResources(this.lblService, "lblService");
			this.lblService.Name = "lblService";
			// 
			// lblQuoteNumber
			// 
			resources.ApplyResources(this.lblQuoteNumber, "lblQuoteNumber");
			this.lblQuoteNumber.Name = "lblQuoteNumber";
			// 
			// cbAppointmentType
			// 
			resources.ApplyResources(this.cbAppointmentType, "cbAppointmentType");
			this.cbAppointmentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbAppointmentType.FormattingEnabled = true;
			this.cbAppointmentType.Name = "cbAppointmentType";
			this.cbAppointmentType.Sorted = true;
			this.cbAppointmentType.SelectedValueChanged += new System.EventHandler(this.cbAppointmentType_SelectedValueChanged);
			// 
			// cboShipZone
			// 
			resources.ApplyResources(this.cboShipZone, "cboShipZone");
			this.cboShipZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboShipZone.FormattingEnabled = true;
			this.cboShipZone.Name = "cboShipZone";
			this.cboShipZone.Sorted = true;
			this.cboShipZone.SelectedValueChanged += new System.EventHandler(this.cboShipZone_SelectedValueChanged);
			// 
			// lblStatus
			// 
			resources.ApplyResources(this.lblStatus, "lblStatus");
			this.lblStatus.Name = "lblStatus";
			// 
			// lblShipZone
			// 
			resources.ApplyResources(this.lblShipZone, "lblShipZone");
			this.lblShipZone.Name = "lblShipZone";
			// 
			// cbQuoteAppointmentStatus
			// 
			resources.ApplyResources(this.cbQuoteAppointmentStatus, "cbQuoteAppointmentStatus");
			this.cbQuoteAppointmentStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbQuoteAppointmentStatus.FormattingEnabled = true;
			this.cbQuoteAppointmentStatus.Name = "cbQuoteAppointmentStatus";
			this.cbQuoteAppointmentStatus.Sorted = true;
			// 
			// cbClientName
			// 
			resources.ApplyResources(this.cbClientName, "cbClientName");
			this.cbClientName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
			this.cbClientName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.cbClientName.FormattingEnabled = true;
			this.cbClientName.Name = "cbClientName";
			this.cbClientName.Sorted = true;
			this.cbClientName.SelectedIndexChanged += new System.EventHandler(this.cbClientName_SelectedIndexChanged);
			// 
			// lblShipBranch
			// 
			resources.ApplyResources(this.lblShipBranch, "lblShipBranch");
			this.lblShipBranch.Name = "lblShipBranch";
			// 
			// cbClientID
			// 
			resources.ApplyResources(this.cbClientID, "cbClientID");
			this.cbClientID.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
			this.cbClientID.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.cbClientID.FormattingEnabled = true;
			this.cbClientID.Name = "cbClientID";
			this.cbClientID.Sorted = true;
			this.cbClientID.SelectedIndexChanged += new System.EventHandler(this.cbClientID_SelectedIndexChanged);
			// 
			// tsSearch
			// 
			this.tsSearch.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.tsSearch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.btnSearch,
			this.tsbtnClear,
			this.lblResultsDirty});
			resources.ApplyResources(this.tsSearch, "tsSearch");
			this.tsSearch.Name = "tsSearch";
			// 
			// btnSearch
			// 
			this.btnSearch.Image = global::ResourceScheduling.Properties.Resources.XPSearch;
			resources.ApplyResources(this.btnSearch, "btnSearch");
			this.btnSearch.Name = "btnSearch";
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			// 
			// tsbtnClear
			// 
			this.tsbtnClear.Image = global::ResourceScheduling.Properties.Resources.XPClear;
			resources.ApplyResources(this.tsbtnClear, "tsbtnClear");
			this.tsbtnClear.Name = "tsbtnClear";
			this.tsbtnClear.Click += new System.EventHandler(this.tsbtnClear_Click);
			// 
			// lblResultsDirty
			// 
			this.lblResultsDirty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.lblResultsDirty, "lblResultsDirty");
			this.lblResultsDirty.ForeColor = System.Drawing.Color.Red;
			this.lblResultsDirty.Name = "lblResultsDirty";
			// 
			// dgvSearchResults
			// 
			this.dgvSearchResults.AllowUserToAddRows = false;
			this.dgvSearchResults.AllowUserToDeleteRows = false;
			this.dgvSearchResults.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells;
			this.dgvSearchResults.BackgroundColor = System.Drawing.SystemColors.Window;
			this.dgvSearchResults.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
			this.dgvSearchResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			resources.ApplyResources(this.dgvSearchResults, "dgvSearchResults");
			this.dgvSearchResults.EnableHeadersVisualStyles = false;
			this.dgvSearchResults.GridColor = System.Drawing.SystemColors.Window;
			this.dgvSearchResults.Name = "dgvSearchResults";
			this.dgvSearchResults.ReadOnly = true;
			this.dgvSearchResults.RowHeadersVisible = false;
			this.dgvSearchResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dgvSearchResults.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvSearchResults_CellFormatting);
			this.dgvSearchResults.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvSearchResults_CellMouseDown);
			this.dgvSearchResults.SelectionChanged += new System.EventHandler(this.dgvSearchResults_SelectionChanged);
			this.dgvSearchResults.DragOver += new System.Windows.Forms.DragEventHandler(this.dgvSearchResults_DragOver);
			this.dgvSearchResults.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dgvSearchResults_MouseDown);
			this.dgvSearchResults.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dgvSearchResults_MouseMove);
			// 
			// tsSearchResults
			// 
			this.tsSearchResults.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.tsSearchResults.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsbtnConfirm,
			this.tsbtnEditServiceDetails,
			this.tsDDView,
			this.tspbOnDemandLoading});
			resources.ApplyResources(this.tsSearchResults, "tsSearchResults");
			this.tsSearchResults.Name = "tsSearchResults";
			// 
			// tsbtnConfirm
			// 
			this.tsbtnConfirm.Image = global::ResourceScheduling.Properties.Resources.XPConfirmation;
			resources.ApplyResources(this.tsbtnConfirm, "tsbtnConfirm");
			this.tsbtnConfirm.Name = "tsbtnConfirm";
			this.tsbtnConfirm.Click += new System.EventHandler(this.tsbtnConfirm_Click);
			// 
			// tsbtnEditServiceDetails
			// 
			this.tsbtnEditServiceDetails.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
			resources.ApplyResources(this.tsbtnEditServiceDetails, "tsbtnEditServiceDetails");
			this.tsbtnEditServiceDetails.Name = "tsbtnEditServiceDetails";
			this.tsbtnEditServiceDetails.Click += new System.EventHandler(this.tsbtnEditServiceDetails_Click);
			// 
			// tsDDView
			// 
			this.tsDDView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.tsDDView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsmnuStandardView,
			this.tsmnuConfirmationView});
			resources.ApplyResources(this.tsDDView, "tsDDView");
			this.tsDDView.Name = "tsDDView";
			// 
			// tsmnuStandardView
			// 
			this.tsmnuStandardView.Checked = true;
			this.tsmnuStandardView.CheckState = System.Windows.Forms.CheckState.Checked;
			this.tsmnuStandardView.Name = "tsmnuStandardView";
			resources.ApplyResources(this.tsmnuStandardView, "tsmnuStandardView");
			this.tsmnuStandardView.Click += new System.EventHandler(this.tsmnuStandardView_Click);
			// 
			// tsmnuConfirmationView
			// 
			this.tsmnuConfirmationView.Name = "tsmnuConfirmationView";
			resources.ApplyResources(this.tsmnuConfirmationView, "tsmnuConfirmationView");
			this.tsmnuConfirmationView.Click += new System.EventHandler(this.tsmnuConfirmationView_Click);
			// 
			// tspbOnDemandLoading
			// 
			this.tspbOnDemandLoading.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
			this.tspbOnDemandLoading.Name = "tspbOnDemandLoading";
			resources.ApplyResources(this.tspbOnDemandLoading, "tspbOnDemandLoading");
			// 
			// cmsServiceLines
			// 
			this.cmsServiceLines.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.tsmnuConfirm,
			this.editDetailsToolStripMenuItem});
			this.cmsServiceLines.Name = "contextMenuStrip1";
			resources.ApplyResources(this.cmsServiceLines, "cmsServiceLines");
			// 
			// tsmnuConfirm
			// 
			this.tsmnuConfirm.Image = global::ResourceScheduling.Properties.Resources.XPConfirmation;
			this.tsmnuConfirm.Name = "tsmnuConfirm";
			resources.ApplyResources(this.tsmnuConfirm, "tsmnuConfirm");
			this.tsmnuConfirm.Click += new System.EventHandler(this.tsmnuConfirm_Click);
			// 
			// editDetailsToolStripMenuItem
			// 
			this.editDetailsToolStripMenuItem.Image = global::ResourceScheduling.Properties.Resources.XPEdit;
			this.editDetailsToolStripMenuItem.Name = "editDetailsToolStripMenuItem";
			resources.ApplyResources(this.editDetailsToolStripMenuItem, "editDetailsToolStripMenuItem");
			this.editDetailsToolStripMenuItem.Click += new System.EventHandler(this.editDetailsToolStripMenuItem_Click);
			// 
			// bwSearchWorker
			// 
			this.bwSearchWorker.WorkerReportsProgress = true;
			this.bwSearchWorker.WorkerSupportsCancellation = true;
			this.bwSearchWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bwSearchWorker_DoWork);
			this.bwSearchWorker.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bwSearchWorker_ProgressChanged);
			this.bwSearchWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bwSearchWorker_RunWorkerCompleted);
			// 
			// AdvancedServiceQuoteSearchControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.splitContainer1);
			this.Name = "AdvancedServiceQuoteSearchControl";
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel1.PerformLayout();
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.Panel2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.gbTouchTime.ResumeLayout(false);
			this.gbTouchTime.PerformLayout();
			this.DatePanel.ResumeLayout(false);
			this.grpShipDate.ResumeLayout(false);
			this.grpShipDate.PerformLayout();
			this.grpAppointmentDate.ResumeLayout(false);
			this.grpAppointmentDate.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.tsSearch.ResumeLayout(false);
			this.tsSearch.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dgvSearchResults)).EndInit();
			this.tsSearchResults.ResumeLayout(false);
			this.tsSearchResults.PerformLayout();
			this.cmsServiceLines.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.SplitContainer splitContainer1;
		/// <summary>
		/// Results grid bound through m_bsDataGridViewBinding; its columns come from
		/// ConfigureGridColumns, not from the table.
		/// </summary>
		private System.Windows.Forms.DataGridView dgvSearchResults;
		private System.Windows.Forms.Label lblClientID;
		private System.Windows.Forms.Label lblClientName;
		private System.Windows.Forms.ComboBox cbQuoteAppointmentStatus;
		private System.Windows.Forms.Label lblStatus;
		private System.Windows.Forms.ComboBox cbAppointmentType;
		private System.Windows.Forms.Label lblService;
		private System.Windows.Forms.DateTimePicker dtpShipDateFrom;
		private System.Windows.Forms.DateTimePicker dtpShipDateTo;
		private System.Windows.Forms.Label lblShipDateFrom;
		private System.Windows.Forms.Label lblShipDateTo;
		private System.Windows.Forms.ContextMenuStrip cmsServiceLines;
		private System.Windows.Forms.ToolStripMenuItem editDetailsToolStripMenuItem;
		private System.Windows.Forms.ComboBox cbClientName;
		private System.Windows.Forms.ComboBox cbClientID;
		private System.Windows.Forms.ToolStrip tsSearchResults;
		private System.Windows.Forms.ToolStripButton tsbtnConfirm;
		private System.Windows.Forms.ToolStripButton tsbtnEditServiceDetails;
		private System.Windows.Forms.ToolStripDropDownButton tsDDView;
		/// <summary>
		/// Only one view item is checked at a time; the column setup and the override filtering
		/// read this state.
		/// </summary>
		private System.Windows.Forms.ToolStripMenuItem tsmnuStandardView;
		private System.Windows.Forms.ToolStripMenuItem tsmnuConfirmationView;
		private System.Windows.Forms.GroupBox grpShipDate;
		private System.Windows.Forms.GroupBox grpAppointmentDate;
		private System.Windows.Forms.Label lblApptDateFrom;
		private System.Windows.Forms.Label lblApptDateTo;
		private System.Windows.Forms.DateTimePicker dtpAppointmentDateFrom;
		private System.Windows.Forms.DateTimePicker dtpAppointmentDateTo;
		private System.Windows.Forms.ToolStrip tsSearch;
		private System.Windows.Forms.ToolStripButton btnSearch;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.ToolStripMenuItem tsmnuConfirm;
		/// <summary>
		/// Zone filter; rebound by each branch change and by UpdateShippingBranchBySelectedUsers.
		/// </summary>
		private System.Windows.Forms.ComboBox cboShipZone;
		private System.Windows.Forms.Label lblShipZone;
		private System.Windows.Forms.ComboBox cboShipBranch;
		private System.Windows.Forms.Label lblShipBranch;
		private System.Windows.Forms.TextBox txtQuoteNumber;
		private System.Windows.Forms.Label lblQuoteNumber;
		/// <summary>
		/// Out-of-date results marker, hidden at the start of each search.
		/// </summary>
		private System.Windows.Forms.ToolStripLabel lblResultsDirty;
		/// <summary>
		/// Shown by progress reports and hidden when the worker finishes without cancellation.
		/// </summary>
		private System.Windows.Forms.ToolStripProgressBar tspbOnDemandLoading;
		/// <summary>
		/// Supports cancellation and progress; RefreshSearch and CancelSearchBackgroundWorker
		/// cancel it, and DoWork checks for cancellation before each row.
		/// </summary>
		private System.ComponentModel.BackgroundWorker bwSearchWorker;
		private System.Windows.Forms.ToolStripButton tsbtnClear;
		/// <summary>
		/// Host for the custom search-filter region loaded in Init.
		/// </summary>
		private System.Windows.Forms.Panel customPanel;
		private System.Windows.Forms.Panel panel2;
		/// <summary>
		/// Standard date pickers, hidden whenever the custom UI framework is present.
		/// </summary>
		private System.Windows.Forms.Panel DatePanel;
		private System.Windows.Forms.Panel panel1;
		/// <summary>
		/// Touch-time filter group, disabled while the Return appointment type is selected.
		/// </summary>
		private System.Windows.Forms.GroupBox gbTouchTime;
		private System.Windows.Forms.ComboBox cboTouchTimeType;
		private System.Windows.Forms.Label lblTouchTimeType;
		private System.Windows.Forms.ComboBox cboTouchTimeComponents;
		private System.Windows.Forms.Label lblTouchTimeComponents;
		private System.Windows.Forms.ComboBox cboTouchTimeProblems;
		private System.Windows.Forms.Label lblTouchTimeProblems;
		private System.Windows.Forms.ComboBox cboTouchTimeService;
		private System.Windows.Forms.Label lblTouchTimeService;
		/// <summary>
		/// Host for the custom date-range region loaded in Init.
		/// </summary>
		private System.Windows.Forms.Panel panelDateRange;
		#endregion

	}
}
