/*
 * Shows a quote's order-verification data and notes, lets the user edit the verification date,
 * verifier name and completion flag, and controls a Schedule OV button. Initialize copies
 * Quote.OrderVerificationFields into the controls while m_bLoading is set, then calls
 * UpdateDisplay. UpdateDisplay uses security rights, configuration and programming points to
 * choose what is visible and to learn whether the data came from OV. Edits raise the static
 * QuoteSetDirty event and refresh the display, and AcquireDirtyData writes the edited values back
 * into a quote. Optional custom regions are loaded into two panels, and each refresh publishes an
 * update event to them.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
	public partial class CustomOrderVerificationControl : UserControl
	{
		#region Delegates and Events
		/// <summary>
		/// Static, so handlers are shared by every instance. UpdateDisplay treats the quote as
		/// clean when nothing is attached, but btnScheduleOV_Click invokes it directly, so a
		/// handler must be attached before the button is clicked.
		/// </summary>
		public delegate bool OnCheckDirtyQuote(Guid quoteID);
		public static event OnCheckDirtyQuote CheckDirtyQuote;

		/// <summary>
		/// Raised only after a schedule whose ScheduleOVInfo asks for ForceSave, passing its
		/// ContactInfoChanged value.
		/// </summary>
		public delegate void OnOrderVerificationScheduled(bool UpdateContactInfo);
		public event OnOrderVerificationScheduled OrderVerificationScheduled;

		/// <summary>
		/// Raised with fHeavy true by the checkbox, verifier-name and date handlers, and only when
		/// not loading.
		/// </summary>
		public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);
		public static event OnQuoteSetDirtyHandler QuoteSetDirty;

		/// <summary>
		/// Invoked together with OrderVerificationScheduled when a schedule forces a save.
		/// </summary>
		public event OnSaveCurrentQuote SaveCurrentQuote;

		/// <summary>
		/// Relays the static NotesControl notification to this instance's subscribers.
		/// </summary>
		public event NotesControl.OnQuoteNotesControlDataChanged QuoteNotesChanged;

		#endregion Delegates and Events

		#region Public Properties

		public clsQuotation Quote { get; set; }
		public clsApplicationObject AppObject { get; set; }
		public AProgrammingPoints ProgrammingPoints { get; set; }
		#endregion Public Properties

		#region Private Variables

		/// <summary>
		/// True while fields are filled from code, so that the change handlers do not mark the
		/// quote dirty.
		/// </summary>
		private bool m_bLoading = false;
		/// <summary>
		/// Refreshed only inside UpdateDisplay. When true, AcquireDirtyData keeps the quote's date
		/// and verifier name, the name box is read-only and completion dates include the time.
		/// </summary>
		private bool m_bDataPulledFromOV = false;
		/// <summary>
		/// DateTime.MinValue means not completed. AcquireDirtyData copies this value whether or not
		/// data came from OV.
		/// </summary>
		private DateTime m_dtVerificationCompleteDate = DateTime.MinValue;
		/// <summary>
		/// Null until the bootstrapper returns a region. A non-null value makes the matching panel
		/// visible and lets UpdateCustomUI publish to it.
		/// </summary>
		private IRegionWrapper m_oCustomVerificationRegion = null;
		private IRegionWrapper m_oCustomInstallationRegion = null;
		ABootstrapper m_oCustomBootstrapper;

		#endregion Private Variables


		#region Constructors

		/// <summary>
		/// Does not assign Quote, AppObject or ProgrammingPoints and does not load custom regions,
		/// yet Initialize reads Quote.
		/// </summary>
		public CustomOrderVerificationControl()
		{
			InitializeComponent();
			Initialize();
		}

		/// <summary>
		/// The properties are assigned before Initialize because Initialize and UpdateDisplay read
		/// all three. Both custom panels stay hidden until a region loads into them.
		/// </summary>
		public CustomOrderVerificationControl(clsApplicationObject appObject, AProgrammingPoints progPoints, clsQuotation quote)
		{
			InitializeComponent();
			AppObject = appObject;
			ProgrammingPoints = progPoints;
			Quote = quote;
            m_oCustomVerificationRegion = null;
            m_oCustomInstallationRegion = null;
			m_oCustomBootstrapper = null;
            pnlVerificationCustom.Visible = false;
            pnlInstallationCustom.Visible = false;
			Initialize();
			InitializeCustomUI();
		}

		#endregion

		/// <summary>
		/// Pass verificationDataOnly as true to leave notes out and copy only the verification
		/// fields.
		/// </summary>
		public void AcquireDirtyData(clsQuotation quote, bool verificationDataOnly)
		{
			quote.OrderVerificationFields.VerificationCompleteDate = m_dtVerificationCompleteDate;

			// Only take the entered data if it was not pulled from OV
			if (!m_bDataPulledFromOV)
			{
				quote.OrderVerificationFields.VerificationDate = dtpOrderVerificationDate.Value;
				quote.OrderVerificationFields.VerifierName = txtVerifierName.Text;
			}

			if (!verificationDataOnly)
			{
				ctrlNotes.AcquireDirtyData(quote);
			}
		}

		public bool SetNote(int noteBox, string note)
		{
			return ctrlNotes.SetNote(noteBox, note);
		}

		/// <summary>
		/// The flag stays set for the whole refresh, so the handlers in this control that check it
		/// do not report the refresh as a user edit.
		/// </summary>
		public void UpdateNotesFromQuoteObject()
		{
			m_bLoading = true;
			ctrlNotes.UpdateNotesFieldsFromQuoteObject();
			m_bLoading = false;
		}


		/// <summary>
		/// Resets the button and the notification, then recalculates everything else only when
		/// EnableScheduleOVButton is on. Otherwise the panel visibility, the OV flag and the custom
		/// regions keep their previous state.
		/// </summary>
		public void UpdateDisplay()
		{
			// By default don't show the Schedule OV button.
			btnScheduleOV.Visible = false;
			btnScheduleOV.Enabled = false;
			lblNotifications.Visible = false;
			ttOrderVerification.RemoveAll();

			bool isOVUser = AppObject.User.ValidateSecurity("MayScheduleOV");
			bool isInstallUser = AppObject.User.ValidateSecurity("MayScheduleInstall");

			if (AppObject.AppConfig.EnableScheduleOVButton)
			{
				// Show the Schedule OV button only if the user has OV or install rights
				//  or the configuration uses the uniform OV/install tab.
				if (isOVUser || isInstallUser || AppObject.AppConfig.UniformOVInstallTab)
				{
					btnScheduleOV.Visible = true;
				}

				if (isOVUser)
				{
					btnScheduleOV.Text = AppObject.AppConfig.ScheduleOVButtonLabel;
				}
				// When the user has both rights, this assignment runs last, so the install label
				// wins.
				if (isInstallUser)
				{
					btnScheduleOV.Text = AppObject.AppConfig.ScheduleInstallButtonLabel;
				}

				// Defaults to clean when no CheckDirtyQuote handler is attached.
				bool quoteIsDirty = false;
				if (CheckDirtyQuote != null)
				{
					quoteIsDirty = CheckDirtyQuote(Quote.QuotationID);
				}

				var scheduleOVInfo = new ScheduleOVInfo(AppObject, Quote, quoteIsDirty);
				// Starts from the current label text so that a programming point can replace it.
				// The label is rewritten only if the result is non-empty.
				scheduleOVInfo.VerificationCompleteLabel = lblVerificationComplete.Text;

				// Ask the programming points if they want the button enabled
				if ((isOVUser || isInstallUser) && ProgrammingPoints.BeforeEnableScheduleOVButton(scheduleOVInfo))
				{
					// Enabling needs a scheduling right and approval from the programming point.
					// When only UniformOVInstallTab applies, the button is shown but left
					// disabled.
					btnScheduleOV.Enabled = true;
				}

				// Show a notification message if there is one
				if (!string.IsNullOrEmpty(scheduleOVInfo.ReturnMessage))
				{
					lblNotifications.Text = scheduleOVInfo.ReturnMessage;
					lblNotifications.Visible = true;
					ttOrderVerification.SetToolTip(btnScheduleOV, scheduleOVInfo.ReturnMessage);
				}

				// Set the Verification Complete Label
				if (!string.IsNullOrEmpty(scheduleOVInfo.VerificationCompleteLabel))
				{
					lblVerificationComplete.Text=scheduleOVInfo.VerificationCompleteLabel;
				}

				// Example: when InfoReturnedFromOV is true and UniformOVInstallTab is false, the
				// selectable date panel is hidden, and the display-only date and status panels are
				// shown.
				m_bDataPulledFromOV = scheduleOVInfo.InfoReturnedFromOV;

			// Show the controls used to collect the OV Date 
			// take into account management for ScheduleOV button
			pnlOVDateSelectable.Visible = !m_bDataPulledFromOV && !AppObject.AppConfig.UniformOVInstallTab;

			// Show the control to display info pulled from OV
			pnlOVDateDisplayOnly.Visible= m_bDataPulledFromOV || AppObject.AppConfig.UniformOVInstallTab;
			pnlVerificationStatusAndEventNumber.Visible = m_bDataPulledFromOV || AppObject.AppConfig.UniformOVInstallTab;

			// Make the Verifier Name textbox read-only when data is pulled from OV
			txtVerifierName.ReadOnly = false;
			// The grey Control background marks the box as read-only when the data came from OV.
			txtVerifierName.BackColor = m_bDataPulledFromOV ? SystemColors.Control : SystemColors.Window;
			txtVerifierName.ReadOnly = m_bDataPulledFromOV;

			// Show installatin info if we are configured to show it or if ov is active and we have data from ov and the install user has rights in OV
				pnlInstallationInformation.Visible = AppObject.AppConfig.UniformOVInstallTab || (m_bDataPulledFromOV && isInstallUser);
				// The custom regions are refreshed only on this branch, after the built-in
				// controls have been updated.
				UpdateCustomUI();
			}

		}
		/// <summary>
		/// Fetches the bootstrapper once, then loads each region into its panel by name, and both
		/// loads share one parameters object. A panel becomes visible only if its load returns a
		/// region.
		/// </summary>
		private void InitializeCustomUI()
		{
            m_oCustomVerificationRegion = null;
            m_oCustomInstallationRegion = null;
            pnlVerificationCustom.Visible = false;
            pnlInstallationCustom.Visible = false;
			if(ProgrammingPoints!=null)
			{
				if(m_oCustomBootstrapper==null)
				{
					m_oCustomBootstrapper=ProgrammingPoints.GetCustomUIFrameworkInstance();
				}
				if(m_oCustomBootstrapper!=null)
				{
					CustomUI.OrderVerificationCustomUIParameters oCustomUIParameters = new CustomUI.OrderVerificationCustomUIParameters(Quote.QuotationID, AppObject);
					oCustomUIParameters.QuoteID=Quote.QuotationID;
					if(m_oCustomVerificationRegion==null)
					{
						m_oCustomVerificationRegion=m_oCustomBootstrapper.LoadCustomRegion(pnlVerificationCustom, "pnlVerificationCustom", oCustomUIParameters);
						if(m_oCustomVerificationRegion!=null)
						{
							pnlVerificationCustom.Visible=true;
						}
					}
					if(m_oCustomInstallationRegion==null)
					{
						m_oCustomInstallationRegion=m_oCustomBootstrapper.LoadCustomRegion(pnlInstallationCustom, "pnlInstallationCustom", oCustomUIParameters);
						if(m_oCustomInstallationRegion!=null)
						{
							pnlInstallationCustom.Visible=true;
						}
					}
				}
			}
		}
		/// <summary>
		/// Publishes the update event with payload 0 to each region that was loaded.
		/// </summary>
		private void UpdateCustomUI()
		{
			if (m_oCustomVerificationRegion!=null)
			{
				m_oCustomVerificationRegion.RegionEventAggregator.GetEvent<CustomUI.CustomOrderVerificationUpdate>().Publish(0);
			}
			if (m_oCustomInstallationRegion!=null)
			{
				m_oCustomInstallationRegion.RegionEventAggregator.GetEvent<CustomUI.CustomOrderVerificationUpdate>().Publish(0);
			}
		}
		#region Private Methods
		/// <summary>
		/// Unhooks the static NotesControl event, because a static event would otherwise keep this
		/// control reachable after it is disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
				NotesControl.QuoteNotesChanged -= new NotesControl.OnQuoteNotesControlDataChanged(OnQuoteNotesControlDataChanged);
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Runs at construction and again after a successful schedule, and rereads every field from
		/// Quote.
		/// </summary>
		private void Initialize()
		{
			m_bLoading = true;
			// Sets the selectable range from 365 days before today to one year after today.
			dtpOrderVerificationDate.ExcludedDays.MinDate = DateTime.Today.Subtract(new TimeSpan(365, 0, 0, 0, 0));
			dtpOrderVerificationDate.ExcludedDays.MaxDate = DateTime.Today.AddYears(1);

			dtpOrderVerificationDate.EnableNoneButton(true);
			dtpOrderVerificationDate.EnableTodayButton(true);

			// Lock onscreen if it is booked or ordered
			dtpOrderVerificationDate.Enabled = !CustomOrderVerificationControlBusinessLogic.QuoteWasBookedOrOrdered(this.Quote);

			// DateTime.MinValue means no date, and the picker then shows "None".
			if (Quote.OrderVerificationFields.VerificationDate > DateTime.MinValue)
			{
				dtpOrderVerificationDate.Value = Quote.OrderVerificationFields.VerificationDate;
			}
			else
			{
				dtpOrderVerificationDate.Value = DateTime.MinValue;
				dtpOrderVerificationDate.Text = "None";
			}

			// Names longer than 50 characters are cut to their first 50, and AcquireDirtyData
			// would then write the shortened name back.
			txtVerifierName.Text = (Quote.OrderVerificationFields.VerifierName.Length > 50) ? Quote.OrderVerificationFields.VerifierName.Substring(0, 50) : Quote.OrderVerificationFields.VerifierName;

			ctrlNotes.AppObject = AppObject;
			ctrlNotes.ProgrammingPoints = ProgrammingPoints;
			ctrlNotes.NoteLocation = QuoteNoteControlLocation.Notes;
			// Removing the handler before adding it keeps repeated Initialize calls from stacking
			// subscriptions.
			NotesControl.QuoteNotesChanged -= new NotesControl.OnQuoteNotesControlDataChanged(OnQuoteNotesControlDataChanged);
			NotesControl.QuoteNotesChanged += new NotesControl.OnQuoteNotesControlDataChanged(OnQuoteNotesControlDataChanged);
			ctrlNotes.Initialize(Quote);

			if (Quote.OrderVerificationFields.VerificationDate > DateTime.MinValue)
			{
				txtOVDateNonEdit.Text = Quote.OrderVerificationFields.VerificationDate.ToString("g");
			}
			else
			{
				txtOVDateNonEdit.Text = "None";
			}

			txtCustomerEventNum.Text = Quote.OrderVerificationFields.IncidentNumber;

			txtVerificationStatus.Text = Quote.OrderVerificationFields.VerificationStatus;

			// CTS527966 - show InstallationStartDate-InstallationEndDate as the Installation Date
			//	taken from the 'Install Dates' tab
			if (Quote.OrderVerificationFields.InstallationStartDate > DateTime.MinValue && Quote.OrderVerificationFields.InstallationEndDate > DateTime.MinValue)
			{
				// Both dates must be set. Otherwise the box is left empty instead of showing half
				// a range.
				txtInstallationDate.Text =
					Quote.OrderVerificationFields.InstallationStartDate.ToString("MM/dd/yyyy")
					+ "-"
					+ Quote.OrderVerificationFields.InstallationEndDate.ToString("MM/dd/yyyy");
			}
			else
			{
				txtInstallationDate.Text = "";
			}


			txtInstallationStatus.Text = Quote.OrderVerificationFields.InstallationStatus;
			txtInstallCrew.Text = Quote.OrderVerificationFields.InstallCrew;
			txtInstallDuration.Text = Quote.OrderVerificationFields.InstallDuration;

			// Runs before the completion box is filled, so m_bDataPulledFromOV is current when the
			// date format is chosen.
			UpdateDisplay();

			// Set Completed box and Completed Date
			if (Quote.OrderVerificationFields.VerificationCompleteDate > DateTime.MinValue)
			{
				// m_bLoading is still true here, so chkVerified_CheckedChanged does not mark the
				// quote dirty or overwrite the stored date.
				chkVerified.Checked = true;

				m_dtVerificationCompleteDate = Quote.OrderVerificationFields.VerificationCompleteDate;
				if (m_bDataPulledFromOV)
				{
					txtVerifiedDate.Text = m_dtVerificationCompleteDate.ToString("g");
				}
				else
				{
					txtVerifiedDate.Text = m_dtVerificationCompleteDate.ToShortDateString();
				}
			}

			m_bLoading = false;
		}

		#endregion  Private Methods

		/// <summary>
		/// Stamps the current time when the box is checked and clears it when unchecked, but only
		/// for user changes.
		/// </summary>
		private void chkVerified_CheckedChanged(object sender, EventArgs e)
		{
			// When the user clicks the checkbox, check to see whether or not to initialize the date
			if (!m_bLoading)
			{
				if (QuoteSetDirty != null)
				{
					QuoteSetDirty(true, Quote);
					UpdateDisplay();
				}

				if (chkVerified.Checked)
				{
					m_dtVerificationCompleteDate = DateTime.Now;
					// Data from OV shows the date and time ("g"). Locally entered data shows only
					// the short date.
					if (m_bDataPulledFromOV)
					{
						txtVerifiedDate.Text =  m_dtVerificationCompleteDate.ToString("g");
					}
					else
					{
						txtVerifiedDate.Text = m_dtVerificationCompleteDate.ToShortDateString();
					}
				}
				else
				{
					m_dtVerificationCompleteDate = DateTime.MinValue;
					txtVerifiedDate.Text = string.Empty;
				}
			}
		}

		/// <summary>
		/// UpdateDisplay runs only when a subscriber is attached to receive the change.
		/// </summary>
		private void OnQuoteNotesControlDataChanged(QuoteNoteControlLocation noteLocation)
		{
			if (QuoteNotesChanged != null)
			{
				QuoteNotesChanged(noteLocation);
				UpdateDisplay();
			}
		}

		/// <summary>
		/// An edit counts as dirty only when a QuoteSetDirty handler is attached and the control is
		/// not loading.
		/// </summary>
		private void txtVerifierName_TextChanged(object sender, EventArgs e)
		{
			if (QuoteSetDirty != null)
			{
				if (!m_bLoading)
				{
					QuoteSetDirty(true, Quote);
					UpdateDisplay();
				}
			}
		}

		private void dtpOrderVerificationDate_DateChanged(object sender, EventArgs e)
		{
			if (QuoteSetDirty != null)
			{
				if (!m_bLoading)
				{
					QuoteSetDirty(true, Quote);
					UpdateDisplay();
				}
			}
		}

		/// <summary>
		/// Builds ScheduleOVInfo with the quote's dirty state and lets BeforeScheduleOV veto the
		/// schedule. Any ReturnMessage is shown even when the schedule was vetoed.
		/// </summary>
		private void btnScheduleOV_Click(object sender, EventArgs e)
		{
			var scheduleOVInfo = new ScheduleOVInfo(AppObject, Quote, CheckDirtyQuote(Quote.QuotationID));

			if (ProgrammingPoints.BeforeScheduleOV(scheduleOVInfo))
			{
				ProgrammingPoints.ScheduleOV(scheduleOVInfo);
				// Reloads the controls from Quote, which ScheduleOV may have changed, and then
				// refreshes visibility.
				Initialize();
				UpdateDisplay();

				if (scheduleOVInfo.ForceSave)
				{
					OrderVerificationScheduled(scheduleOVInfo.ContactInfoChanged);
					SaveCurrentQuote(Quote, true, true, true, false, false, true, false, false, false);
				}
			}

			if (!string.IsNullOrEmpty(scheduleOVInfo.ReturnMessage))
			{
				MessageBox.Show(scheduleOVInfo.ReturnMessage, "Schedule Order Verification", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}
	}
}
