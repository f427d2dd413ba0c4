/*
 * Creates a new quote from the main form and checks that the local PK files it needs are present.
 * Current_NewQuote first gates on VerifyLatestPKVersion and CanOpenQuote and may start a progress
 * message. It then runs the BeforeNewQuote hook and lets Current_RunNewQuoteWorkflow fill in the
 * quote through the new-quote form and the contact and preference dialogs. A surviving quote is
 * added to the project tree, m_oCQ and a quote tab. Extension hooks on m_oProgrammingPoints can
 * veto at several stages. m_bLatestPKVersionIsValid carries a session-wide PK result between
 * calls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Contacts;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.LocalDataAccess;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.QuoteManagement;
using ZALDETIA.QuotePreferences;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.User;

using System.Linq;
using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;
using Contacts = ZALDETIA.Contacts;

namespace WeltaRia.ClientApplication
{
	public partial class Form1 : System.Windows.Forms.Form
	{		
		#region quote opening event handlers
		#region tool strip menu items
		/// <summary>
		/// The accounts form is modal with this form as owner, so the main window waits until it
		/// closes; nothing is read back from it.
		/// </summary>
		private void toolStripMenuItemQBMSIntegration_Click(Object sender, EventArgs e)
		{
			//QBMS integration - This method opens the Accounts screen for viewing and linking QBMS accounts   
			Form ofrm;
			ofrm = new ZALDETIA.CenterpointUI.FormQBMSAccounts(AppObject);
			ofrm.Icon = this.Icon;
			ofrm.ShowDialog(this);
		}

		/// <summary>
		/// Menu entry that delegates to FindQuote; the quick-find entry below delegates to
		/// QuickFindQuote in the same way.
		/// </summary>
		private void mnuFindQuote_Click(System.Object sender, System.EventArgs e)
		{
			FindQuote();
		}

		private void mnuQuickFind_Click(System.Object sender, System.EventArgs e)
		{
			QuickFindQuote();
		}

		/// <summary>
		/// Convenience overload: it uses the configured default project and quote names, is not
		/// started as a PO, has no child type and no source quote (Guid.Empty), so
		/// NewQuoteInfo.SourceQuote is never loaded.
		/// </summary>
		private void Current_NewQuote(Guid QuoteID, bool AllowContactWorkflow)
		{
			Current_NewQuote(AppObject.AppConfig.DefaultProjectName, AppObject.AppConfig.DefaultQuoteName, false, ChildQuoteTypes.None, QuoteID, AllowContactWorkflow, Guid.Empty);
		}
		
		/// <summary>
		/// Returns nothing: success shows only as a new quote tab. Every veto, cancel or failed
		/// check simply returns, after ending the progress helper if one was started.
		/// </summary>
		private void Current_NewQuote(string ProjectName, string QuoteName, bool StartedAsPO, ChildQuoteTypes eChildType, Guid QuoteID, bool AllowContactWorkflow, Guid sourceQuoteID)
		{
            NewQuoteInfo NewQuoteInfo = new NewQuoteInfo(AppObject);
			// Initialised only so they are definitely assigned; the workflow's out values
			// overwrite both, and this method does not read them afterwards.
			DateTime dtBeforeNewQuoteFormUI = DateTime.Now;
			DateTime dtAfterNewQuoteFormUI = DateTime.Now;
			// An impersonated session only gets a warning; quote creation carries on after the box
			// is closed.
			if (AppObject.User.ImpersonatedSession)
			{
                System.Windows.Forms.MessageBox.Show(CenterpointResources.Strings.ImpersonateSessionOpenMessage, CenterpointResources.Strings.ImpersonateSessionWarningTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
			
			// With the contact workflow, the PK check is skipped while the network is unavailable,
			// because of short-circuiting. Without it, the check always runs. Passing a null quote
			// checks all brands and can prompt for a PK download.
			if ((AllowContactWorkflow && (!AppObject.NetworkIsAvailable || VerifyLatestPKVersion(null, true))) || (!AllowContactWorkflow && VerifyLatestPKVersion(null, true)))
			{
                // Runs after the PK check, so a download prompt can appear before this refusal.
                if (!CanOpenQuote())
                { return;}

				StatusThreadHelper t = null;

				// The progress message is shown only when the hook enables it. Otherwise t stays
				// null, and every later use of t checks for null.
				if (m_oProgrammingPoints.EnableQuoteOpenProgressDialog(new ProgrammingPoints.BaseProgrammingPointInfo(AppObject)))
				{
					string sMessage = string.Empty;
					
					// Translated text wins when present. Otherwise the resource format gets the
					// title-cased singular system name, e.g. "retail quote" becomes "Retail
					// Quote".
					if(!string.IsNullOrEmpty(AppObject.TranslationConfig.CreatingNewQuote))
					{
						sMessage = AppObject.TranslationConfig.CreatingNewQuote;
					}
					else
					{
						sMessage = string.Format(CenterpointResources.Strings.CreatingNew, CultureInfo.CurrentCulture.TextInfo.ToTitleCase(AppObject.AppConfig.SystemNameRetailQuoteSingular)); 
					}

					//Disable the create new quote button so the user doesn't click it again.
					toolBarButtonNewQuote.Enabled = false;

					SizeChanged += new EventHandler(Form1_SizeChanged);

					//Make sure does NOT fire before quote control gets moved
					BringToFront();
					//Create a new instance of the thread helper class, this will create and
					//start a thread to show the message.
					t = new StatusThreadHelper(AppObject, sMessage);
				}


				// A vetoing hook ends creation before any quote object exists, so the progress
				// helper must be terminated here.
				if (!m_oProgrammingPoints.BeforeNewQuote(NewQuoteInfo))
				{
					if (t != null)
					{
						t.TerminateWithoutDelegate();
					}
					return;
				}

				// Filled field by field as a value type, then passed to the new clsQuotation to
				// record the creating user and machine.
				PersonalInfoTag oUserTag;
				oUserTag.gUserID = AppObject.User.UserID;
				oUserTag.gMachineID = AppObject.User.MachineID;

							
				// The quote always starts with the configured default names. The ProjectName and
				// QuoteName arguments only reach the workflow form, which copies its own values
				// back for non-child quotes.
				CurrentQuote toOpenQuote = new CurrentQuote();
				toOpenQuote.oCurrentOpenQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation(oUserTag);
				toOpenQuote.oCurrentOpenQuote.StartedAsPO = StartedAsPO;
				toOpenQuote.oCurrentOpenQuote.QuotationName = AppObject.AppConfig.DefaultQuoteName;
				toOpenQuote.oCurrentOpenQuote.ProjectName = AppObject.AppConfig.DefaultProjectName;
				toOpenQuote.eCurrentQuoteSource = CurrentQuoteSource.New;
				toOpenQuote.eOpenedLockStatus = OpenedLockStatus.Unknown;
			
				// With Guid.Empty the ID from the clsQuotation constructor is kept; a
				// caller-supplied ID replaces it.
				if (QuoteID != Guid.Empty)
				{
					toOpenQuote.oCurrentOpenQuote.QuotationID = QuoteID;
				}

				// Only these three child types are copied. None and any other value leave
				// ChildType as the constructor set it.
				switch (eChildType)
				{
					case ChildQuoteTypes.ServiceOrder:
						toOpenQuote.oCurrentOpenQuote.ChildType = ChildQuoteTypes.ServiceOrder;
						break;

					case ChildQuoteTypes.Complaint:
						toOpenQuote.oCurrentOpenQuote.ChildType = ChildQuoteTypes.Complaint;
						break;

					case ChildQuoteTypes.PurchaseOrder:
						toOpenQuote.oCurrentOpenQuote.ChildType = ChildQuoteTypes.PurchaseOrder;
						break;
				}

				//Flag letting us know this is a template
				bool isTemplateQuote = false;

				// Set only on the success path. When AddQuoteTab is reached, it holds the client
				// security XML fetched below.
				string sXML = null;

				// The quote goes in by ref because the workflow may replace the object. The parent
				// quote is null, so Child is false inside. The PK and canceled-line flags it
				// returns are not used here.
				if (Current_RunNewQuoteWorkflow(ProjectName, 
                    QuoteName, 
                    ref toOpenQuote.oCurrentOpenQuote, 
                    null,
                    out dtBeforeNewQuoteFormUI, 
                    out dtAfterNewQuoteFormUI, 
                    out bool bUseLatestPK,
                    out bool bCopyCanceledLines,
                    AllowContactWorkflow))
				{
					if (AllowContactWorkflow)
					{
						// Waits for the preload thread started through the form's RunPreload
						// event, by running m_oPreLoadDisplayQuote.Join on a thread behind the
						// ASITBox.
						if (AppObject.AppConfig.PreloadQuoteControls)
						{
							string sWindowText = "New " + AppObject.AppConfig.SystemNameRetailQuoteSingularCaps;
							string sHDR = "Loading " + AppObject.AppConfig.SystemNameRetailQuoteSingular + " controls...";
							ZALDETIA.CommonLibrary.ASITBox.Show(new Thread(new ThreadStart(m_oPreLoadDisplayQuote.Join)), sHDR, sWindowText);  // release the wait and work the quote.
						}
					}

					// The quote is added to the tree before AfterNewQuote runs, so a veto from
					// that hook must remove it again.
					projectControl1.AddOpenQuote(toOpenQuote.oCurrentOpenQuote);

					ZALDETIA.HelperClasses.QuoteHelper.UpdateTwoStepDataForNewQuote(toOpenQuote.oCurrentOpenQuote, AppObject);
					ZALDETIA.HelperClasses.QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, toOpenQuote.oCurrentOpenQuote);
					// Security XML is fetched for the client chosen in the workflow. It is stored
					// on the user and later handed to the new tab.
					sXML = oDataAccess.GetUserClientSecurity(toOpenQuote.oCurrentOpenQuote.ClientID);
					AppObject.User.ConfiguratorSecurityXML = sXML;
                    
					PricingHelper.SetDefaultPriceBookForQuote(toOpenQuote.oCurrentOpenQuote, AppObject, m_oProgrammingPoints);

					NewQuoteInfo.NewQuote = toOpenQuote.oCurrentOpenQuote;
					// A source quote is loaded only when an ID is given, so AfterNewQuote can
					// compare it with the new quote.
					if (!sourceQuoteID.Equals(System.Guid.Empty))
					{
						NewQuoteInfo.SourceQuote = AppObject.DataAccess.LoadQuote(sourceQuoteID);
					}

					// A veto clears the quote. The performance record below is still written, and
					// the progress helper is ended in the later else branch.
					if (!m_oProgrammingPoints.AfterNewQuote(NewQuoteInfo))
					{
						//Remove the quote we just added to the project tree
						projectControl1.RemoveOpenQuote(toOpenQuote.oCurrentOpenQuote);
						toOpenQuote.oCurrentOpenQuote = null;
						toOpenQuote.eCurrentQuoteSource = CurrentQuoteSource.NoQuote;
					}

					// see if we are opening a quote tab that will have empty PK filters, so we can turn of smart messages for them
					if (toOpenQuote.oCurrentOpenQuote != null && (toOpenQuote.oCurrentOpenQuote.QuoteTemplateID == 0))
					{
						// Set when the quote has no template ID (0); it is passed as AddQuoteTab's
						// third argument.
						isTemplateQuote = true;
					}
					#region "Log the performance operation data for New Quote open (Finish)" 
					// Logged whenever the workflow succeeded, even if AfterNewQuote then rejected
					// the quote.
					AppObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.NewQuote, true, ConfiguratorTypes.NoConfigurator, null, false, string.Empty);//For New Quote finishing
					#endregion

					// The null check is needed because AfterNewQuote may have cleared the quote.
					if (toOpenQuote.oCurrentOpenQuote != null && AppObject.AppConfig.ShowPromotionalCustomerPricing)
					{
						toOpenQuote.oCurrentOpenQuote.CustomerPriceItems = AppObject.DataAccess.GetQuoteCustomerPriceItems(toOpenQuote.oCurrentOpenQuote.ClientID, toOpenQuote.oCurrentOpenQuote.QuotationID);
					}
				}
				else
				{
					toOpenQuote.oCurrentOpenQuote = null;
					toOpenQuote.eCurrentQuoteSource = CurrentQuoteSource.NoQuote;
				}

				if (toOpenQuote.oCurrentOpenQuote != null)
				{
					// Only a surviving quote is registered, keyed by its QuotationID.
					m_oCQ.Add(toOpenQuote.oCurrentOpenQuote.QuotationID, toOpenQuote);
					// Quotes built from a template are explicitly marked not dirty before the tab
					// is added.
					if (toOpenQuote.oCurrentOpenQuote.WasCreatedFromTemplate)
                    { toOpenQuote.oCurrentOpenQuote.OnSetQuoteDirty(false, toOpenQuote.oCurrentOpenQuote); }
                    //Indicate this is a new quote, so any user preferences that should apply are applied, since some are ignore when loading a quote
                    toOpenQuote.oCurrentOpenQuote.IsNewQuote = true;

                    // IsNewQuote stays true only while the tab is built and Form_UpdateTheWorld
                    // runs, then it is reset. The progress helper t goes to AddQuoteTab and is not
                    // terminated on this path.
                    m_oQuoteControl.AddQuoteTab(toOpenQuote.oCurrentOpenQuote, AppObject.Clone(), isTemplateQuote, 
						sXML,
						true, t);

					// Visibility of the create-contact checkbox follows
					// AllowReverseContactCreation for this quote ID.
					m_oQuoteControl.SetCreateContactCheckVisible(toOpenQuote.oCurrentOpenQuote.QuotationID, AppObject.AppConfig.AllowReverseContactCreation);
                    
					Form_UpdateTheWorld(toOpenQuote.oCurrentOpenQuote);

                    toOpenQuote.oCurrentOpenQuote.IsNewQuote = false;
				}
				else
				{
					// No quote survived, so nothing else will end the progress message.
					if (t != null)
					{
						t.TerminateWithoutDelegate();
					}
				}

				if (toOpenQuote.oCurrentOpenQuote != null)
				{
					// Only manufacturer users see client display notes. The notes are fetched only
					// when the count is above zero, so a client without notes costs one count
					// query.
					if (AppObject.User.Manufacturer)
					{
						int iNoteCount = AppObject.RemoteDataAccessSQL.ClientNoteCount(toOpenQuote.oCurrentOpenQuote.ClientID, ClientNoteTypes.Display);
						
						if (iNoteCount > 0)
						{
							FormDisplayClientNotes oFormDisplayClientNotes = new FormDisplayClientNotes(this.Icon, AppObject.RemoteDataAccessSQL.GetClientNotes(toOpenQuote.oCurrentOpenQuote.ClientID, ClientNoteTypes.Display));
							oFormDisplayClientNotes.ShowDialog(this);
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns true when the caller should create the quote, false on any cancel, hook veto or
		/// failed contact load or save. The new-quote form, or its skipped custom-search path,
		/// comes first. Only a result other than OK or Cancel goes on to the contact and preference
		/// dialogs. oNewQuote may be replaced by the form's quote.
		/// </summary>
		private bool Current_RunNewQuoteWorkflow(string sProjectName, string sQuoteName, ref clsQuotation oNewQuote, clsQuotation oParentQuote,
			out DateTime dtBeforeUI, out DateTime dtAfterUI, out bool bUseLatestPK, out bool bCopyCanceledLines, bool AllowContactWorkflow)
		{
			DialogResult eDialogResult;
			// Current_NewQuote passes a null parent, so Child is false on that path.
			bool Child = oParentQuote != null;
			string ProjectName;
			string QuoteName;

			Guid clientId;

			// set up all info we need before showing the screen if this is a child
			if (Child)
			{
				ProjectName = oParentQuote.ProjectName;
				QuoteName = oParentQuote.QuotationName;
				clientId = oParentQuote.ClientID;
			}
			else
			{
				ProjectName = sProjectName;
				QuoteName = sQuoteName;
				clientId = Guid.Empty;
			}

			// All out values are assigned before the first return, so early exits stay valid.
			dtBeforeUI = DateTime.MinValue;
			dtAfterUI = DateTime.MinValue;
			bUseLatestPK = false;
			bCopyCanceledLines = false;

			// This hook can veto before the form is even built.
			if (!m_oProgrammingPoints.BeforeCreateNewQuoteForm(new ProgrammingPoints.BeforeCreateNewQuoteFormParameter(AppObject, oNewQuote, oParentQuote)))
			{
				return false;
			}

			// The using block disposes the form; the event hooks are detached just before that.
			using (FormNewQuote oFormNewQuote = new FormNewQuote(
				projectControl1.Projects, //<< custom value for the project tree on this UI
				ProjectName,
				QuoteName,
				Child,
				clientId,
				oNewQuote,
				false,
				AppObject,
				m_oProgrammingPoints,
				AllowContactWorkflow,
				oParentQuote))
			{
				// Quotes the form asks to open go to the project tree, and RunPreload starts
				// PreLoadDisplayQuote.
				oFormNewQuote.OpenQuote += new FormNewQuote.OnOpenQuote(fNQ_OpenQuote);
				oFormNewQuote.RunPreload += new FormNewQuote.OnRunPreloadQuoteControlsThread(PreLoadDisplayQuote);

				dtBeforeUI = DateTime.Now;

                bool bClientSearched = false;
                bool clientSelected = false;

				//if its a child of type reorder or the program has a property set to ignore the UI, dont show the
				//dialog and just continue processing.
				if (
					(
						Child && oParentQuote.ChildType == ChildQuoteTypes.Reorder) ||
						oFormNewQuote.SkipUserDialog || 
						( Child && AppObject.AppConfig.SkipCopyQuoteScreen) ||
						(AppObject.AppConfig.NewQuoteContactDriven && !AllowContactWorkflow) ||
						m_oProgrammingPoints.CanSkipNewQuoteForm()
                            )
				{
                    // Marks that the dialog was skipped, whether or not the custom search hook
                    // ran.
                    bClientSearched = true;                    

                    CustomClientSearch clientSearch = new CustomClientSearch(AppObject, oFormNewQuote.Quote, this.Icon);
                    // A false hook result means no custom search was done, and the workflow treats
                    // it as OK. A true result uses the search's own dialog result.
                    if (!m_oProgrammingPoints.CustomClientSearch(clientSearch))
                    {
                        // this is the default for the contact search window.
                        eDialogResult = DialogResult.OK;
                    }
                    else
                    {
                        //Retail search was performed
                        eDialogResult = clientSearch.EResult;
                        // Only an OK search takes the form's quote and the chosen client IDs;
                        // clientSelected keeps that ClientID from being overwritten below.
                        if (eDialogResult == DialogResult.OK)
                        {
                            oNewQuote = oFormNewQuote.Quote;
                            oNewQuote.ClientID = clientSearch.ClientID;
                            oNewQuote.ClientIntegrationID = clientSearch.IntegrationID;

                            clientSelected = true;
                        }
                    }
				}
				else
				{
					eDialogResult = oFormNewQuote.ShowDialog(this);
				}

				dtAfterUI = DateTime.Now;
				bUseLatestPK = false;
				bCopyCanceledLines = false;

				// Cancel ends the workflow at once; the using block still disposes the form.
				if (eDialogResult == DialogResult.Cancel)
				{
					return false;
				}

				// The form may own a different quote object, which then replaces the caller's.
				if (oFormNewQuote.GrabQuoteFromMe)
				{
					oNewQuote = oFormNewQuote.Quote;
				}

				// Names and client are taken from the form except for a child whose dialog was
				// skipped. For example, a skipped non-child with a custom-search client gets the
				// form's names but keeps the searched ClientID.
				if (!Child || !bClientSearched)
				{
					oNewQuote.QuotationName = oFormNewQuote.QuoteName;
					oNewQuote.ProjectName = oFormNewQuote.ProjectName;
                    if(!clientSelected)
					    oNewQuote.ClientID = oFormNewQuote.ClientID;
				}
				// A child created without the copy screen takes the sQuoteName argument rather
				// than the parent's name.
				if (Child && AppObject.AppConfig.SkipCopyQuoteScreen)
				{
					oNewQuote.QuotationName = sQuoteName;
				}
				// For a child, canceled lines are copied only when the form was shown and the
				// checkbox exists. A non-child gets its markup type and quote preferences from its
				// client.
				if (Child)
				{
					if (!bClientSearched)
					{
						if (oFormNewQuote.QuoteInterface.chkDeletedCanceled != null)
						{
							bCopyCanceledLines = oFormNewQuote.QuoteInterface.chkDeletedCanceled.Checked;
						}
					}
					bUseLatestPK = oFormNewQuote.UseLatestPK;
				}
				else
				{
					// Get the markup type to be used for the Quote.
					MarkupTypes eMarkupType = ZALDETIA.HelperClasses.PricingHelper.GetNewQuoteMarkupType(oNewQuote.ClientID, AppObject);
					
					// Set the markup type for the quote.
					oNewQuote.SetMarkupType(eMarkupType);

	                // Get the Quote Preferences from the new quote.
	                ZALDETIA.ApplicationObject.QuotePreferencesHelper.SetQuotePreferences(oNewQuote, AppObject);
				}

			    //Set the new quote currency.
                PricingHelper.SetDefaultCurrencyForQuote(oNewQuote, AppObject);

				//Remove the hooks so this object can be disposed.
				oFormNewQuote.OpenQuote -= new FormNewQuote.OnOpenQuote(fNQ_OpenQuote);
				oFormNewQuote.RunPreload -= new FormNewQuote.OnRunPreloadQuoteControlsThread(PreLoadDisplayQuote);
			}

			// OK finishes here. Any other non-Cancel result, such as Yes, continues to the contact
			// steps.
			if (eDialogResult == DialogResult.OK)
			{
				return true;
			}

			// User preferences decide whether the create-preferences offer and the quote
			// preference dialog can appear.
			bool bBrowseContacts = !AppObject.User.ApplicationPreferences.NoContactPrefsInWorkflow;
			bool bContactFound = false;
			bool bContactAdded = false;
			bool bContactUpdated = false;
			bool bContactQuoteUpdated = false;
			bool bQuotePreferences = !AppObject.User.ApplicationPreferences.NoQuotePrefsInWorkflow;
			string sContactSign = AppObject.AppConfig.SystemNameContactSingular;

			// on return have these contact_id and ClientsStruct
			Guid oContactID = Guid.Empty;
			ClientsStruct oContactStruct = new ClientsStruct();

			// Dealer systems skip the contact steps entirely and go to the quote preference
			// section.
			if (!AppObject.AppConfig.DealerSystem)
			{
				// search the contacts
				ZALDETIA.Contacts.clsContacts oContacts = new Contacts.clsContacts(m_oProgrammingPoints, AppObject);
				oContacts.ApplicationObject = AppObject;

				FormContactSearch oFormContactSearch = new FormContactSearch(this.Icon, AppObject, true);

				eDialogResult = oFormContactSearch.ShowDialog(this);
				if (eDialogResult == DialogResult.Cancel)
				{
					return false;
				}

				oContactID = oFormContactSearch.ContactID;
				// A chosen contact is loaded into the struct, and a failed load aborts creation.
				if (oContactID != Guid.Empty)
				{
					bContactFound = true;

					// set the contact in the contacts data object
					oContactStruct = new ClientsStruct();
					if (!oContacts.Load(oContactID, ref oContactStruct, true))
					{
						return false;
					}
				}
				else
				{
					// assume the user chose a different way to fire in a contact so skip the rest of things
					if (eDialogResult == DialogResult.OK)
					{
						return true;
					}

					// jump over to the Contacts form
					using (frmContacts oContactForm = new frmContacts(Icon, AppObject.LocalDataAccess, AppObject.User, AppObject.AppConfig.DiscountCodesVisible, AppObject.UseCustomerListPriceCodes(oNewQuote.ClientID), AppObject.AppConfig.SystemNameContactSingular, AppObject, m_oProgrammingPoints, true))
					{
						oContactForm.ContactsData = new ClientsStruct();

						// make this modal since the user doesn't have to fill it in and close
						eDialogResult = oContactForm.ShowDialog(this);

						if (eDialogResult == DialogResult.Cancel)
						{
							return false;
						}

						// The entered data is used as the shipping contact and is saved only when
						// the user asks to create it. A failed save aborts.
						oContactStruct = oContactForm.ContactsData;
						oContactStruct.ShippingToContact();
						oContactStruct.UsedAsShipping = true;

						if (oContactForm.CreateContactChecked)
						{
							bContactAdded = true;

							// save the new contact
							if (!oContacts.Save(ref oContactStruct, true, false))
							{
								return false;
							}
						}
					}
				}

				// The quote takes whatever contact data was gathered, an empty struct included.
				oNewQuote.clientinfo = oContactStruct;

				// ask to apply the contact preferences to this quote
				if (bContactFound && oContactStruct.HavePreferences)
				{
					if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.Apply + sContactSign + CenterpointResources.Strings.PreferencesToThisQuote, CenterpointResources.Strings.NewQuote, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						bContactQuoteUpdated = true;
					}
				}
				else if (bContactFound && !oContactStruct.HavePreferences && oContactStruct.DisclaimerPreference != string.Empty)
				{
					if (CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.ApplyContactDisclaimerOnly, sContactSign), CenterpointResources.Strings.NewQuote, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						ZALDETIA.ApplicationObject.QuotePreferencesHelper.CopyContactDisclaimerPreferenceToQuote(oNewQuote, oContactStruct.DisclaimerPreference);
						// Marks the disclaimer copy so the quote preference dialog is not offered
						// later.
						bContactUpdated = true;
					}
				}
				else if (bBrowseContacts && (bContactFound || bContactAdded))
				{
					// ask to create preferences on this contact and apply them to this quote
					if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.CreatePreferencesForThis + sContactSign + CenterpointResources.Strings.AndApplyThemToThisQuote, CenterpointResources.Strings.NewQuote, MessageBoxButtons.YesNo) == DialogResult.Yes)
					{
						// show the contact preferences
						FormContactPreferences oContactPrefs = new FormContactPreferences(this.Icon, AppObject, AppObject.LocalDataAccess, m_oProgrammingPoints);
						oContactPrefs.Initialize(true, false);
						oContactPrefs.ContactsData = oContactStruct;
						
						eDialogResult = oContactPrefs.ShowDialog(this);
						oContactStruct = oContactPrefs.ContactsData;

						// Yes on the first preferences form opens the second one with the flags
						// swapped. The result of the last form shown decides Cancel, and the
						// edited contact is saved through Edit.
						if (eDialogResult == DialogResult.Yes)
						{
							FormContactPreferences oModelPrefs = new FormContactPreferences(this.Icon, AppObject, AppObject.LocalDataAccess, m_oProgrammingPoints);
							oModelPrefs.Initialize(false, true);
							oModelPrefs.ContactsData = oContactStruct;

							eDialogResult = oModelPrefs.ShowDialog(this);
							oContactStruct = oModelPrefs.ContactsData;
						}

						if (eDialogResult == DialogResult.Cancel)
						{
							return false;
						}
						
						if (!oContacts.Edit(ref oContactStruct, true, false))
						{
							return false;
						}

						bContactQuoteUpdated = true; // the preferences set on the contact are copied back to the quote below
					}
				}
			}

			// using the contact preferences on the quote
			if (bContactQuoteUpdated)
			{
				List<string> groups = null;
				// groups stays null when preference groups are off or none are defined, and null
				// is then what FilterMe receives.
				if (AppObject.AppConfig.UsePreferenceGroups)
				{
					string userClientSec = string.Empty;
					PreferenceGroupList preferenceGroups = PreferenceGroupHelper.LoadGroupLevelDataFromXml(AppObject.LocalDataAccess.GetNewestVersion(AppObject.LocalDataAccess.GetConfiguratorID(CommonLibrary.ConfiguratorTypes.Quail)).Preferences);

					if (preferenceGroups.Count > 0)
					{
						groups = new List<string>();
					}

					foreach (ZALDETIA.CommonLibrary.PreferenceGroup group in preferenceGroups)
					{

						// A secured group must pass the user check. Unless filtering is user-only,
						// it must also pass the client security check. The client XML is fetched
						// lazily and then reused while it is non-empty.
						if (!string.IsNullOrEmpty(group.Security))
						{
							if (!AppObject.User.ValidateSecurity(group.Security))
							{
								continue;
							}
							if (!AppObject.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity)
							{
								userClientSec = string.IsNullOrEmpty(userClientSec) ? AppObject.DataAccess.GetClientSecurityXML(oNewQuote.ParentClientID, oNewQuote.ClientID) : userClientSec;

								if (!ZALDETIA.User.UserSecurityParser.ValidateSecurity(userClientSec, group.Security))
								{
									continue;
								}
							}
						}
						// Names are upper-cased before the duplicate check, so "Doors" and "DOORS"
						// give one entry.
						if (!groups.Contains(group.GroupName.ToUpper()))
						{
							groups.Add(group.GroupName.ToUpper());
						}
					}
				}
				// The filtered preferences and the contact's margin, tax, freight, labor and
				// pricing values become the quote's preference XML. The two-step margins are taken
				// from the quote itself.
				CommonLibrary.Preferences.clsPreferencesList oPreferenceList = oContactStruct.ConfiguratorPreferences.FilterMe(groups);
				PricingShared.UpdateContactPricingProfile(oContactStruct, AppObject.DataAccess);

				oNewQuote.Preferences = CommonLibrary.Quotation.clsQuotation.GeneratePreferencesXML(oPreferenceList, 
					oContactStruct.MarginAmtPreference, 
					oContactStruct.MarginPctPreference,
					oContactStruct.Tax1Preference, 
					oContactStruct.Tax2Preference, 
					oContactStruct.FreightPctPreference, 
					oContactStruct.FreightAmtPreference, 
					oContactStruct.LaborAmtPreference, 
					oContactStruct.LaborPctPreference,
					oContactStruct.FreightTaxablePreference,
					oContactStruct.LaborTaxablePreference, 
					oContactStruct.DisclaimerPreference, 
					oNewQuote.TwoStepMarginAmtPreference, 
					oNewQuote.TwoStepMarginPctPreference, 
					oContactStruct.DiscountCodes, 
					oContactStruct.CustomerListPriceCodes, 
					0,
					0,
					null, 
					MarkupTypes.Forward,
					oContactStruct.PricingProfile); 

				// The contact's markup type is applied after the XML is built.
				oNewQuote.SetMarkupType(oContactStruct.MarkupType);
			}
			else
			{
				// eDialogResult here comes from the last dialog shown. For a found contact that is
				// the search form, so an OK there skips quote preferences.
				if (eDialogResult == DialogResult.OK)
				{
					return true;
				}

				// ask to apply QuotePreferences or not
				if (bQuotePreferences && !bContactUpdated)
				{
					// The before and after hooks can each veto the quote preference step.
					if (!m_oProgrammingPoints.BeforeQuotePreferences(oNewQuote, AppObject))
					{
						return false;
					}
					ConfiguratorStruct configuratorInfo = AppObject.LocalDataAccess.GetAllConfigurators(false, true)[0];
					QuotePrefs frmQuotePreferences = new QuotePrefs(AppObject.LocalDataAccess,
						configuratorInfo,
						PreferenceTypes.Quote,
						oNewQuote,
						AppObject.User,
						false,
						false,
						AppObject.AppConfig.EnableGCCustomerTaxes,
						AppObject.AppConfig.UseProductGroupDates,
						AppObject.AppConfig.ShowPricingTabOnPreferencesForm,
						AppObject.AppConfig,
						AppObject,
						m_oProgrammingPoints,
						true,
						false);
					frmQuotePreferences.Text = "Quote Preferences";

					eDialogResult = frmQuotePreferences.ShowDialog(this);
					// Yes opens a second preferences form with the last two flags swapped. Cancel
					// on whichever form was shown last aborts the workflow.
					if (eDialogResult == DialogResult.Yes)
					{
						QuotePrefs frmLeftQuotePreferences = new QuotePrefs(AppObject.LocalDataAccess,
							configuratorInfo,
							PreferenceTypes.Quote,
							oNewQuote,
							AppObject.User,
							false,
							false,
							AppObject.AppConfig.EnableGCCustomerTaxes,
							AppObject.AppConfig.UseProductGroupDates,
							AppObject.AppConfig.ShowPricingTabOnPreferencesForm,
							AppObject.AppConfig,
							AppObject,
							m_oProgrammingPoints,
							false,
							true);
						frmLeftQuotePreferences.Text = "Quote Preferences";

						eDialogResult = frmLeftQuotePreferences.ShowDialog(this);
					}

					if (eDialogResult == DialogResult.Cancel)
					{
						return false;
					}
					if (!m_oProgrammingPoints.AfterQuotePreferences(oNewQuote, AppObject))
					{
						return false;
					}
				}
			}

			return true;
		}
		
		/// <summary>
		/// Passes the form's open request to the project tree with its flags unchanged.
		/// </summary>
		private void fNQ_OpenQuote(QuoteArchiveBaseList quotes, bool importQuote, bool useQuoteCache, bool importQuoteInfoOnly)
		{
			projectControl1.FindQuote(quotes, importQuote, useQuoteCache, importQuoteInfoOnly);
		}
		
		#endregion
		#endregion

		#region pk security

		/// <summary>
		/// Returns true when the check is bypassed, when the session-wide result is cached as
		/// valid, or when every needed PK folder and dependency is present or downloaded. It
		/// returns false on a version data error, a declined download or a failed download.
		/// </summary>
		private bool VerifyLatestPKVersion(clsQuotation Quote, bool RespectUserBrandAccess)
		{
			if (AppObject.AppConfig.BypassVerifyLatestPKVersion)
			{
				return true;
			}

			// first, grab a distinct list of the brand id's we need to look for.
			List<int> Brands = null;
			// With no quote, Brands stays null, which stands for all brands.
			if (Quote == null)
			{
				// perf improvement: once we have PK's for a session dont keep it checking for the same thing after 2nd consecutive true
				if (RespectUserBrandAccess && m_bLatestPKVersionIsValid)
					return true;
				
				// for now, have to check all brands.
			}
			else
			{
				// Collects distinct brand IDs across the quote's PK versions; for example,
				// versions with brands {1,2} and {2,3} give [1,2,3].
				PKBrandedVersionInfoList oUsedPKVersions = BuildUsedPKVersionList(Quote);
				Brands = new List<int>();
				foreach (PKBrandedVersionInfo oPKVer in oUsedPKVersions)
				{
					if (oPKVer.Brands != null)
					{
						foreach (int iBrand in oPKVer.Brands)
						{
							if (!Brands.Contains(iBrand))
							{
								Brands.Add(iBrand);
							}
						}
					}
				}
			}

			bool bAllowAutoDownload = false;
			bool bValid = true;

			PKDownloadInfoList oPKsToDownload = new PKDownloadInfoList();

			// Receives the brand list output of PKFolderExists, which this method does not read.
			ZALDETIA.CommonLibrary.Brands.CPBrandList oDummy = default(ZALDETIA.CommonLibrary.Brands.CPBrandList);

			foreach (ConfiguratorStruct oConfigurator in AppObject.LocalDataAccess.GetAllConfigurators(true, true))
			{
				// Only Quail configurators are checked.
				if ((ConfiguratorTypes)oConfigurator.ConfiguratorType == ConfiguratorTypes.Quail)
				{
					List<ZALDETIA.AutoloaderLib.PKBrandDependencies> oMissingDependencies;

					//Queue the main PK when its folder is missing
					if (!AppObject.LocalDataAccess.PKFolderExists(oConfigurator.ConfiguratorID, oConfigurator.PKVersion, Brands, RespectUserBrandAccess, out oDummy, false))
					{
						PKDownloadInfo oItem = new PKDownloadInfo();
						oItem.PKNumber = oConfigurator.PKVersion;
						oItem.ConfiguratorID = oConfigurator.ConfiguratorID;
						oPKsToDownload.Add(oItem);
					}

					//Queue the missing dependencies based on brands
					oMissingDependencies = CheckMissingPKDependencies(oConfigurator.ConfiguratorID, oConfigurator.PKVersion, ref bAllowAutoDownload, Brands, RespectUserBrandAccess);

					foreach (ZALDETIA.AutoloaderLib.PKBrandDependencies oDepends in oMissingDependencies)
					{
						PKDownloadInfo oItem = new PKDownloadInfo();
						oItem.PKNumber = oDepends.PKVersion;
						oItem.ConfiguratorID = oConfigurator.ConfiguratorID;
						oItem.IsDependency = true;
						oItem.Brands = oDepends.Brands;
						oPKsToDownload.Add(oItem);
					}

					bool bOutValid = true;
					string sOutReason = "";
					// Runs over the whole accumulated list, including items queued for earlier
					// configurators. The first invalid result shows its reason and stops the loop.
					FillPKVersionData(oPKsToDownload, oConfigurator.ConfiguratorID, ref bOutValid, ref sOutReason, false);
					if (!bOutValid)
					{
						CommonLibrary.ZALDETIABox.Show(sOutReason, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
						bValid = false;
						break;
					}
				}
			}
			// Both operands are bools, so the non-short-circuit & gives the same result as &&.
			if (oPKsToDownload.Count > 0 & bValid)
			{
				if (CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.TheCurrentPKIsMissingRequiredFilesDoYouWantToDownloadThemNow, CenterpointResources.Strings.PKDownload, MessageBoxButtons.OKCancel) == DialogResult.OK)
				{
					CurrentQuote currentQuote = new CurrentQuote();
					currentQuote.oCurrentOpenQuote = null;
					// The download gets a CurrentQuote whose quote is null, and its result becomes
					// the return value.
					bValid = DoDownloadPK(null, ref currentQuote, oPKsToDownload, bAllowAutoDownload, RespectUserBrandAccess);
				}
				else
				{
					bValid = false;
				}
			}

			// Only session-wide checks refresh the latest configurator versions and the cache.
			// Because a false result is cached too, the next call checks again.
			if (RespectUserBrandAccess && Quote == null)
			{
				AppObject.ConfiguratorLatestVersions = null;

				// update the app object configurator latest versions
				ZALDETIA.CallOldParadigm.CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(AppObject);

				// perf improvement: once we have PK's for a session dont keep it checking for the same thing after 2nd consecutive true
				m_bLatestPKVersionIsValid = bValid;
			}
			return bValid;
		}

		#endregion
	}
}
