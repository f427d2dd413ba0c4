/*
 * Copies a quote and handles a few other quote menu commands in the main form. OnCopyQuote takes
 * the source quote from the open-quote table, or loads it, and gives programming-point hooks
 * several chances to stop the copy. It then runs the new-quote workflow, may ask about keeping
 * override prices, updates line items against the PK, copies extra pricing, saves the copy and
 * opens it. Template options are copied by CopyTemplateOptions, which calls OnCopyQuote again for
 * each option child. The header helpers share m_oQuoteHeaderControl1 and m_oQuoteHeaderControl2,
 * which CreateAndUpdateQuoteHeaderControl builds or refreshes before each use. The remaining
 * handlers either need the quote to be open (view XML, rename) or refuse when it is open (reset
 * last update, reset lock).
 */
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using WeltaRia.ExtraPricing;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using WeltaRia.CenterpointResources;
using System;
using System.Collections;
using System.Globalization;
using System.Windows.Forms;
using DialogResult = System.Windows.Forms.DialogResult;

namespace WeltaRia.ClientApplication
{
	public partial class Form1 : Form
	{
		#region "Menu Items Related Handlers"

		/// <summary>
		/// Returns the new quote's ID, or Guid.Empty when a check, hook or dialog stops the copy.
		/// rootParentQuoteId is passed by CopyTemplateOptions so that nested template-option copies
		/// know the top-level quote.
		/// </summary>
		private Guid OnCopyQuote(Guid gQuoteID, ZALDETIA.CommonLibrary.QuoteCopyOptions Options, bool SkipOpenQuoteCheck, string QuoteName, Guid? rootParentQuoteId)
		{
			// endTime and copyTime stay DateTime.MinValue unless the new-quote workflow fills them
			// through its out parameters.
			DateTime startTime = DateTime.Now;
			DateTime endTime = DateTime.MinValue;
			DateTime copyTime = DateTime.MinValue;

			SaveQuoteInfo saveQuoteInfo = null;

			// True only while a quote loaded here still holds its lock; the finally block releases
			// it if the normal path did not.
			var unlockNeeded = false;
			var fstatus = true;
			var bIsAlreadyOpen = false;

			// CopyTemplateOptions passes false, so the open-quote check runs again for every
			// template option that is copied.
			if (!SkipOpenQuoteCheck)
			{
				if (CanOpenQuote() == false) return Guid.Empty;
			}
			PersonalInfoTag ptag;
			ptag.gUserID = AppObject.User.UserID;
			ptag.gMachineID = AppObject.User.MachineID;

			// A placeholder; it is replaced by the open quote or by the loaded one below.
			var pQuote = new clsQuotation(ptag);
			clsQuotation preNewQuoteFormQuote = null;
			DialogResult dr;

			try
			{
				var cq = new CurrentQuote();
				// When the quote is already open, AcquireDirtyData pulls unsaved edits from the UI
				// into the in-memory quote first, so the copy includes them.
				if (m_oCQ.ContainsKey(gQuoteID))
				{
					pQuote = m_oCQ[gQuoteID].oCurrentOpenQuote;
					if (pQuote != null)
					{
						bIsAlreadyOpen = true;
						m_oQuoteControl.AcquireDirtyData(gQuoteID);
						cq = (CurrentQuote)m_oCQ[gQuoteID];
					}
				}

				if (!bIsAlreadyOpen)
				{
					// Loaded here, so gQuoteID must be unlocked later, either after the save or in
					// finally.
					pQuote = oSQO.LoadQuote(gQuoteID, true, false, AppObject.AppConfig.ApplicationName, true);
				}

				// pQuote is null here only when LoadQuote returned null, and that case skips to
				// the failure branch.
				if (bIsAlreadyOpen || (pQuote != null))
				{
					if (bIsAlreadyOpen == false) unlockNeeded = true;
					var dSource = (DealerVendorProcessList)AppObject.VendorProcessList;
					// These vendors are stopped again by StopVendors in the finally block.
					dSource.StartNeededVendors(pQuote, true, AppObject.NetworkIsAvailable);

					AppObject.User.SetUserSecurity(dSource.GetVendorSecurity(AppObject.AppConfig));

					if (bIsAlreadyOpen == false)
					{
						// Brand filtering runs only on a freshly loaded quote; an open quote is
						// used as it is.
						QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, pQuote);
					}

					// A programming point can veto the copy before any work is done.
					fstatus = m_oProgrammingPoints.BeforeQuoteCopy(pQuote, AppObject);
					if (!fstatus)
					{
						return Guid.Empty;
					}

					var overrideNewVersionRequired = false;
					// The checks short-circuit, so the latest-version check runs only if the PK
					// download check passes; overrideNewVersionRequired is set by reference and
					// used later.
					if (!CheckForPKDownloadRequired(pQuote, true, ref cq, ref overrideNewVersionRequired, false, false)
						|| !VerifyLatestPKVersion(pQuote, false))
					{
						return Guid.Empty;
					}

					// A null result means the quote can be copied; otherwise the message is shown
					// with the copy button's text as its caption.
					var errMessage = CopyQuoteHelper.QuoteCanBeCopiedReactive(pQuote, AppObject, overrideNewVersionRequired);
					if (errMessage != null)
					{
						ZALDETIABox.Show(errMessage, toolBarButtonCopyQuote.Text);
						return Guid.Empty;
					}

					Cursor.Current = Cursors.WaitCursor;
					// From here on preNewQuoteFormQuote is the copy being built, while pQuote
					// stays the source.
					preNewQuoteFormQuote = CopyQuoteHelper.CreateCloneBeforeNewQuoteForm(pQuote, AppObject, Options);

					var defaultQuoteName = AppObject.AppConfig.DefaultQuoteName;

					// The caller's name replaces the configured default only when it is not null
					// or empty.
					if (string.IsNullOrEmpty(QuoteName) == false)
					{
						defaultQuoteName = QuoteName;
					}

					// Add the workflow to the copy quote prior to displaying the new quote form.
					if (Current_RunNewQuoteWorkflow(pQuote.ProjectName, defaultQuoteName, ref preNewQuoteFormQuote, pQuote, out endTime, out copyTime, out var useLatestPK, out var openNewRevision, true))
					{
						// KeepContractAdjustment is true only for a template-option copy that has
						// a root parent, which is the case when CopyTemplateOptions makes the
						// call.
						var quoteResets = new QuoteResetFieldsForCopyOptions()
						{
							RemoveSpecialOrderApproval = SpecialOrderShared.RemoveSpecialOrderApprovalOnCopy(pQuote, AppObject),
							ResetSpecialOrderBOM = SpecialOrderShared.ResetSpecialOrderBOMOnCopy(pQuote.HasSpecialOrderLines(), AppObject),	
							KeepSpecialOrderPricing = AppObject.AppConfig.PKSetsSpecialOrderPrice,
							KeepVendorIndependentPricing = AppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.ShowAll,
							KeepContractAdjustment = preNewQuoteFormQuote.ChildType == ChildQuoteTypes.TemplateOption && rootParentQuoteId.HasValue
						};

						CopyQuoteHelper.ProcessCopyAfterNewQuoteForm(pQuote, preNewQuoteFormQuote, AppObject, openNewRevision, m_oProgrammingPoints, quoteResets);

						// Apply the client preferences when the copy belongs to another client
						if (preNewQuoteFormQuote.ClientID != pQuote.ClientID && AppObject.AppConfig.UseClientPreferences)
						{
							ChangeClientNewPreferences.ChangeClientAndCheckPreferences(AppObject, ref preNewQuoteFormQuote);
						}

						var BeforeCopyQuoteBeforeParams = new DuringCopyQuoteBeforeUpdateParameters(preNewQuoteFormQuote, pQuote, AppObject);
						var duringCopyQuoteBeforeUpdateResults = m_oProgrammingPoints.DuringCopyQuoteBeforeUpdateWithOutput(BeforeCopyQuoteBeforeParams);
						var bSkipUpdatePK = duringCopyQuoteBeforeUpdateResults.SkipUpdatePK;
						// A null UseLatestPK from the hook keeps the workflow's choice; any
						// non-null value replaces it.
						useLatestPK = duringCopyQuoteBeforeUpdateResults.UseLatestPK ?? useLatestPK;

						bool bUsePriceOverRide;
						bool bShowPriceOverRide;

						Cursor.Current = Cursors.Default;
						dr = DialogResult.OK;
						// When the hook hides the form, dr stays OK and both override flags are
						// false, so prices are not kept.
						if (duringCopyQuoteBeforeUpdateResults.HidePriceOverrideForm)
						{
							bShowPriceOverRide = false;
							bUsePriceOverRide = false;
						}
						else
						{
							// Determine if we should call Price Override Form to keep prices after a copy
							bool bModifyDlrPriceSecurity = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
							dr = FormPriceOverRide.DetermineIfKeepOverridePricesQuote(preNewQuoteFormQuote, AppObject.User.ApplicationPreferences, AppObject.AppConfig, bModifyDlrPriceSecurity, this, false, false, out bUsePriceOverRide, out bShowPriceOverRide);

							var afterCopyQuotePriceOverrideParams = new DuringCopyQuoteAfterPriceOverrideParameters(AppObject, pQuote, preNewQuoteFormQuote, bUsePriceOverRide, bShowPriceOverRide, bSkipUpdatePK);
							var duringCopyQuoteAfterPriceOverrideFormParams = m_oProgrammingPoints.DuringCopyQuoteAfterPriceOverrideForm(afterCopyQuotePriceOverrideParams);
							// The second hook can change the skip decision made by the first one.
							bSkipUpdatePK = duringCopyQuoteAfterPriceOverrideFormParams.SkipUpdatePK;
						}

						// Any result other than OK from the override form turns into No, which
						// stops the copy further down.
						if (dr == DialogResult.OK)
						{
							UpdateUserSecurityWithQuoteHeaderSettings(preNewQuoteFormQuote, true);
							UpdateQuoteHeaderForCopy(preNewQuoteFormQuote);

							if (!bSkipUpdatePK)
							{
								var tryToAutoResolve = false;
								var beforePKInfo = new BeforeAndAfterQuoteUpdatePKInfo(AppObject, preNewQuoteFormQuote, pQuote, bUsePriceOverRide, tryToAutoResolve);
								// A false return from BeforeQuoteUpdatePK becomes DialogResult.No
								// and stops the copy.
								if (m_oProgrammingPoints.BeforeQuoteUpdatePK(beforePKInfo))
								{
									// The hook can ask for the header to be refreshed again after
									// it changed the quote.
									if (beforePKInfo.UpdateQuoteHeader)
									{
										UpdateQuoteHeaderForCopy(preNewQuoteFormQuote);
									}

									// Example: useLatestPK false and overrideNewVersionRequired
									// true gives pk true; the same value fills both PK arguments.
									var pk = useLatestPK || overrideNewVersionRequired;
									// An archived source quote is handled like a read-only one
									// when the lines are updated.
									var isReadOnlyQuote = pQuote.ReadOnly || pQuote.Status == QuoteStatus.Archived;

									var calledFromCopyQuote = true;
									dr = PerformUpdateLineItems(preNewQuoteFormQuote, bUsePriceOverRide, preNewQuoteFormQuote.GetSpecialHeaderDataBool("ScreensRequired"), bShowPriceOverRide, pk, pk,
																 calledFromCopyQuote, false, null, CultureInfo.InvariantCulture.LCID, true, isReadOnlyQuote, CultureInfo.CurrentCulture.LCID);
								}
								else
								{
									dr = DialogResult.No;
								}
							}
							else
							{
								dr = DialogResult.OK;
							}
						}
						else
						{
							dr = DialogResult.No;
						}

						if (dr == DialogResult.OK)
						{
							// Once a quote updates from updatePK is completed, we'll call AfterQuoteUpdatePK() in Programming Point.
							var afterUpdateParams = new BeforeAndAfterQuoteUpdatePKInfo(AppObject, preNewQuoteFormQuote, bUsePriceOverRide);
							// A false return from the after-update hook turns an OK result into
							// No, which clears the copy.
							if (!m_oProgrammingPoints.AfterQuoteUpdatePK(afterUpdateParams))
							{
								dr = DialogResult.No;
							}
						}

						// If user decides to update P.K. and continue, or does not have
						// a quote version mismatch, continue with copy as usual
						if (dr == DialogResult.OK)
						{
							// Refreshes the header once more after the line update, but only when
							// the header XML exists.
							if (preNewQuoteFormQuote.QuoteHeader.QuoteHeaderXML != null) UpdateQuoteHeaderForCopy(preNewQuoteFormQuote);

							// Copy Extra Pricing
							if (fstatus)
							{
								var extPricer = GetExtraPricingProcessor(pQuote);
								var customerDiscount = GetCustomerDiscount(preNewQuoteFormQuote);
								// The result decides whether the copy is saved and whether its
								// template options are offered.
								fstatus = CopyQuoteHelper.ProcessCopyAfterUpdateLines(pQuote, preNewQuoteFormQuote, AppObject, m_oProgrammingPoints, extPricer, customerDiscount, bUsePriceOverRide, bShowPriceOverRide, quoteResets);
							}

							if (fstatus)
							{
								CopyDealerVendorQuotes(preNewQuoteFormQuote, true);

								// For manufacturer users, the server time is stamped and the copy
								// is added to the recent quotes table before saving.
								if (AppObject.User.Manufacturer)
								{
									// Update the last server update with the server time so that the Quote Closing
									// will not trigger the server identification of server update.
									if (AppObject.RemoteDataAccessSQL != null)
									{
										preNewQuoteFormQuote.LastServerUpdate = AppObject.RemoteDataAccessSQL.GetServerTime();
									}
									AppObject.LocalDataAccess.UpdateUserRecentQuotesTable(preNewQuoteFormQuote.QuotationID, AppObject.User.UserID);
								}
								// The same info object goes to BeforeQuoteSaveEvent here and to
								// AfterQuoteSaveEvent when the copy is opened; TemporarySave is
								// read after the first hook has seen it.
								saveQuoteInfo = new SaveQuoteInfo(AppObject, preNewQuoteFormQuote, false);

								m_oProgrammingPoints.BeforeQuoteSaveEvent(saveQuoteInfo);
								if (preNewQuoteFormQuote.ChildType == ChildQuoteTypes.TemplateOption)
								{
									// GetValueOrDefault gives Guid.Empty when no root parent was
									// passed.
									QuoteHelper.BeforeTemplateOptionSave(m_oProgrammingPoints, AppObject, preNewQuoteFormQuote, rootParentQuoteId.GetValueOrDefault());
								}

								oSQO.SaveQuote(preNewQuoteFormQuote, true, true, false, saveQuoteInfo.TemporarySave);

								// Copy over templates if they were present on the original quote
								// and the user has the proper settings turned on
								if (pQuote.Status == QuoteStatus.QuoteTemplate && (pQuote.ChildQuotes != null) && AppObject.AppConfig.UseQuoteTemplates && AppObject.User.ValidateSecurity("CanCreateTemplates"))
								{
									foreach (QuoteRelationShip child in pQuote.ChildQuotes)
									{
										if (child.ChildType == ChildQuoteTypes.TemplateOption)
										{
											// Template options exist so ask if they want to be copied as well
											string templateName = AppObject.AppConfig.SystemNameTemplateSingular;

											// When the source is itself a template option, the
											// prompt is skipped by using Ignore, which the check
											// below treats like OK.
											dr = pQuote.ChildType == ChildQuoteTypes.TemplateOption ? DialogResult.Ignore : ZALDETIABox.Show(Strings.WouldYouLikeToCopyAll + templateName + Strings.OptionsAndCreateANew + templateName + "?", Strings.Copy + templateName, MessageBoxButtons.YesNo);

											if (dr == DialogResult.Yes)
											{
												// Creating a template needs the network; offline,
												// the answer becomes Ignore, so the options are
												// still copied.
												if (AppObject.NetworkIsAvailable == false)
												{
													ZALDETIABox.Show(Strings.YouAreUnableToCreateAQuoteTemplateWhileWorkingOffline, Strings.Error);
													dr = DialogResult.Ignore;
												}
												else
												{
													var createTemplateForm = new FormCreateTemplate();
													var template = new clsTemplate { QuoteID = preNewQuoteFormQuote.QuotationID, ClientID = preNewQuoteFormQuote.ClientID, Active = AppObject.AppConfig.DefaultNewQuoteTemplatesToActive };

													createTemplateForm.Initialize(AppObject, template, preNewQuoteFormQuote);
													dr = createTemplateForm.ShowDialog(this);
												}
											}

											// Both OK from the template form and Ignore mark the
											// copy as a template and copy its options; No or
											// Cancel skips both.
											if ((dr == DialogResult.OK) || (dr == DialogResult.Ignore))
											{
												preNewQuoteFormQuote.Status = QuoteStatus.QuoteTemplate;
												CopyTemplateOptions(pQuote, preNewQuoteFormQuote, rootParentQuoteId);
											}
											// Only the first template option child triggers
											// this. CopyTemplateOptions itself walks every child
											// relationship.
											break;
										}
									}
								}
							}

							// Releases the lock now and clears the flag so the finally block does
							// not unlock a second time.
							if (!bIsAlreadyOpen)
							{
								unlockNeeded = false;
								AppObject.DataAccess.UnlockQuote(gQuoteID, AppObject.DataAccess.UserID);
							}

							if (fIsManufacturer && fstatus)
							{
								var recentQuotes = new ArrayList();
								recentQuotes.Add(preNewQuoteFormQuote.QuotationID);
								projectControl1.AddRecentQuotes(recentQuotes);
							}
							// Refreshes the project list with the copy even when fstatus became
							// false.
							projectControl1.UpdateQuote(preNewQuoteFormQuote.QuotationID);
						}
						else
						{
							// Clearing the copy here makes the method fall through to Guid.Empty,
							// and the finally block passes null to the vendor host.
							fstatus = false;
							preNewQuoteFormQuote = null;
						}
					}
					else
					{
						fstatus = false;
						preNewQuoteFormQuote = null;
					}
				}
				else
				{
					fstatus = false;
					preNewQuoteFormQuote = null;
				}

				// Added condition for VendorMode so that quote will not open in Vendor mode when
				// it is copied for manufacturer. Before, in Vendor mode, quote gets opened here and
				// then gets closed in finally and the prior manufacturer's program mode could not be set
				// well when it tries to set the mode on close.
				if (fstatus && preNewQuoteFormQuote != null && !AppObject.VendorMode && preNewQuoteFormQuote.DealerVendors.Count == 0)
				{
					Current_OpenQuote(preNewQuoteFormQuote.QuotationID, false, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, SkipOpenQuoteCheck, true, string.Empty, false);
					// AfterQuoteSaveEvent is raised only on this path, after the copy has been
					// opened.
					m_oProgrammingPoints.AfterQuoteSaveEvent(saveQuoteInfo);

					//this code is keeping track about what brands the service charges were added on to get the service part count later on...
					foreach (clsLineItemMaster liMaster in preNewQuoteFormQuote.LineItemMasters)
					{
						foreach (clsLineItem lineItem in liMaster)
						{
							if (lineItem.InstallationCharges.Count > 0)
							{
								AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ServiceChargesReset, true, ConfiguratorTypes.Any, null, false, string.Empty, liMaster.BrandID);
							}
						}
					}

					return preNewQuoteFormQuote.QuotationID;
				}

				return Guid.Empty;
			}

			catch (Exception e)
			{
				// Wraps the error in a new exception whose message carries the original message,
				// source and stack trace; the original exception is not attached as an inner
				// exception.
				throw new Exception(e.Message + Environment.NewLine + e.Source + Environment.NewLine + e.StackTrace);
			}

			finally
			{
				// Still set only when the quote was loaded here and the method left before the
				// explicit unlock.
				if (unlockNeeded)
				{
					AppObject.DataAccess.UnlockQuote(gQuoteID, AppObject.DataAccess.UserID);
				}
				var milliseconds = copyTime.Millisecond - startTime.Millisecond + 1000 * (copyTime.Second - endTime.Second + 60 * (copyTime.Minute - endTime.Minute));
				// Writes a copy-time record and the total copy duration from startTime to now,
				// plus a copy operation count.
				AppObject.InsertPerformanceRecordTimed(startTime.AddMilliseconds(milliseconds), DateTime.Now, TimedInfoOperation.CopyTime, true, ConfiguratorTypes.Any);
				AppObject.InsertPerformanceRecordTimed(startTime, DateTime.Now, TimedInfoOperation.CopyQuote, true, ConfiguratorTypes.Any);
				AppObject.InsertPerformanceRecordOperationTotals(OperationType.Copy, true, ConfiguratorTypes.Any, null, false, string.Empty);
				var dSource = (DealerVendorProcessList)AppObject.VendorProcessList;
				// Stops the vendors that StartNeededVendors started above.
				dSource.StopVendors(true, false);

				// When the Vendor quote is closed, remove the record from Vendor Update
				if (m_oVendorHost != null)
				{
					m_oVendorHost.QuoteIsClosed(preNewQuoteFormQuote);
					AppObject.RunningRemoteVendorFunction = false;
					// The host has requested that this quote be closed, tell the host we are done and will close
					// the user interface
					HideMe();
				}
			}
		}

        private void CopyExtraPricingData(ZALDETIA.CommonLibrary.Quotation.clsQuotation SourceQuote, ZALDETIA.CommonLibrary.Quotation.clsQuotation TargetQuote, bool SourceQuoteIsOpen)
        {
            // The pricer and the discount both come from the source quote; only the target quote
            // is passed on to the copy helper.
            var extPricer = GetExtraPricingProcessor(SourceQuote);

            var customerDiscount = GetCustomerDiscount(SourceQuote);

            CopyQuoteHelper.CopyExtraPricingData(TargetQuote, AppObject, m_oProgrammingPoints, extPricer, customerDiscount);
        }

        /// <summary>
        /// Reuses the pricing object of an open quote; otherwise creates a new one and attaches the
        /// quote. Can return null when CreateExtraPricingClass does.
        /// </summary>
        private AExtraPricing GetExtraPricingProcessor(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            AExtraPricing extraPricer;
            if (m_oCQ.ContainsKey(quote.QuotationID))
            {
                extraPricer = m_oQuoteControl.GetExtraPricing(quote.QuotationID);
            }
            else
            {
                extraPricer = AExtraPricing.CreateExtraPricingClass(AppObject);
                if (extraPricer != null)
                {
                    extraPricer.Quote = quote;
                }
            }
            return extraPricer;
        }

		/// <summary>
		/// Copies each template-option child that is not ordered by calling OnCopyQuote again. For
		/// each successful copy it reloads both options, copies the contract template, saves the
		/// new child under oCopyQuote and unlocks both options.
		/// </summary>
		private void CopyTemplateOptions(clsQuotation oParentQuote, clsQuotation oCopyQuote, Guid? rootParentQuoteId = default(Guid?))
		{
			foreach (QuoteRelationShip oRelationship in oParentQuote.ChildQuotes)
			{
				// Copy options, but only the child template options that are not ordered
				if (oRelationship.ChildType == ChildQuoteTypes.TemplateOption && oRelationship.Status != QuoteStatus.Ordered)
				{
					// rootParentQuoteId ?? oCopyQuote.QuotationID keeps the top-level root at
					// every nesting level; the first level uses the new copy itself.
					var templateOptionGuid = OnCopyQuote(oRelationship.ChildID, null, false, string.Empty, rootParentQuoteId ?? oCopyQuote.QuotationID);
					var bTestInvalidGuid = Guid.Empty;
					// Guid.Empty means the child copy was stopped or not opened, so that child is
					// skipped.
					if (!bTestInvalidGuid.Equals(templateOptionGuid))
					{

						// Both loads are followed by the explicit unlocks at the end of this
						// block.
						var oCopiedFromOption = oSQO.LoadQuote(oRelationship.ChildID, true, false, AppObject.AppConfig.ApplicationName, false);
						var oCopiedToOption = oSQO.LoadQuote(templateOptionGuid, true, false, AppObject.AppConfig.ApplicationName, false);

						if ((oCopiedFromOption != null) && (oCopiedToOption != null))
						{
							var adjustmentInfo = CopyQuoteHelper.CopyContractTemplate(oParentQuote, oCopyQuote, oCopiedFromOption, oCopiedToOption, AppObject, m_oProgrammingPoints);
						    // The root parent falls back to the quote the helper says to adjust
						    // when no root was passed.
						    QuoteHelper.BeforeTemplateOptionSave(m_oProgrammingPoints, AppObject, adjustmentInfo.ChildQuote, rootParentQuoteId ?? adjustmentInfo.QuoteToAdjust.QuotationID);
							SaveChildQuote(oCopyQuote, oCopiedToOption, true);
							AppObject.DataAccess.UnlockQuote(oCopiedFromOption.QuotationID, AppObject.DataAccess.UserID);
							AppObject.DataAccess.UnlockQuote(oCopiedToOption.QuotationID, AppObject.DataAccess.UserID);
						}
					}
				}
			}
		}

		private void UpdateQuotePricing(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			// The discount is -1 when no header control could be created.
			float fDiscount = GetCustomerDiscount(oQuote);
			PricingHelper.UpdateQuotePricing(oQuote, fDiscount, AppObject, m_oProgrammingPoints);
		}

		#endregion

		#region Utility Quote Handlers

		/// <summary>
		/// m_oQuoteHeaderControl1 and m_oQuoteHeaderControl2 are shared by the main grid and all background
		/// quotes, so they need to be disposed only if they contain this specific background quote.
		/// </summary>
		private void DisposeBackgroundQuoteControls(Guid quoteID)
		{
			// Both shared header controls are disposed only when control 2 holds this quote;
			// layout is redone after control 2 is removed.
			if ((m_oQuoteHeaderControl2 != null) && (m_oQuoteHeaderControl2.Quote != null) && (m_oQuoteHeaderControl2.Quote.QuotationID == quoteID))
			{
				if (m_oQuoteHeaderControl1 != null)
				{
					m_oQuoteHeaderControl1.Dispose();
					m_oQuoteHeaderControl1 = null;
				}
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.Dispose();
					m_oQuoteHeaderControl2 = null;
					PerformLayout();
				}
			}
		}

		private float GetCustomerDiscount(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			// -1 is returned when CreateAndUpdateQuoteHeaderControl leaves control 1 null; the
			// call also builds or refreshes the shared controls as a side effect.
			float customerDiscount = -1;
			m_oQuoteBusinessLogic.CreateAndUpdateQuoteHeaderControl(oQuote, false, ref m_oQuoteHeaderControl1, ref m_oQuoteHeaderControl2, m_oQuoteControl, AppObject, m_oProgrammingPoints, ContactsObject, this);
			if (m_oQuoteHeaderControl1 != null)
			{
				customerDiscount = m_oQuoteHeaderControl1.CustomerDiscount;
			}
			return customerDiscount;
		}

		private void UpdateQuoteHeaderForCopy(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			// The true flag prepares the header in copy mode. Control 2 is updated first, then
			// control 1 applies the copy changes, and AcquireDirtyData writes both controls'
			// values back into the quote.
			m_oQuoteBusinessLogic.CreateAndUpdateQuoteHeaderControl(oQuote, true, ref m_oQuoteHeaderControl1, ref m_oQuoteHeaderControl2, m_oQuoteControl, AppObject, m_oProgrammingPoints, ContactsObject, this);
			if (m_oQuoteHeaderControl1 != null)
			{
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.UpdateQuoteHeader(oQuote, oDataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
				}
				m_oQuoteHeaderControl1.UpdateQuoteForCopy();
				m_oQuoteHeaderControl1.AcquireDirtyData();
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.AcquireDirtyData();
				}
			}
		}

		/// <summary>
		/// The UpdateUserSecurityWithQuoteHeaderSettings method updates the current
		/// user configurator security in case the quote header overrides any settings.
		/// </summary>
		/// <param name="oQuote">A clsQuotation of the current quote.</param>
		/// <param name="ForCopy"> whether call is coming from copy context</param>
		private void UpdateUserSecurityWithQuoteHeaderSettings(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, bool ForCopy)
		{
			// Uses the per-quote AppObject when the quote has a master control; the header
			// controls are still built with the form's AppObject.
			var currentAppObject = AppObject;
			if (m_oQuoteControl.MasterControls.ContainsKey(oQuote.QuotationID))
			{
				currentAppObject = m_oQuoteControl.MasterControls[oQuote.QuotationID].AppObject;
			}
			// Security is first reset from the client's settings and then changed by each
			// configurator value in the header.
			currentAppObject.User.ConfiguratorSecurityXML = oDataAccess.GetUserClientSecurity(oQuote.ClientID);
			m_oQuoteBusinessLogic.CreateAndUpdateQuoteHeaderControl(oQuote, ForCopy, ref m_oQuoteHeaderControl1, ref m_oQuoteHeaderControl2, m_oQuoteControl, AppObject, m_oProgrammingPoints, ContactsObject, this);
			if (m_oQuoteHeaderControl1 != null)
			{
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.UpdateQuoteHeader(oQuote, oDataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
				}
				foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue nv in m_oQuoteHeaderControl1.ConfiguratorValues)
				{
					currentAppObject.User.UpdateUserSecurityForConfigurator(nv.Name, nv.Value);
				}
				m_oQuoteHeaderControl1.AcquireDirtyData();
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.AcquireDirtyData();
				}
			}
		}

		/// <summary>
		/// Like UpdateQuoteHeaderForCopy, but with the header in non-copy mode and UpdateQuoteForPK
		/// applied to control 1.
		/// </summary>
		private void UpdateQuoteHeaderForPK(clsQuotation oQuote)
		{
			m_oQuoteBusinessLogic.CreateAndUpdateQuoteHeaderControl(oQuote, false, ref m_oQuoteHeaderControl1, ref m_oQuoteHeaderControl2, m_oQuoteControl, AppObject, m_oProgrammingPoints, ContactsObject, this);
			if (m_oQuoteHeaderControl1 != null)
			{
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.UpdateQuoteHeader(oQuote, oDataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
				}
				m_oQuoteHeaderControl1.UpdateQuoteForPK();
				m_oQuoteHeaderControl1.AcquireDirtyData();
				if (m_oQuoteHeaderControl2 != null)
				{
					m_oQuoteHeaderControl2.AcquireDirtyData();
				}
			}
		}

		public void OnViewQuoteXML(Guid gQuoteID)
		{
			// XML can be shown only for an open quote, because the serialization comes from the
			// open quote object.
			if (m_oCQ.ContainsKey(gQuoteID))
			{
				var frmMsg = new FormViewMessage(m_oCQ[gQuoteID].oCurrentOpenQuote.GetSerialization(null, true));
				frmMsg.ShowDialog(this);
			}
			else
			{
				ZALDETIABox.Show(Strings.CanOnlyViewXMLForCurrentOpenQuote, Strings.Error);
			}
		}

		public void OnResetQuoteLastUpdate(Guid gQuoteID)
		{
			// Refused while the quote is open; after confirmation the server's last-update time is
			// set to DateTime.MinValue.
			if (m_oCQ.ContainsKey(gQuoteID))
			{
				ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOpen, Strings.ResetLastUpdate, MessageBoxButtons.OK);
			}
			else
			{
				if (ZALDETIABox.Show(CreateUnlockWarningMessage(gQuoteID, true), Strings.ResetLastUpdate, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{

					AppObject.RemoteDataAccessSQL.SetLastUpdateTime(gQuoteID, DateTime.MinValue, true, "Reset ServerLastUpdate");
					ZALDETIABox.Show(Strings.LastServerUpdateTimestampHasBeenReset, Strings.ResetLastUpdate);
				}
			}
		}

		public void OnRenameProject(Guid gQuoteID, string NewName)
		{
			// Quotes that are not open are silently ignored.
			if (m_oCQ.ContainsKey(gQuoteID))
			{
				var cq = m_oCQ[gQuoteID];
				// Renaming is blocked for read-only quotes when the user lacks
				// ModifyReadOnlyQuotes, and for archived quotes in all cases.
				if (!(cq.oCurrentOpenQuote.ReadOnly && !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || cq.oCurrentOpenQuote.Status == QuoteStatus.Archived))
				{
					cq.oCurrentOpenQuote.ProjectName = NewName;
					// Writes the changed entry back to m_oCQ before every view is refreshed.
					m_oCQ[gQuoteID] = cq;
					Form_UpdateTheWorld(cq.oCurrentOpenQuote);
				}
			}
		}

		public void OnResetQuoteLock(Guid gQuoteID)
		{
			// Refused while the quote is open in this client.
			if (m_oCQ.ContainsKey(gQuoteID))
			{
				ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOpen, Strings.ResetLock, MessageBoxButtons.OK);
			}
			else
			{
				var qi = AppObject.DataAccess.GetQuoteLimitedInfo(gQuoteID, false);
				// Any status whose name starts with "pending", in any letter case, cannot be
				// unlocked.
				if (qi.Status.ToString().ToLower().StartsWith("pending"))
				{
					ZALDETIABox.Show(Strings.ThisQuoteIsCurrently + qi.Status + Strings.AndCannotBeUnlocked, Strings.ResetLock, MessageBoxButtons.OK);
					return;
				}
				if (ZALDETIABox.Show(CreateUnlockWarningMessage(gQuoteID, false), Strings.ResetLock, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					// Forces the unlock on the remote server only after the user confirms the
					// warning.
					AppObject.RemoteDataAccessSQL.ForceUnlockQuote(gQuoteID, true);
					ZALDETIABox.Show(Strings.QuoteHasBeenUnlocked, Strings.ResetLock);
				}
			}
		}

		#endregion
	}
}
