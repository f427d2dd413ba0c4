using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.Reporting;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.NetworkInformation;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Metadata.W3cXsd2001;
using System.Security.AccessControl;
using System.Threading;
using System.Windows.Forms;
using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CenterpointUI;
using ZALDETIA.GeneralUI;

namespace WeltaRia.ClientApplication
{
	/// <summary>
	/// Main form for the quoting application.
	/// </summary>
	public partial class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Looks for the matching quote ID in the dictionary.  If not found, calls LoadQuote to get the quote.
		/// Either way it then prints the quote.
		/// </summary>
		/// <param name="gQuoteID"></param>
		private void PrintQuoteFromProjectControl(Guid gQuoteID)
		{
			// An open quote is printed through the normal handler, which uses the quote control's
			// current quote. This is why CurrentQuote is set first.
			if(m_oCQ.ContainsKey(gQuoteID))
			{
				m_oQuoteControl.CurrentQuote = m_oCQ[gQuoteID].oCurrentOpenQuote;
				OnPrintQuote(null, null);
			}
			else
			{
				clsQuotation clsQuote = null;
				
				// The wait cursor is reset in finally, so a failed load does not leave it stuck. A
				// null result prints nothing.
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
				try
				{
					clsQuote = oSQO.LoadQuote(gQuoteID, false, false, AppObject.AppConfig.ApplicationName, false);
				}
				finally
				{
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
				}
				
				if(clsQuote != null)
				{
					Current_PrintQuote(clsQuote, false, false,false);
				}
			}
		}

		/// <summary>
		/// Shows the print or fax screen after a save or submit, but only when the configured
		/// contexts cover every flag in context. With a two-flag context, both flags must be set in
		/// the config value. The fax screen also requires the "FaxQueue" right.
		/// </summary>
		private void PrintAfterSaveOrSubmit(clsQuotation quote, ReportPrintingContextFlags context)
		{
			bool bFaxScreenShown = ((AppObject.AppConfig.ShowFaxScreenOnOrder & context) == context) && AppObject.User.ValidateSecurity("FaxQueue");
			bool bPrintScreenShown = ((AppObject.AppConfig.ShowPrintScreenContext & context) == context);
			
			if(bFaxScreenShown || bPrintScreenShown)
			{
				// Opens the dialog in fax-only mode when the fax screen applies but the print
				// screen does not. Passing true as afterSubmit skips the consistency check and
				// marks the quote as already saved.
				this.Current_PrintQuote(quote, !bPrintScreenShown, true, false);
			}
		}

		/// <summary>
		/// Checks to see if a new catalog version has been released that must be downloaded and installed before a quote can be printed.
		/// </summary>
		/// <param name="quote">The quote to print.</param>
		/// <returns>True if the Print Quote functionality is disabled due to new versions released, False otherwise.</returns>
		private bool CheckDisabledDueToCatalogUpdates(clsQuotation quote)
		{
			// Returns true, after warning the user, when any standard-configurator line belongs to
			// a brand with a newly released catalog or product-filtering version. Catalog versions
			// are checked first. A configured red-band message replaces the default text for both
			// cases.
			if (AppObject.AppConfig.UseCatalogVersionUpdate)
			{

				bool bPopup = this.CatalogVersionDisableFunctionalityOnApp(quote);
				//Catalog version disable should take precedence over product filtering version disable
				if (bPopup)
				{
					if (!String.IsNullOrEmpty(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage))
					{
						MessageBox.Show(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage, CenterpointResources.Strings.CatalogUpdateAvailable, MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
					else
					{
						MessageBox.Show(CenterpointResources.Strings.ANewCatalogVersionHasBeenReleasedUntilTheApplicationIsRestartedFunctionalityWillBeLimited, CenterpointResources.Strings.CatalogUpdateAvailable, 
							MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
					return true;
				}

				bPopup = this.ProductFilteringVersionDisableFunctionalityOnApp(quote);

				if (bPopup)
				{
					if(!String.IsNullOrEmpty(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage))
					{
						MessageBox.Show(AppObject.AppConfig.NewCatalogVersionReleasedRedBandMessage, CenterpointResources.Strings.CentralizedProducteFilteringRuleUpdateAvailable, MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
					else
					{
						MessageBox.Show(CenterpointResources.Strings.NewVersionCentralizeProductFilteringRuleReleased, CenterpointResources.Strings.CentralizedProducteFilteringRuleUpdateAvailable,
							MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Only the first line item of each master decides its configurator type, so every master
		/// must hold at least one line item. An empty or missing new-version list never disables
		/// printing.
		/// </summary>
		private bool CatalogVersionDisableFunctionalityOnApp(clsQuotation oQuote)
		{
			if(AppObject.NewCatalogVersions == null || AppObject.NewCatalogVersions.Count == 0)
			{
				return false;
			}
			bool bDisabled = false;
			// Stops at the first match. One affected master is enough to block printing of the
			// whole quote.
			for(int i = 0; i < oQuote.LineItemMasters.Count; i++)
			{
				for(int j = 0; j < AppObject.NewCatalogVersions.Count; j++)
				{
					if(oQuote.LineItemMasters[i].BrandID == AppObject.NewCatalogVersions[j].BrandID
						&& ((clsLineItem)(oQuote.LineItemMasters[i].LineItems[0])).ConfiguratorType == ConfiguratorTypes.eStandardConfigurator)
					{
						bDisabled = true;
						break;
					}
				}
				if(bDisabled)
				{
					break;
				}
			}
			return bDisabled;
		}

		private bool ProductFilteringVersionDisableFunctionalityOnApp(clsQuotation oQuote)
		{
			// Same rule as the catalog check, matched by brand key against the product-filtering
			// versions.
			bool bDisabled = false;
			for(int i=0; i<oQuote.LineItemMasters.Count;i++)
			{
				if(AppObject.NewProductFilteringVersions != null && AppObject.NewProductFilteringVersions.Count >0)
				{
					if(AppObject.NewProductFilteringVersions.ContainsKey(oQuote.LineItemMasters[i].BrandID) && 
						((clsLineItem)(oQuote.LineItemMasters[i].LineItems[0])).ConfiguratorType == ConfiguratorTypes.eStandardConfigurator)
					{
						bDisabled = true;
						break;
					}
				}
			}
			return bDisabled;
		}

		private void Current_PrintQuote(clsQuotation oQuote, bool FaxOnly, bool afterSubmit, bool DefaultToEmail)
		{
			// Submitting for order skips the consistency check and counts as already saved.
			bool isOrdering = afterSubmit;

			if (CheckDisabledDueToCatalogUpdates(oQuote))
			{
				return;
			}

			// Quotes not open in a tab get a temporary CurrentQuote wrapper. It is never added to
			// m_oCQ, so its dirty state is only what the new instance carries.
			bool isOpenQuote = (oQuote != null) && m_oCQ.ContainsKey(oQuote.QuotationID);
			
			CurrentQuote oCQ;

			if (isOpenQuote)
			{
				oCQ = m_oCQ[oQuote.QuotationID];
			}
			else
			{
				oCQ = new CurrentQuote();
				oCQ.oCurrentOpenQuote = oQuote;
			}

			// Checks the quote against the master point server before anything else. Out-of-sync
			// lines block printing and are listed in the warning. An unreachable server also
			// blocks printing.
			var quickCheckResult = SeparationsHelper.UpdateCalnoVioStatusInformationForQuote(oQuote, AppObject, false);
			
			if(quickCheckResult.Success && quickCheckResult.DataOutOfSync)
			{
				System.Windows.Forms.MessageBox.Show(string.Format(CenterpointResources.Strings.ChangesHaveBeenMadeSinceTheLastTimeQuoteWasOpened
					+ Environment.NewLine + Environment.NewLine + CenterpointResources.Strings.LinesOutOfSync + Environment.NewLine, AppObject.AppConfig.SystemNameRetailQuoteSingular) + string.Join(Environment.NewLine, quickCheckResult.OutOfSyncLines), string.Format(CenterpointResources.Strings.PrintQuote, AppObject.AppConfig.SystemNameRetailQuoteSingular),
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			else if(!quickCheckResult.Success)
			{
				System.Windows.Forms.MessageBox.Show(CenterpointResources.Strings.TheCalnoVioServerCouldNotBeReached, CenterpointResources.Strings.Error,
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}

			// The consistency check runs only for open, unsubmitted, changed quotes, and only for
			// users with the "ConsistencyCheckSave" right. Ordered quotes are never rechecked. A
			// failed check cancels the print.
			if (isOpenQuote && !isOrdering && AppObject.User.ValidateSecurity("ConsistencyCheckSave"))
			{
				if ((oCQ.eIsDirty != DirtyStatus.None || oCQ.QuoteOpenAsDirty) && (oQuote.Status != QuoteStatus.Ordered))
				{
					if(!this.CheckConsistency(oQuote, false))
					{
						return;
					}
				}
			}

			BeforePrintQuoteInfo oBeforePrintQuoteInfo = new BeforePrintQuoteInfo(oQuote, AppObject, oCQ.eIsDirty);
			bool shouldCancel = !m_oProgrammingPoints.BeforePrintQuote(oBeforePrintQuoteInfo);
			
			// The save requested by the programming point runs even when that same programming
			// point cancels the print.
			if (oBeforePrintQuoteInfo.SaveQuote)
			{
				this.Current_SaveQuote(oQuote, true, true, true, false, false, false, false, false, false, true, true, QuoteSaveContext.NoContext);
			}
				
			if (shouldCancel)
			{
				if (!String.IsNullOrEmpty(oBeforePrintQuoteInfo.ErrorToDisplay))
				{
					MessageBox.Show(oBeforePrintQuoteInfo.ErrorToDisplay, string.Format(CenterpointResources.Strings.PrintQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps), MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
				return;
			}
			
			// The open-as-dirty flag is cleared only once the print is allowed to go ahead. The
			// entry is read again and assigned back so the change is stored in the dictionary.
			if (isOpenQuote && oCQ.QuoteOpenAsDirty)
			{
				oCQ = m_oCQ[oQuote.QuotationID];
				oCQ.QuoteOpenAsDirty = false;
				m_oCQ[oQuote.QuotationID] = oCQ;
			}			

			BeforeQuotePrintParameters oBeforePrintParameters = new BeforeQuotePrintParameters(AppObject, oQuote);
			
			if (m_oQuoteControl != null && m_oQuoteControl.MasterControls != null && oQuote != null && m_oQuoteControl.MasterControls.ContainsKey(oQuote.QuotationID))
			{
				oBeforePrintParameters.SelectedLines = m_oQuoteControl.MasterControls[oQuote.QuotationID].GetSelectedLines();
			}

			bool bBeforePrintRetval = m_oProgrammingPoints.BeforeQuotePrint(oBeforePrintParameters);
			
			// Lines are refreshed and the quote marked dirty before the BeforeQuotePrint result is
			// checked. This happens even when that result cancels the print. Lines can only be
			// refreshed when a master control exists for the quote.
			if (oBeforePrintParameters.RefreshLinesAndMarkQuoteDirty)
			{
				if (m_oQuoteControl != null && m_oQuoteControl.MasterControls != null && m_oQuoteControl.MasterControls.ContainsKey(oQuote.QuotationID))
				{
					m_oQuoteControl.RefreshLines(oQuote);
					oQuote.OnSetQuoteDirty(true, oQuote);
				}
				else
				{
					//Incase we are never going to hit the master control for the quote, we still need to set dirty.
					//Set quote dirty obviously doesn't refresh lines, but this shouldn't really have licensing UI
					//Consequences.
					oQuote.OnSetQuoteDirty(true, oQuote);
				}
			}

			if (!bBeforePrintRetval)
			{
				return;
			}

			// An empty or null quote is allowed through only for users with the
			// "MultipleQuotePrinting" right, because they may still pick a multi-quote report.
			if (oQuote == null || oQuote.LineItemMasterCount() == 0)
			{
				if (!AppObject.User.ValidateSecurity("MultipleQuotePrinting"))
				{
					ZALDETIABox.Show(CenterpointResources.Strings.YouMustAddAtLeastOneLineItemToYourQuoteToSeeAPrintedQuote,
						CenterpointResources.Strings.Error, MessageBoxButtons.OK);
					return;
				}
			}
			
			List<Guid> lstClientID = new List<Guid>();
			if (oQuote != null)
			{
				lstClientID.Add(oQuote.ClientID);
			}
			// Quotes not open here, quotes just submitted, and quotes whose lock was lost cannot
			// be saved from this path, so the report dialog treats them as saved.
			bool bAlreadySaved = (!isOpenQuote || afterSubmit || (oCQ.eOpenedLockStatus == OpenedLockStatus.LostLock));
			using (SelectReport oSR = new SelectReport(lstClientID, FaxOnly, AppObject, m_oProgrammingPoints, oQuote, false, DefaultToEmail, bAlreadySaved))
			{
				// The dialog is shown only when it has not already reached OK on construction.
				if (oSR.DialogResult != DialogResult.OK)
				{
					oSR.ShowDialog(this);
				}
				bool printed = false;

				//THIS IS WHERE ALL OF THE ACTUAL REPORT PRINTING STUFF HAPPENS.
				if (oSR.DialogResult == DialogResult.OK)
				{
					if (oSR.ReportQuoteNumber == ReportQuoteNum.SingleQuote)
					{
						// isOrdering is passed as the alreadySaved argument.
						printed = this.PrintChosenReportSingle(oSR, lstClientID, oQuote, isOpenQuote, isOrdering);
					}
					else
					{
						printed = PrintChosenReportMulti(oSR, lstClientID);
					}
				}
				//The programming point is meant to set some parameters that will be accessed in ReportSource, so
				//we should only call it when it was a success.
				if(oQuote != null && printed)
				{
					m_oProgrammingPoints.AfterQuotePrint(oQuote, AppObject);
				}
			}
		}
		
		private bool PrintChosenReportSingle(SelectReport oSR, List<Guid> lstClientID, clsQuotation oQuote, bool isOpenQuote, bool alreadySaved)
		{
			bool signEmailed = false;
	
			// Both cultures are captured before either is switched, so the outer finally can
			// restore them on every return path.
			CultureInfo oCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			CultureInfo oUICulture = Thread.CurrentThread.CurrentUICulture;
			PrintQuoteReport oPQR = null;

			try
			{
				//Switch the application culture to the report culture. (Underlying text strings for the app, basically.)
				if (AppObject.AppConfig.RunApplicationWithReportCulture && (oSR.AlternateCultureID != CultureInfo.InvariantCulture.LCID) &&
					(System.Threading.Thread.CurrentThread.CurrentCulture.LCID != oSR.AlternateCultureID))
				{
					// Only the formatting culture changes here. The UI culture changes later,
					// after the save prompt and the line translation, so those prompts still
					// appear in the user's language.
					System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo(oSR.AlternateCultureID);
				}

				DateTime dtStartTime = DateTime.Now;

				//If there are unsaved changes, ask the user if they want to save first.
				if(oQuote != null && m_oCQ.ContainsKey(oQuote.QuotationID) && m_oCQ[oQuote.QuotationID].eOpenedLockStatus != OpenedLockStatus.LostLock 
					&& m_oCQ[oQuote.QuotationID].eIsDirty != DirtyStatus.None)
				{
					bool bSaved = false;
					// Returning false from the prompt cancels the print. A false bSaved with a
					// true return means printing continues without saving.
					if (!PromptForSaveDuringPrint(oQuote, oSR.ReportQuoteNumber, oSR.FaxReport, oSR.PrintReport, out bSaved))
					{
						return false;
					}

					if (bSaved)
					{
						//Don't generate customer reference number for "Print Ready" state.
						if (!AppObject.User.Manufacturer && !AppObject.AppConfig.RunInRetailMode && AppObject.NetworkIsAvailable)
						{
							if (string.IsNullOrEmpty(oQuote.QuoteNumber))
							{
								//remote user -> just save the quote and get out.
								oQuote.UserQuoteNumber = oQuote.QuoteNumber = AppObject.RemoteDataAccess.GetNextQuoteNumber();
							}

							if (!this.Current_SaveQuote(oQuote, false, true, true, true, true, true, false, alreadySaved, false))
							{
								return false;
							}
						}
						else
						{
							if (!this.Current_SaveQuote(oQuote, false, true, true, true, true, false, false, alreadySaved, false))
							{
								return false;
							}

							if (string.IsNullOrEmpty(oQuote.QuoteNumber) && AppObject.User.Manufacturer && AppObject.NetworkIsAvailable)
							{
								//This basically only happens in one-application mode with customer reference numbers.
								//A remote user should never get here (hence the check for User.Manufacturer) because
								//generating the customer reference number client-side would be a massive security hole,
								//and it should have been generated after saving, either by the SaveQuote programming point
								//or by the code right above this.

								//If we get here it's because the programming point didn't generate the number or the quote
								//is being saved before "Print-Ready". Have to call the server to get the number then, in
								//case there are two users who have the same quote open.

								string quoteNumber = AppObject.RemoteDataAccessSQL.GetQuoteNumber(oQuote.QuotationID);
								if (!string.IsNullOrEmpty(quoteNumber))
								{
									oQuote.UserQuoteNumber = oQuote.QuoteNumber = quoteNumber;
								}
							}
						}
						//this is so that if the below code fails, the user won't get asked a
						//second time if they want to save.  This is a hack at best, but it works....
						alreadySaved = true;
					}
				}


				// Translation may swap in a different quote object. Printing and attachments use
				// oQuoteToPrint, while saving and dirty-marking stay on oQuote.
				clsQuotation oQuoteToPrint = oQuote;
				if (!TranslateLinesDuringPrint(ref oQuoteToPrint, true, oSR.AlternateCultureID))
				{
					return false;
				}

				this.Cursor = Cursors.WaitCursor;

				//Switch the application UI culture to the report culture. (Underlying GUI strings for the app, basically.)
				if (AppObject.AppConfig.RunApplicationWithReportCulture && (oSR.AlternateCultureID != CultureInfo.InvariantCulture.LCID) && (System.Threading.Thread.CurrentThread.CurrentUICulture.LCID != oSR.AlternateCultureID))
				{
					Thread.CurrentThread.CurrentUICulture = new CultureInfo(oSR.AlternateCultureID);
				}

				oPQR = new PrintQuoteReport(AppObject, Assembly.GetExecutingAssembly().Location, this.Icon, this);
				oPQR.SaveQuote += Current_SaveQuoteAndSetDirty;

				if (isOpenQuote)
				{
					// Collects pending edits from the open quote's controls into the quote before
					// the report reads it.
					m_oQuoteControl.AcquireDirtyData(oQuote.QuotationID);
				}

				// Cost is regenerated only for manufacturer users whose report asks for cost. If
				// the update is not confirmed, no report is produced.
				if(oSR.AvailableReportOptions != null && oSR.AvailableReportOptions.GenerateCost && AppObject.User.Manufacturer && PerformUpdateLineItems(oQuoteToPrint, true, false,
					true, true, false, false, true, null, System.Globalization.CultureInfo.InvariantCulture.LCID) != DialogResult.OK)
				{
					this.Cursor = Cursors.Default;
					ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.GeneratingTheCostInformationFailedThePrintedQuoteWillNotBeCreated,
						CenterpointResources.Strings.Error, MessageBoxButtons.OK);
					return false;
				}

				QuotePrintOptions eQPO;
				bool bPrintSetup;

				// Fax resets the cursor at once and skips print setup. The finally below therefore
				// leaves the cursor alone for fax.
				if (oSR.FaxReport)
				{
					this.Cursor = Cursors.Default;
					eQPO = QuotePrintOptions.Fax;
					bPrintSetup = false;
				}
				else
				{
					if(AppObject.AppConfig.UseActiveReports)
					{
						eQPO = (oSR.PrintReport) ? QuotePrintOptions.Printer : QuotePrintOptions.Preview;
						bPrintSetup = oSR.PrintReport;
					}
					else
					{
						throw new Exception("Exception occurred: Crystal Reports no longer used.  Please update your application.");
					}
				}

				try
				{

					// The recorded time starts before the save prompt, so it includes any time
					// spent saving.
					AppObject.InsertPerformanceRecordTimed(dtStartTime, DateTime.Now, oSR.PrintReport ? PerformanceData.TimedInfoOperation.PrintReport : PerformanceData.TimedInfoOperation.FaxReport, true, ConfiguratorTypes.NoConfigurator);

					List<SignedDocumentSignature> allSigs = null;

					bool actionIsCapturingSig = false;

					TabletReportViewerAction action = TabletReportViewerAction.None;
					
					//If the user signed the report, we need to enter tablet mode, which leaves the
					//report open and continually hosts the viewer until the user is finished.
					if (oSR.SignReport)
					{
						// Tablet mode keeps the viewer open. The same signature list is passed on
						// each pass, so signatures build up across repeated viewings.
						oPQR.InTabletMode = true;
						allSigs = new List<SignedDocumentSignature>();
					}

					// The report is shown again for as long as the viewer returns
					// ManageSignatures. Once a signature pass has happened, actionIsCapturingSig
					// stays true, so the signed PDF is attached after the loop.
					do
					{	
						oPQR.TabletModeAction = (actionIsCapturingSig) ? TabletReportViewerAction.ManageSignatures : TabletReportViewerAction.None;

						//Have an active report
						if (oSR.ActiveReport != null)
						{
							oPQR.PrintReport(eQPO, oSR.ActiveReport, oSR.ReportName, oQuoteToPrint, bPrintSetup, m_oProgrammingPoints, oSR.ReportID);

							if (oSR.AvailableReportOptions != null)
							{
								foreach (string optionName in PrintQuoteReport.GetReportOptionsEnabledAndTrue(oSR.AvailableReportOptions.ReportOptionsXml))
								{
#pragma warning disable S2696 // Instance members should not write to "static" fields. Suppression added because of member 'AddPerformanceDataObject'.
									PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.APReportOption, 
										true, ConfiguratorTypes.eReportViewer, 1, false, null, optionName);
#pragma warning restore S2696 // Instance members should not write to "static" fields.
								}
							}

						}
						else
						{
							oPQR.PrintReport(eQPO, oSR.ReportName, oSR.RecordSetPattern, oQuoteToPrint, oSR.AvailableReportOptions, lstClientID,
								oSR.ReportDefinition, true, m_oProgrammingPoints, oSR.CurrentPrintHeader, oSR.LayoutType, oSR.ScriptReferences, allSigs,
								Handle, oSR.ReportID);
						}

						// Only the recordset-based call receives the signature list. Active
						// reports still take part in the loop through TabletModeAction.
						action = oPQR.TabletModeAction;

						if(action == TabletReportViewerAction.ManageSignatures)
						{
							actionIsCapturingSig = true;
						}
					}

					while (action == TabletReportViewerAction.ManageSignatures);

					if(actionIsCapturingSig)
					{
						// Without the generated PDF on disk nothing can be attached. The user is
						// told, and the quote is left unchanged.
						if(string.IsNullOrEmpty(oPQR.PDFLocation) || !File.Exists(oPQR.PDFLocation))
						{
							ZALDETIABox.Show(CenterpointResources.Strings.UnableToAttachTheReportWithSignaturesToTheQuote, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
							actionIsCapturingSig = false;
						}
						else
						{
							DateTime dtGenerated = DateTime.Now;
							// The file name uses the invariant culture because the thread culture
							// may have been switched to the report culture. The name takes the
							// form "Report-" followed by year-month-day-hourminutesecond and
							// ".pdf". The title uses the current culture.
							// Made in a local function (a method of its own): under Mono, which has no WPF, a method that
							// names the TouchQuote window's class can't be compiled, and no report could be printed.
							QuoteAttachmentBase SignedAttachment() => TouchQuote.FormTouchQuoteAssessments.ConstructAssessmentAttachment(oQuoteToPrint, AppObject, File.ReadAllBytes(oPQR.PDFLocation), oSR.ReportName + " - " + dtGenerated.ToString(), "Report-" + dtGenerated.ToString("yyyy-MM-dd-HHmmss", CultureInfo.InvariantCulture) + ".pdf", QuoteAttachmentType.TouchQuoteSignedDocument, dtGenerated);
							var assessment = SignedAttachment();

							if (Guid.TryParse(oSR.ReportID, out var reportID))
							{
								assessment.ReportID = reportID;
							}

							assessment.Signatures = allSigs;
							// The attachment is added to the quote that stays open, not the
							// translated copy, and the quote is marked dirty so the user is
							// prompted to save it.
							oQuote.QuoteAttachments.Add(assessment);
							this.Current_DirtyQuote(true, oQuote);
						}
					}

					if (action == TabletReportViewerAction.Email)
					{
						FormEditFax.EmailQuoteReport(oPQR.PDFLocation, "", oQuoteToPrint.clientinfo.JobEmail, this, out signEmailed);
					}

					// The temporary PDF is deleted only after it has been attached or emailed.
					// Delete failures are ignored so they cannot fail a finished print.
					if(!string.IsNullOrEmpty(oPQR.PDFLocation) && File.Exists(oPQR.PDFLocation))
					{
						try
						{
							File.Delete(oPQR.PDFLocation);
						}
						catch
						{
							//Ignore if we can't delete the file.
						}
					}

				}
				finally
				{
					if (!oSR.FaxReport)
					{
						this.Cursor = Cursors.Default;
					}
				}

				// Opens the contacts tab only for open quotes, since only those have a tab to
				// show.
				if(oPQR.AddContactClicked & isOpenQuote)
				{
					m_oQuoteControl.DisplayQuote(oQuote.QuotationID, QuoteTabs.Contacts);
				}
			}
			finally
			{
				//Restore the original cultures
				Thread.CurrentThread.CurrentCulture = oCulture;
				// Cultures are restored even when printing throws or returns early.
				Thread.CurrentThread.CurrentUICulture = oUICulture;
				if(oPQR != null)
				{
					// Unsubscribing before Dispose stops the form's handler from keeping the
					// report object alive.
					oPQR.SaveQuote -= Current_SaveQuoteAndSetDirty;
					oPQR.Dispose();
					// The second collection frees objects that only became collectable once their
					// finalizers had run, releasing the report's resources before returning.
					GC.Collect();
					GC.WaitForPendingFinalizers();
					GC.Collect();
				}
			}

			return true;
		}
		
		/// <summary>
		/// Prompts once for all dirty open quotes, then lets the user pick quotes to print from a
		/// search screen. Picking any pending-order quote reopens the search. Cancelling the search
		/// returns true without printing.
		/// </summary>
		private bool PrintChosenReportMulti(SelectReport oSR, List< Guid > lstClientID)
		{
			CultureInfo oCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			CultureInfo oUICulture = Thread.CurrentThread.CurrentUICulture;

			PrintQuoteReport oPQR = null;

			try
			{
				//Switch the application culture to the report culture. (Underlying text strings for the app, basically.)
				if (AppObject.AppConfig.RunApplicationWithReportCulture && (oSR.AlternateCultureID != CultureInfo.InvariantCulture.LCID) &&
					(System.Threading.Thread.CurrentThread.CurrentCulture.LCID != oSR.AlternateCultureID))
				{
					System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo(oSR.AlternateCultureID);
				}

				/////////////////////////////////////////////////////////////////////////////////
				/// if any of the quotes in the list are dirty then present a prompt.
				/////////////////////////////////////////////////////////////////////////////////
				bool bDirty = false;
				// Any dirty open quote triggers the prompt, even one the user will not select.
				// Quotes with a lost lock are skipped because they cannot be saved.
				foreach (var cq in m_oCQ.Values)
				{
					if (cq.eOpenedLockStatus != OpenedLockStatus.LostLock && cq.eIsDirty != DirtyStatus.None)
					{
						bDirty = true;
						break;
					}
				}
				if (bDirty)
				{
					bool bSaved = false;
					if (!PromptForSaveDuringPrint(null, oSR.ReportQuoteNumber, oSR.FaxReport, oSR.PrintReport, out bSaved))
					{
						return false;
					}
									
					if (bSaved)
					{
						// Make a list first, order doesn't actually matter, so getting a new ordering is fine for the user.
						// Doing this because if the quote number is generated on the server the dictionary element gets replaced.
						List<CurrentQuote> oCurrentQuotes = new List<CurrentQuote>();

						foreach (CurrentQuote cq in m_oCQ.Values)
						{
							oCurrentQuotes.Add(cq);
						}

						foreach (CurrentQuote cq in oCurrentQuotes)
						{
							if (cq.eOpenedLockStatus != OpenedLockStatus.LostLock && cq.eIsDirty != DirtyStatus.None)
							{
								//Don't generate customer reference number for "Print Ready" state.
								if (!AppObject.User.Manufacturer && !AppObject.AppConfig.RunInRetailMode && AppObject.NetworkIsAvailable)
								{
									if (string.IsNullOrEmpty(cq.oCurrentOpenQuote.QuoteNumber))
									{
										//remote user -> just save the quote and get out.
										cq.oCurrentOpenQuote.UserQuoteNumber = cq.oCurrentOpenQuote.QuoteNumber = AppObject.RemoteDataAccess.GetNextQuoteNumber();
									}

									// A failed save of any quote stops the whole batch, leaving
									// earlier quotes saved.
									if (!this.Current_SaveQuote(cq.oCurrentOpenQuote, false, true, true, true, true, true, false, false, false))
									{
										return false;
									}
								}
								else
								{
									if (!this.Current_SaveQuote(cq.oCurrentOpenQuote, false, true, true, true, true, false, false, false, false))
									{
										return false;
									}

									if (string.IsNullOrEmpty(cq.oCurrentOpenQuote.QuoteNumber) && AppObject.User.Manufacturer && AppObject.NetworkIsAvailable)
									{
										//This basically only happens in one-application mode with customer reference numbers.
										//A remote user should never get here (hence the check for User.Manufacturer) because
										//generating the customer reference number client-side would be a massive security hole,
										//and it should have been generated after saving, either by the SaveQuote programming point
										//or by the code right above this.

										//If we get here it's because the programming point didn't generate the number or the quote
										//is being saved before "Print-Ready". Have to call the server to get the number then, in
										//case there are two users who have the same quote open.

										string quoteNumber = AppObject.RemoteDataAccessSQL.GetQuoteNumber(cq.oCurrentOpenQuote.QuotationID);
										if (!string.IsNullOrEmpty(quoteNumber))
										{
											cq.oCurrentOpenQuote.UserQuoteNumber = cq.oCurrentOpenQuote.QuoteNumber = quoteNumber;
										}
									}
								}
							}
						}
					}
				}
								
				this.Cursor = Cursors.WaitCursor;

				//Switch the application UI culture to the report culture. (Underlying GUI strings for the app, basically.)
				if(AppObject.AppConfig.RunApplicationWithReportCulture && (oSR.AlternateCultureID != CultureInfo.InvariantCulture.LCID) && (System.Threading.Thread.CurrentThread.CurrentUICulture.LCID != oSR.AlternateCultureID))
				{
					Thread.CurrentThread.CurrentUICulture = new CultureInfo(oSR.AlternateCultureID);
				}

				oPQR = new PrintQuoteReport(AppObject, Assembly.GetExecutingAssembly().Location, this.Icon, this);
				oPQR.SaveQuote += Current_SaveQuoteAndSetDirty;

				DialogResult oDialogResult = DialogResult.Retry;

				// Retry is set only by the pending-acknowledgement branch. Any other dialog result
				// ends the loop.
				while(oDialogResult == DialogResult.Retry)
				{
					using(FormQuoteSearch oFSQS = new FormQuoteSearch(AppObject.DataAccess, AppObject, AppObject.User.Manufacturer, true, false, false, false, false, false))
					{
						oDialogResult = oFSQS.ShowDialog(this); // show quote selection screen
						
						List<clsQuotation> lstQuotes = new List<clsQuotation>();
						
						if(oDialogResult == DialogResult.OK)
						{
							QuoteArchiveBaseList lstQuoteInClientRef = oFSQS.QuoteGuids;
							
							clsQuotation loadedQuote;
							
							bool bPendingAcknowledgement = false;
							string sPendingAcknowledgementQuotes = "";
							
							foreach(QuoteArchiveBase qab in lstQuoteInClientRef)
							{
								loadedQuote = new clsQuotation();
								loadedQuote.QuotationID = qab.QuoteID;
								if(!AppObject.User.Manufacturer)
								{
									// Non-manufacturer users print from local data, so a quote
									// that is missing or incomplete locally is imported before
									// loading.
									if(!AppObject.LocalDataAccess.QuoteExists(qab.QuoteID) || AppObject.LocalDataAccess.QuoteHasMissingData(qab.QuoteID))
									{
										this.ImportQuote(qab.QuoteID);
									}
								}
								
								loadedQuote = this.oSQO.LoadQuote(qab.QuoteID, false, false, "Centerpoint", false);
								// A failed translation of any selected quote aborts the whole
								// batch.
								if(!TranslateLinesDuringPrint(ref loadedQuote, true, oSR.AlternateCultureID))
								{
									return false;
								}

								lstQuotes.Add(loadedQuote);
							
								// Every blocked quote is collected before reporting, giving one
								// message such as "ProjA:Q1, ProjB:Q2". No quotes print if any are
								// blocked.
								if(loadedQuote.Status == QuoteStatus.SubmittedForOrder && !AppObject.AppConfig.AllowPrintingOfPendingOrders)
								{
									if(bPendingAcknowledgement)
									{
										sPendingAcknowledgementQuotes = sPendingAcknowledgementQuotes + ", ";
									}
									bPendingAcknowledgement = true;
									sPendingAcknowledgementQuotes = sPendingAcknowledgementQuotes + loadedQuote.ProjectName + ":" + loadedQuote.QuotationName;
								}
							}
							if(!bPendingAcknowledgement)
							{
								QuotePrintOptions eQPO;

								if(oSR.FaxReport)
								{
									this.Cursor = Cursors.Default;
									eQPO = QuotePrintOptions.Fax;
								}
								else
								{
									if(AppObject.AppConfig.UseActiveReports)
									{
										eQPO = (oSR.PrintReport) ? QuotePrintOptions.Printer : QuotePrintOptions.Preview;
									}
									else
									{
										throw new Exception("Exception occurred: Crystal Reports no longer used.  Please update your application.");
									}
								}

								try
								{								
									oPQR.PrintReport(eQPO, oSR.ReportName, oSR.RecordSetPattern, lstQuotes, oSR.AvailableReportOptions, lstClientID,
										oSR.ReportDefinition, true, m_oProgrammingPoints, oSR.CurrentPrintHeader, oSR.LayoutType, oSR.ScriptReferences,
										this.Handle, oSR.ReportID);
								}
								finally
								{
									if(!oSR.FaxReport)
									{
										this.Cursor = Cursors.Default;
									}
								}
							}
							else
							{
								MessageBox.Show(CenterpointResources.Strings.YouSelectedAQuoteThatIsPendingAcknowledgement + sPendingAcknowledgementQuotes + "\n" + CenterpointResources.Strings.PleaseSelectAgain,
									CenterpointResources.Strings.PrintReportError);
								oDialogResult = DialogResult.Retry;
							}
						}
					}
				}
			}
			finally
			{
				//Restore the original cultures
				System.Threading.Thread.CurrentThread.CurrentCulture = oCulture;
				Thread.CurrentThread.CurrentUICulture = oUICulture;
				if(oPQR != null)
				{
					oPQR.SaveQuote -= Current_SaveQuoteAndSetDirty;
					oPQR.Dispose();
					GC.Collect();
					GC.WaitForPendingFinalizers();
					GC.Collect();
				}
			}

			return true;
		}
	}
}
