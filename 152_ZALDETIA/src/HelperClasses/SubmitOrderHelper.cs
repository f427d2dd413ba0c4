/*
 * Decides whether a quote's order action is available and checks a quote before it is saved,
 * certified or ordered. QuoteCanBeOrderedProactive combines security rights, configuration flags,
 * quote status, line colors, line stop types and canceled special-order lines into the order
 * button state and two out flags. ValidQuoteBizLogic is a lazy iterator that yields
 * InvalidQuoteMessage items. For SpecialPending it walks the nested ValidPendingOrderBizLogic and
 * ValidPendingOrderBizLogic2 iterators, and all of them share one ValidQuoteResult whose IsValid
 * each writes in a finally block. The remaining helpers check ship dates, order dates, credit
 * limits, retention, certification, price books and whether product-knowledge updates are needed
 * before ordering.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net.Http;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using honce = ZALDETIA.CallOldParadigm.CallConfigurator;

namespace ZALDETIA.HelperClasses {
	/// <summary>
	/// Stateless helper: every member is static and works only on the application object,
	/// configuration and quote passed in. Several validators change the quote they are given, for
	/// example its expiration date, certificate or a master's stop type.
	/// </summary>
	public class SubmitOrderHelper {
		/// <summary>
		/// The order workflow is shown to every user who lacks the DisableOrderQuotes right.
		/// Holding that right hides it.
		/// </summary>
		public static bool ShowSubmitOrderWorkflow(clsApplicationObject appObject) {
			return !appObject.User.ValidateSecurity("DisableOrderQuotes");
		}

		/// <summary>
		/// Returns whether the order button is enabled. reOrderEnabled tells whether an already
		/// ordered quote may be ordered again. canClickOrderForPP is allowedToModifyQuote combined
		/// with the negated disableOrder flag. result stays false unless
		/// ApplyLineColorToOrderEnabled, the serviceOrder case or the Ordered case sets it, and the
		/// stop-type and canceled-engineering checks at the end can force it back to false.
		/// </summary>
		public static bool QuoteCanBeOrderedProactive(clsApplicationObject appObject, clsQuotation quote, bool applicationDisabled, bool dirtyOrder, OpenedLockStatus openedLockStatus, out bool reOrderEnabled, out bool canClickOrderForPP) {
			var result = false;

			// A null quote yields a disabled button and no programming-point click, but
			// reOrderEnabled is still reported as true.
			if (quote == null) {
				result = false;
				canClickOrderForPP = false;
				reOrderEnabled = true;
			}
			else {
				var disableOrder = false;
				// Example: a user holding both "order" and "OrderStartWorkflow" on a quote already
				// queued for workflow gets false. The same user on a NotQueued quote gets true. A
				// user without "OrderStartWorkflow" gets true whatever the queue state.
				var allowedToModifyQuote = appObject.User.ValidateSecurity("order") && (quote.WorkflowQueueQuoteStatus == WorkflowQueueQuoteStatus.NotQueued || !appObject.User.ValidateSecurity("OrderStartWorkflow"));

				// When offline orders are not allowed and the secure service is unreachable, every
				// output is false and the method returns at once. None of the status, stop-type or
				// canceled-line checks below run in that case.
				if (!appObject.AppConfig.AllowOffLineOrder && !appObject.RemoteDataAccess.HaveServerConnection(appObject.AppConfig.SecureService)) {
					reOrderEnabled = false;
					canClickOrderForPP = false;
					return false;
				}

				// reOrderEnabled defaults to true for every status other than Ordered.
				reOrderEnabled = true;
				if (quote.Status == QuoteStatus.Ordered) {
					// An ordered quote that is unchanged can only be reordered through
					// ForceReorderFromVendor when DisableResaveOrderedQuote is on, POStatusCode is
					// not 3 and the book date is not after the order date. If any of these
					// conditions fails, the ReOrderQuote right also allows it.
					if (!dirtyOrder && appObject.AppConfig.DisableResaveOrderedQuote && quote.POStatusCode != 3 && !(quote.BookDate > quote.OrderDate)) {
						reOrderEnabled = quote.ForceReorderFromVendor;
					}
					else {
						reOrderEnabled = appObject.User.ValidateSecurity("ReOrderQuote") || quote.ForceReorderFromVendor;
					}
				}

				// Read-only quotes (unless the user may modify them), archived quotes and users
				// who cannot save all land here. The order is disabled whatever the warranty test
				// below returns.
				if ((quote.ReadOnly || openedLockStatus == OpenedLockStatus.ReadOnly) && !appObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || quote.Status == QuoteStatus.archive || appObject.User.ValidateSecurity("CannotSaveQuotes")) {
					if (quote.Status != QuoteStatus.recovery && quote.Status != QuoteStatus.Shipped && QuoteHelper.QuoteIsWarrantyOrder(quote)) {
						result = false;
						disableOrder = true;
					}
					else {
						result = false;
						disableOrder = true;
					}
				}
				else {
					result = false;
					// status records whether the quote's status allows the StartedAsPO fallback
					// further down. The cases that set it to false block that fallback.
					var status = true;
					// With the application disabled or no line item masters, no case runs. result
					// stays false but disableOrder also stays false, so canClickOrderForPP can
					// still be true unless the later checks disable it.
					if (!applicationDisabled && quote.LineItemMasters.Count > 0) {
						switch (quote.Status) {
							case QuoteStatus.None:
								// When neither certification nor the contracting booking button is
								// shown, a None quote only needs modify rights and uncolored
								// lines. Otherwise the user must also be allowed to skip
								// certification, and the button stays off while the contracting
								// booking button is shown.
								if (!appObject.AppConfig.CertifyVisible && !appObject.AppConfig.ShowContractingBookingButton) {
									if (allowedToModifyQuote) {
										ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
									}
								}
								else {
									if (!(AllowSkipCertify(appObject, quote) && allowedToModifyQuote)) {
										break;
									}

									if (!appObject.AppConfig.ShowContractingBookingButton) {
										ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
									}
								}
								break;

							case QuoteStatus.SpecialPending:
								if (allowedToModifyQuote) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								break;

							case QuoteStatus.serviceOrder:
								if (allowedToModifyQuote) {
									result = true;
								}
								break;

							case QuoteStatus.Certified:
								if (allowedToModifyQuote) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								break;

							case QuoteStatus.Ack:
								// An acknowledged quote can only be reordered by a manufacturer
								// user, and only when ManufacturerModifyOrderAckQuotes is set.
								if (appObject.User.Manufacturer && appObject.AppConfig.ManufacturerModifyOrderAckQuotes) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								else {
									status = false;
								}
								break;

							case QuoteStatus.OrderHeld:
								if (appObject.User.ValidateSecurity("CanReleaseHeldOrders") || appObject.User.ValidateSecurity("CanEditHeldOrders")) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								break;

							case QuoteStatus.PendingCreditHold:
								if (appObject.User.ValidateSecurity("CanOverrideCreditHold")) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								else {
									status = false;
								}
								break;

							case QuoteStatus.PendingPrePayNumber:
								if (appObject.User.ValidateSecurity("CanOrderCustomPrepay")) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								else {
									status = false;
								}
								break;

							case QuoteStatus.Deleted:
							case QuoteStatus.recovery:
							case QuoteStatus.Worksheet:
							case QuoteStatus.CreditApproval:
							case QuoteStatus.LPOrderHeld:
								status = false;
								break;

							// The Ordered case does not use ApplyLineColorToOrderEnabled. It needs
							// the ReOrderQuote right, reOrderEnabled from above and a dirty order.
							// Example: reOrderEnabled true and dirtyOrder false gives result false
							// and disableOrder false.
							case QuoteStatus.Ordered:
								if (appObject.User.ValidateSecurity("ReOrderQuote")) {
									if (DisableOrderDueToLineColor(appObject, quote)) {
										disableOrder = true;
										break;
									}

									result = reOrderEnabled && dirtyOrder;
									disableOrder = !reOrderEnabled;
								}
								else {
									status = false;
								}
								break;

							case QuoteStatus.Retrieved:
								if (allowedToModifyQuote) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								break;

							case QuoteStatus.Shipped:
								// A shipped quote is only orderable again when it was previously
								// canceled and is not canceled now, and the user holds "order".
								if (quote.PreviousCancelledStatus == CanceledStatus.True && quote.Cancled == CanceledStatus.False && appObject.User.ValidateSecurity("order")) {
									ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
								}
								break;

							// These statuses leave result false and status true, so only the
							// StartedAsPO fallback below can enable ordering for them.
							case QuoteStatus.Accept:
							case QuoteStatus.api:
							case QuoteStatus.customerOrderPortal:
							case QuoteStatus.desktop:
							case QuoteStatus.DesktopSim:
							case QuoteStatus.DesktopTouchscreen:
							case QuoteStatus.Imported:
							case QuoteStatus.Project:
							case QuoteStatus.QuoteTemplate:
							case QuoteStatus.Service:
							case QuoteStatus.ShipVerified:
							case QuoteStatus.WebService: break;
						}

						// Quotes that started as a PO can be enabled here even when their status
						// case did not enable them. The fallback only runs if the case did not set
						// status to false.
						if (quote.StartedAsPO && status && appObject.User.ValidateSecurity("order")) {
							ApplyLineColorToOrderEnabled(appObject, quote, ref result, ref disableOrder);
						}
					}
				}

				// Stop types override everything above: if any master removed OrderOutside,
				// ordering is disabled even when a case enabled it.
				StopTypeAllowableAction allowableOrderActions = DetermineAllowableSendInActionsFromLIMStopTypes(quote);
				if (((int)allowableOrderActions & (int)StopTypeAllowableAction.OrderOutside) == 0) {
					result = false;
					disableOrder = true;
				}

				bool hasCancelLines = false;
				hasCancelLines = QuoteHasCanceledEngineeringLines(quote, appObject);
				// Canceled special-order (engineering) lines disable ordering unless
				// AllowReEngineerCanceledLines is set.
				if (!appObject.AppConfig.AllowReEngineerCanceledLines && hasCancelLines) {
					result = false;
					disableOrder = true;
				}

				canClickOrderForPP = allowedToModifyQuote && !disableOrder;
			}

			return result;
		}

		/// <summary>
		/// Either marks the order disabled because of colored lines or enables the button. It never
		/// sets either flag back to false, so flags raised earlier in the same call stay set.
		/// </summary>
		private static void ApplyLineColorToOrderEnabled(clsApplicationObject appObject, clsQuotation quote, ref bool toolBarButtonOrderEnabled, ref bool disableOrder) {
			if (DisableOrderDueToLineColor(appObject, quote)) {
				disableOrder = true;
				return;
			}

			toolBarButtonOrderEnabled = true;
		}

		/// <summary>
		/// Colored lines only block ordering when DisableOrderForLinesWithColor is on.
		/// </summary>
		private static bool DisableOrderDueToLineColor(ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote) {
			return (appObject.AppConfig.DisableOrderForLinesWithColor && quote.LinesHaveColor());
		}

		/// <summary>
		/// Skipping certification is allowed for everyone by AllowAllUserSkipCertify, for
		/// manufacturer users by AllowSkipCertify, and for manufacturer users by
		/// SkipCertifyForInternalQuotes only when the user id in quote.PIT also belongs to a
		/// manufacturer. The last route needs a remote SQL lookup.
		/// </summary>
		private static bool AllowSkipCertify(clsApplicationObject appObject, clsQuotation quote) {
			if (appObject.AppConfig.AllowAllUserSkipCertify) {
				return true;
			}

			if (appObject.User.Manufacturer && appObject.AppConfig.AllowSkipCertify) {
				return true;
			}

			if (appObject.User.Manufacturer && appObject.AppConfig.SkipCertifyForInternalQuotes) {
				if (appObject.RemoteDataAccessSQL.UserIsManufacturer(quote.PIT.gUserID)) {
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Reduces the masters' stop types to a set of allowed send-in actions, removing flags from
		/// ProceedAny. Example: masters [OK, ProceedIfNotOrdered] give ProceedAny without
		/// OrderOutside. A HardStop master also removes Proceed and ends the scan. Only the
		/// master-level StopType is read, not the child lines.
		/// </summary>
		public static StopTypeAllowableAction DetermineAllowableSendInActionsFromLIMStopTypes(clsQuotation quote) {
			//By default allow all actions.
			StopTypeAllowableAction availableActions = StopTypeAllowableAction.ProceedAny;

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				StopTypeEnum stopType = lim.StopType;

				//As soon as one line is HardStop prevent all ordering actions.
				if (stopType == StopTypeEnum.HardStop) {
					availableActions = availableActions & ~StopTypeAllowableAction.Proceed & ~StopTypeAllowableAction.OrderOutside;
					break;
				}

				//If a line is OK and another is PINO we do not allow ordering from the shop.
				if (stopType == StopTypeEnum.ProceedIfNotOrdered) {
					availableActions &= ~StopTypeAllowableAction.OrderOutside;
				}
			}

			return availableActions;
		}

		/// <summary>
		/// A null quote counts as having no canceled engineering lines.
		/// UseDynamicSpecialOrderStatus chooses between comparing the status enum and comparing
		/// status IDs from the configured list. Both versions search child lines recursively and
		/// stop at the first match.
		/// </summary>
		public static bool QuoteHasCanceledEngineeringLines(clsQuotation quote, clsApplicationObject appObject) {
			if (quote == null) {
				return false;
			}

			bool quoteHasCanceledEngineeringLines = false;
			if (appObject.AppConfig.UseDynamicSpecialOrderStatus) {
				quoteHasCanceledEngineeringLines = QuoteHasCanceledEngineeringLinesDynamic(quote, appObject);
				return quoteHasCanceledEngineeringLines;
			}

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem line in lim.LineItems) {
					quoteHasCanceledEngineeringLines = LineItemHasCanceledEngineeringStatus(line);
					if (quoteHasCanceledEngineeringLines) {
						break;
					}
				}
				if (quoteHasCanceledEngineeringLines) {
					break;
				}
			}

			return quoteHasCanceledEngineeringLines;
		}

		private static bool QuoteHasCanceledEngineeringLinesDynamic(clsQuotation quote, clsApplicationObject appObject) {
			SpecialOrderStatusList specialOrderStatusList = appObject.SpecialOrderStatuses;
			// errId stays -1 when the status list has no entry named after
			// SpecialOrderStatus.Error. Lines then match only if their SpecialOrderStatusID is -1.
			int errId = -1;
			if (specialOrderStatusList.FindSpecialOrderStatus(SpecialOrderStatus.Error.ToString()) != null) {
				errId = specialOrderStatusList.FindSpecialOrderStatus(SpecialOrderStatus.Error.ToString()).ID;
			}

			bool quoteHasCanceledEngineeringLines = false;

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem line in lim.LineItems) {
					quoteHasCanceledEngineeringLines = LineItemHasCanceledEngineeringStatusDynamic(line, errId);
					if (quoteHasCanceledEngineeringLines) {
						break;
					}
				}

				if (quoteHasCanceledEngineeringLines) {
					break;
				}
			}
		
			return quoteHasCanceledEngineeringLines;
		}

		/// <summary>
		/// Depth-first search: a line matches when it is a special-order unit in Error status.
		/// Otherwise its child lines are searched, and the first match ends the search.
		/// </summary>
		private static bool LineItemHasCanceledEngineeringStatus(clsLineItem line) {
			bool hasCanceledEngineeringLine = line.SpecialOrderUnit && line.specialOrderStatus == SpecialOrderStatus.Error;
			if (hasCanceledEngineeringLine) {
				return hasCanceledEngineeringLine;
			}

			foreach (clsLineItem childLine in line.LineItems) {
				hasCanceledEngineeringLine = LineItemHasCanceledEngineeringStatus(childLine);
				if (hasCanceledEngineeringLine) {
					break;
				}
			}
		
			return hasCanceledEngineeringLine;
		}

		/// <summary>
		/// Same search as LineItemHasCanceledEngineeringStatus, but it compares the line's status
		/// ID with the one looked up from the dynamic status list.
		/// </summary>
		private static bool LineItemHasCanceledEngineeringStatusDynamic(clsLineItem line, int errorID) {
			bool hasCanceledEngineeringLine = line.SpecialOrderUnit && line.SpecialOrderStatusID == errorID;
			if (hasCanceledEngineeringLine) {
				return hasCanceledEngineeringLine;
			}

			foreach (clsLineItem childLine in line.LineItems) {
				hasCanceledEngineeringLine = LineItemHasCanceledEngineeringStatusDynamic(childLine, errorID);
				if (hasCanceledEngineeringLine) {
					break;
				}
			}
		
			return hasCanceledEngineeringLine;
		}

		/// <summary>
		/// Which right turns the check on depends on forSubmit: RequireContactAtOrder or
		/// RequireContactAtSave. A missing client info, a null ship name or a whitespace-only ship
		/// name adds a single error. RequireContactIsHardStop makes that error a hard stop;
		/// otherwise it is a warning. A null quote gives an empty list.
		/// </summary>
		public static QuoteHeaderErrorList ValidateSubmit_Contact(clsApplicationObject appObject, clsQuotation quote, bool forSubmit) {
			var qhel = new QuoteHeaderErrorList();
			bool validate = false;

			if (forSubmit) {
				validate = appObject.User.ValidateSecurity("RequireContactAtOrder");
			}
			else {
				validate = appObject.User.ValidateSecurity("RequireContactAtSave");
			}

			if (validate && quote != null) {
				if (quote.clientinfo == null || quote.clientinfo.ShipName == null || quote.clientinfo.ShipName.Trim().Length == 0) {
					QuoteHeaderError qhe = new QuoteHeaderError();
					qhe.ErrorMessage = ZALDETIA.HelperClasses.Resources.Strings.ContactRequiredMessage;
					qhe.ErrorType = appObject.AppConfig.RequireContactIsHardStop ? ErrorTypes.HardStop : ErrorTypes.Warning;
					qhel.Add(qhe);
				}
			}

			return qhel;
		}

		/// <summary>
		/// Runs only when the job ships to the job site outside the service context. The first
		/// missing field wins, in the order name, address, zip, city, state, phone. Each field is
		/// trimmed before the test, so the fields must be non-null strings. Whitespace-only values
		/// count as missing.
		/// </summary>
		public static QuoteHeaderErrorList ValidateSubmit_JobAddress(clsApplicationObject appObject, clsQuotation quote, bool forSubmit) {
			var retList = new QuoteHeaderErrorList();
			bool validate = true;
			string msg = string.Empty;

			if (quote.clientinfo.JobShipToJobSite && quote.clientinfo.WebContext != WebConfiguratorContext.ServiceContext) {
				if (string.IsNullOrEmpty(quote.clientinfo.JobName.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobNameRequiredMessage;
				}
				else if (string.IsNullOrEmpty(quote.clientinfo.JobAddress.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobAddressRequiredMessage;
				}
				else if (string.IsNullOrEmpty(quote.clientinfo.JobZip.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobPostalCodeRequiredMessage;
				}
				else if (string.IsNullOrEmpty(quote.clientinfo.JobCity.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobCityRequiredMessage;
				}
				else if (string.IsNullOrEmpty(quote.clientinfo.JobState.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobStateRequiredMessage;
				}
				else if (string.IsNullOrEmpty(quote.clientinfo.JobPhone.Trim())) {
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobPhoneRequiredMessage;
				}

				validate = string.IsNullOrEmpty(msg);

				// The configured regular expressions run only after every required field passed,
				// state first and then phone. msg is set before the match result is known, but it
				// is only used when validate ends up false.
				if (validate && !string.IsNullOrEmpty(appObject.AppConfig.JobDropShipStateRegEx.Trim())) {
					var stateRegEx = new Regex(appObject.AppConfig.JobDropShipStateRegEx);
					validate = stateRegEx.IsMatch(quote.clientinfo.JobState);
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobStateInvalidMessage;
				}

				if (validate && !string.IsNullOrEmpty(appObject.AppConfig.JobDropShipPhoneNumberRegEx.Trim())) {
					var phoneRegEx = new Regex(appObject.AppConfig.JobDropShipPhoneNumberRegEx);
					validate = phoneRegEx.IsMatch(quote.clientinfo.JobPhone);
					msg = ZALDETIA.HelperClasses.Resources.Strings.JobPhoneInvalidMessage;
				}

				if (!validate) {
					var JobError = new QuoteHeaderError();
					JobError.ErrorMessage = msg;
					retList.Add(JobError);
				}
			}

			return retList;
		}

		/// <summary>
		/// At most one lockout error is added: the loop stops at the first managed accessory dated
		/// before the quote's ship date. Nothing is checked unless EnableLockOutServiceFlag is on.
		/// </summary>
		public static QuoteHeaderErrorList ValidateSubmit_ManagedAccessoryShipDates(clsApplicationObject appObject, clsQuotation quote) {
			//Validation: if any managed accessory has a date before the quote's ship date the order cannot be submitted.
			var qhel = new QuoteHeaderErrorList();
			if (appObject.AppConfig.EnableLockOutServiceFlag) {
				foreach (ManagedAccessory ma in quote.ManagedAccessories) {
					if (ma.CustomerDate < quote.ShipDate) {
						QuoteHeaderError qhe = new QuoteHeaderError();
						qhe.ErrorMessage = ZALDETIA.HelperClasses.Resources.Strings.ManagedAccLockoutErrorMsg;
						qhe.ErrorType = ErrorTypes.HardStop;
						qhel.Add(qhe);
						break;
					}
				}
			}

			return qhel;
		}

		/// <summary>
		/// Checks only the top-level lines of each master, and only those
		/// LineItemHelper.UseShipDateForLine accepts. A line with a ship date is checked against a
		/// minimum date. A line without one (DateTime.MinValue) is checked for a required lead-time
		/// run.
		/// </summary>
		public static QuoteHeaderErrorList ValidateSubmit_LineShipDates(clsApplicationObject appObject, clsQuotation quote) {
			var qhel = new QuoteHeaderErrorList();

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem l in lim.LineItems) {
					if (LineItemHelper.UseShipDateForLine(appObject, l)) {
						if (l.ShipDate != DateTime.MinValue) {
							if (l.productionStatus == ProductionStatus.None && (l.ConfiguratorType == ConfiguratorTypes.Configurator || l.ConfiguratorType == ConfiguratorTypes.NewModel || l.ConfiguratorType == ConfiguratorTypes.NoConfigurator || l.ConfiguratorType == ConfiguratorTypes.FlatMaterial)) {
								// Example: a minimum of 3 days and a lead time of 10 on a priced
								// Configurator line give a check date of today plus 10, so a ship
								// date of today plus 7 is a hard stop. A lead time of -1 or a zero
								// list price leaves only the 3-day minimum.
								DateTime checkShipDate = DateTime.Today.AddDays(appObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays);
								if (appObject.AppConfig.ShipDateRestrictionOnLeadTimes && l.ConfiguratorType == ConfiguratorTypes.Configurator && l.ListPrice > 0 && l.LeadTime != -1) {
									DateTime leadTimeForConfig = DateTime.Today.AddDays(l.LeadTime);
									if (leadTimeForConfig > checkShipDate) {
										checkShipDate = leadTimeForConfig;
									}
								}

								//Check for Ship Date Exceptions
								bool hardStopForShipDateBypass = false;
								// A ship-date exclusion entry for this exact date that lists this
								// line's ID forces the hard stop even when the date is late
								// enough.
								if (quote.ShipDateExclusions.ContainsKey(l.ShipDate)) {
									foreach (AShipDateExclusionMessage exceptionMessage in quote.ShipDateExclusions[l.ShipDate]) {
										if (exceptionMessage.LineItemIDs != null && exceptionMessage.LineItemIDs.Contains(l.LineItemID)) {
											hardStopForShipDateBypass = true;
											break;
										}
									}
								}

								// The single | evaluates both operands. Either a ship date earlier
								// than the check date or an exclusion hit produces one error for
								// this line.
								if (l.ShipDate < checkShipDate | hardStopForShipDateBypass) {
									QuoteHeaderError qhe = new QuoteHeaderError();
									qhe.ErrorMessage = String.Format(ZALDETIA.HelperClasses.Resources.Strings.LineShipDateInvalidMessage, lim.NumberForDisplay, l.Number);
									qhe.ErrorType = ErrorTypes.HardStop;
									qhel.Add(qhe);
								}
							}
						}
						else {
							bool isRequired = false;
							// The ShipDate header field is treated as not required when the header
							// configuration has no entry for it.
							if (appObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShipDate")) {
								isRequired = appObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShipDate"].Required;
							}
							if (isRequired && NeedRunLeadTimeForShipDate(appObject, quote, l)) {
								QuoteHeaderError qhe = new QuoteHeaderError();
								qhe.ErrorMessage = String.Format(ZALDETIA.HelperClasses.Resources.Strings.LineShipDateRequiresLeadTimeMessage, lim.NumberForDisplay, l.Number);
								qhe.ErrorType = ErrorTypes.HardStop;
								qhel.Add(qhe);
							}
						}
					}
				}
			}

			return qhel;
		}

		/// <summary>
		/// Needs UseShipDateRestrictions plus one of two triggers. The first is a lead-time
		/// restriction on a Configurator line that has no lead time yet (-1), is not PK-generated
		/// and is not canceled. The second is an inventory, capacity or shipping-calendar
		/// restriction on a quote whose ship date is locked.
		/// </summary>
		public static bool NeedRunLeadTimeForShipDate(clsApplicationObject appObject, clsQuotation quote, clsLineItem line) {
			if (appObject.AppConfig.UseShipDateRestrictions) {
				if ((appObject.AppConfig.ShipDateRestrictionOnLeadTimes && line.ConfiguratorType == ConfiguratorTypes.Configurator && !line.IsPKGenerated && line.LeadTime == -1 && line.Canceled == CanceledStatus.False) || ((appObject.AppConfig.ShipDateRestrictionOnInsufficientInventory || appObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity || appObject.AppConfig.UseShippingCalendar) && quote.ShipDateLocked)) {
					// && binds tighter than ||. The restriction applies when the quote is not a
					// rush, or when neither the configuration nor the user's right lets rush
					// override it. Example: a rush quote and a user with the
					// RushOverridesShipDateRestrictions right give false.
					if (!appObject.AppConfig.RushOverridesShipDateRestrictions && !appObject.User.ValidateSecurity("RushOverridesShipDateRestrictions") || !quote.Rush) {
						return true;
					}
				}
			}
			
			return false;
		}

		/// <summary>
		/// Line ship dates are validated only for manufacturer users or users allowed to edit them.
		/// The restrictions must be on and the ShipDate header field visible, and line ship dates
		/// must be neither hidden nor read-only. The rush rule is the same as in
		/// NeedRunLeadTimeForShipDate.
		/// </summary>
		public static bool ShouldValidateLineShipDates(clsApplicationObject appObject, clsQuotation quote) {
			if (appObject.User.Manufacturer || appObject.User.ValidateSecurity("EditLineItemShipDate")) {
				if (appObject.AppConfig.UseShipDateRestrictions && appObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShipDate") && appObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShipDate"].Visible && !appObject.AppConfig.baseQuoteHeaderConfiguration.HideLineItemShipDates && !appObject.AppConfig.ShipDateReadOnly) {
					if (!appObject.AppConfig.RushOverridesShipDateRestrictions && !appObject.User.ValidateSecurity("RushOverridesShipDateRestrictions") || !quote.Rush) {
						return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// A mutable flag shared by reference between an iterator, the messages it yields and the
		/// caller. It carries the overall pass or fail of a validation run.
		/// </summary>
		public class ValidQuoteResult {
			public bool IsValid;
		}

		/// <summary>
		/// One validation message. IsLongMessage marks multi-line texts built from per-line
		/// entries.
		/// </summary>
		public class InvalidQuoteMessage {
			public string MessageText { get; private set; }
			public ValidQuoteResult Result { get; private set; }
			public ErrorTypes MessageType { get; private set; }
			public bool IsLongMessage { get; private set; }

			public InvalidQuoteMessage(ValidQuoteResult result, string messageText, ErrorTypes messageType, bool isLongMessage) {
				Result = result;
				MessageText = messageText;
				MessageType = messageType;
				IsLongMessage = isLongMessage;
			}

			/// <summary>
			/// Result is the shared ValidQuoteResult, so this reflects IsValid at the time of the
			/// call, not at creation. A warning whose result the caller later marks invalid also
			/// stops the action.
			/// </summary>
			public bool ShouldStopAction() {
				return MessageType == ErrorTypes.HardStop || !Result.IsValid;
			}
		}

		/// <summary>
		/// A lazy iterator: nothing runs, and result is not reset, until enumeration starts. Checks
		/// run in order and most are skipped once rc is false. After a warning, rc is read back
		/// from result.IsValid, which picks up any change the consumer made through the shared
		/// object. The finally block stores rc into result when enumeration ends or the enumerator
		/// is disposed.
		/// </summary>
		public static IEnumerable<InvalidQuoteMessage> ValidQuoteBizLogic(
			clsApplicationObject appObject,
			clsQuotation quote,
			QuoteStatus targetStatus,
			bool forCancel,
			ValidQuoteResult result,
			DirtyStatus isDirty
		) {
			result.IsValid = true;

			bool rc = true;
			try {
				if (quote.Status == QuoteStatus.QuoteTemplate && string.IsNullOrEmpty(quote.QuotationName)) {
					// Template quotes need a name. Colons are removed from the resource text
					// before it is formatted with the quote number and two configured display
					// names.
					yield return new InvalidQuoteMessage(result, String.Format(ZALDETIA.HelperClasses.Resources.Strings.YouMustEnterQuoteNameForQuoteTemplate.Replace(":", "") , quote.QuoteNumber, appObject.AppConfig.SystemNameRetailQuoteSingularCaps, appObject.AppConfig.SoldToTabName), ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc && targetStatus == QuoteStatus.SpecialPending) {

					// The nested iterator resets result.IsValid to true when it starts and sets it
					// again in its own finally. Reading result.IsValid afterwards therefore gives
					// its outcome.
					foreach (var message in ValidPendingOrderBizLogic(appObject, quote, targetStatus, forCancel, result)) {
						yield return message;
					}

					rc = result.IsValid;
				}

				// The project name and the quotation name are each limited to 50 characters.
				// Longer values are hard stops.
				if (rc && quote.ProjectName != null && quote.ProjectName.Length > 50) {
					yield return new InvalidQuoteMessage(result,
						ZALDETIA.HelperClasses.Resources.Strings.ProjectNameMustBe50CharactersOrLess,
						ErrorTypes.HardStop,
						false);

					rc = false;
				}

				if (rc && quote.QuotationName != null && quote.QuotationName.Length > 50) {
					yield return new InvalidQuoteMessage(result,
						ZALDETIA.HelperClasses.Resources.Strings.QuoteNameMustBe50CharactersOrLess,
						ErrorTypes.HardStop,
						false);

					rc = false;
				}

				if (rc) {
					var sb = new StringBuilder();
					var prefix = new StringBuilder();
					// Any top-level line whose customer or dealer extended price is above this
					// threshold is listed as "master-line , " inside a single hard-stop message.
					double tooLarge = 9999999999999.99;

					foreach (clsLineItemMaster lim in quote.LineItemMasters) {
						foreach (clsLineItem li in lim.LineItems) {
							if (li.CustomerExtendedPrice > tooLarge || li.DealerExtendedPrice > tooLarge) {
								sb.AppendFormat("{0}-{1} , ", lim.NumberForDisplay, li.Number);
							}
						}
					}

					if (sb.Length > 0) {
						rc = false;
						prefix.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.TooLargePriceOrQuantity, sb);
						yield return new InvalidQuoteMessage(result, prefix.ToString(), ErrorTypes.HardStop, false);
					}
				}

				if (rc) {
					var sb = new StringBuilder();
					foreach (clsLineItemMaster lim in quote.LineItemMasters) {
						foreach (clsLineItem li in lim.LineItems) {
							// A room text longer than 250 characters yields one formatted line per
							// offending line item. The resulting long message is a hard stop.
							if (li.Room != null && li.Room.Length > 250) {
								sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.RoomFieldLengthErrorMessage,
									lim.NumberForDisplay,
									li.Number,
									li.Room.Length,
									appObject.AppConfig.CommentRoomFieldTitle
								).AppendLine();
							}
						}
					}

					if (sb.Length > 0) {
						rc = false;
						yield return new InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.HardStop, true);
					}
				}

				if (rc) {
					// logic check to make sure relationships are OK and non-duplicate
					foreach (QuoteRelationShip rsp in quote.ParentQuotes) {
						foreach (QuoteRelationShip rsc in quote.ChildQuotes) {
							if (rc && rsp.ParentID == rsc.ChildID) {
								yield return new InvalidQuoteMessage(result, string.Format(ZALDETIA.HelperClasses.Resources.Strings.RelatedItemIsSetToBeBothAChildAndAParentThisIsNotAllowed, rsp.ParentQuoteNumber), ErrorTypes.HardStop, false);
								rc = false;
								break;
							}
						}
					}
				}

				if (rc) {
					foreach (QuoteRelationShip rsc in quote.ChildQuotes) {
						foreach (QuoteRelationShip rsp in quote.ParentQuotes) {
							if (rc && rsp.ParentID == rsc.ChildID) {
								yield return new InvalidQuoteMessage(result, string.Format(ZALDETIA.HelperClasses.Resources.Strings.RelatedItemIsSetToBeBothAChildAndAParentThisIsNotAllowed, rsp.ParentQuoteNumber), ErrorTypes.HardStop, false);
								rc = false;
								break;
							}
						}
					}
				}

				if (rc) {
					// Each call passes new empty ID sets. The returned master, when not null, is
					// the one named in the duplicate-ID message.
					var lim = quote.LineItemMasters.GetLineWithDuplicateID(new HashSet<Guid>(), new HashSet<Guid>());
					if (lim != null) {
						rc = false;
						var text = string.Format(ZALDETIA.HelperClasses.Resources.Strings.DuplicateLineIDErrorMessage,
							lim.NumberForDisplay,
							appObject.AppConfig.SystemNameRetailQuoteSingular
						);
						yield return new InvalidQuoteMessage(result, text, ErrorTypes.HardStop, false);
					}
				}

				if (rc) {
					if (targetStatus == QuoteStatus.Accept || targetStatus == QuoteStatus.SpecialPending) {
						// Quantity limits only apply when a global maximum (above -1) or
						// per-configurator limits or warnings are configured. They are only
						// checked for Accept and SpecialPending targets.
						if (appObject.AppConfig.MaximumLineQty > -1 || appObject.AppConfig.ConfiguratorQtyLimits.Count > 0 || appObject.AppConfig.ConfiguratorQtyWarnings.Count > 0) {
							var sb = new StringBuilder();
							bool qtyError = false;
							bool qtyWarning = false;
							foreach (clsLineItemMaster lim in quote.LineItemMasters) {
								foreach (clsLineItem li in lim.LineItems) {
									int? val = null;
									// The per-configurator limit and warning are looked up by the
									// numeric value of the line's ConfiguratorType. When no entry
									// exists the value stays null, and comparisons with null are
									// false, so only the global maximum applies.
									if (appObject.AppConfig.ConfiguratorQtyLimits.Count > 0 && appObject.AppConfig.ConfiguratorQtyLimits.ContainsKey((int)li.ConfiguratorType)) {
										val = appObject.AppConfig.ConfiguratorQtyLimits[(int)li.ConfiguratorType];
									}
									int? warningVal = null;
									if (appObject.AppConfig.ConfiguratorQtyWarnings.Count > 0 && appObject.AppConfig.ConfiguratorQtyWarnings.ContainsKey((int)li.ConfiguratorType)) {
										warningVal = appObject.AppConfig.ConfiguratorQtyWarnings[(int)li.ConfiguratorType];
									}

									// A line is over its limit when it exceeds an active global
									// maximum or an active per-configurator limit. Example: global
									// 30, configurator 50, quantity 40 fails the global test, and
									// the next branch reports 30.
									if ((li.Quantity > appObject.AppConfig.MaximumLineQty && appObject.AppConfig.MaximumLineQty > -1) || (val > -1 && li.Quantity > val)) { //Error, add to invalid quotes message (Hardstop if global max is lower)
										// The global maximum is reported when it is active and
										// either lower than the configurator limit or no
										// configurator limit applies. Otherwise the configurator
										// limit is reported. Example: global 100, configurator 50,
										// quantity 80 reports 50.
										if ((appObject.AppConfig.MaximumLineQty < val || !(val > -1)) && appObject.AppConfig.MaximumLineQty > -1) {
											sb.Append(string.Format(ZALDETIA.HelperClasses.Resources.Strings.LineQuantityOverMaxMessage, appObject.AppConfig.MaximumLineQty, lim.NumberForDisplay.ToString(), li.Number.ToString()));
											sb.Append(System.Environment.NewLine);
											qtyError = true;
										}
										else if (val > -1) {
											sb.Append(string.Format(ZALDETIA.HelperClasses.Resources.Strings.LineQuantityOverMaxMessage, val, lim.NumberForDisplay.ToString(), li.Number.ToString()));
											sb.Append(System.Environment.NewLine);
											qtyError = true;
										}
									}
									else {//Check to see if over warning qty
										// Warnings are only checked for lines under every limit.
										// The warning message shows the line's actual quantity.
										if (li.Quantity > warningVal && warningVal > -1) {
											sb.Append(string.Format(ZALDETIA.HelperClasses.Resources.Strings.LargeLineQuantityWarningMessage, li.Quantity, lim.NumberForDisplay.ToString(), li.Number.ToString()));
											sb.Append(System.Environment.NewLine);
											qtyWarning = true;
										}
									}
								}
							}
							// Any quantity error makes the whole text a hard stop, warning lines
							// included. A text with only warnings gets the instruction appended
							// and is yielded as a warning.
							if (qtyError) {
								rc = false;
								yield return new InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.HardStop, true);
							}
							else if (qtyWarning) {
								sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.LargeLineQuantityWarningInstruction);
								yield return new InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.Warning, true);
								rc = result.IsValid;
							}
						}
					}
				}

				// This check does not test rc, so a user who cannot save gets this hard stop even
				// after an earlier failure.
				if (appObject.User.ValidateSecurity("CannotSaveQuotes")) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.ThisQuoteCannotBeSaved, ErrorTypes.HardStop, false);
					rc = false;
				}

				// The limit on line item masters per quote is skipped for users with the
				// OverrideLineItemMasterMaximum right and when the limit is -1.
				if ( rc && appObject.AppConfig.MaximumLineItemMastersPerQuote > -1 && !appObject.User.ValidateSecurity("OverrideLineItemMasterMaximum") && quote.LineItemMasters.Count > appObject.AppConfig.MaximumLineItemMastersPerQuote) {
					yield return new InvalidQuoteMessage(result, string.Format( ZALDETIA.HelperClasses.Resources.Strings.TooManyLineItemMastersMessage, quote.LineItemMasters.Count, appObject.AppConfig.MaximumLineItemMastersPerQuote), ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc && targetStatus == QuoteStatus.Certified) {
					// When lead times are not generated for unapproved custom lines, or when such
					// lines are skipped, unapproved special-order lines are collected. Skipping
					// produces a LeadTimeSkipLines message and keeps rc true. Otherwise the lines
					// make a hard stop.
					if (!appObject.AppConfig.GenerateLeadTimeForNonApprovedCustomlines || appObject.AppConfig.LeadTimeSkipNonApprovedCustomProcessLines) {
						StringBuilder sb = new StringBuilder();
						foreach (clsLineItemMaster lim in quote.LineItemMasters) {
							foreach (clsLineItem li in lim.LineItems) {
								if (li.IsSpecialOrderUnit(appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines) && !li.IsSpecialOrderApproved(appObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)) {
									sb.AppendLine(string.Format(ZALDETIA.HelperClasses.Resources.Strings.SpecialOrderLineNotApprovedMessage, lim.NumberForDisplay, li.Number));
								}
							}
						}

						if (sb.Length > 0) {
							if (appObject.AppConfig.LeadTimeSkipNonApprovedCustomProcessLines) {
								sb.Insert(0, ZALDETIA.HelperClasses.Resources.Strings.LeadTimeWillNotBeGeneratedForTheFollowingLines + System.Environment.NewLine + System.Environment.NewLine);
								yield return new InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.LeadTimeSkipLines, true);
							}
							else {
								rc = false;
								sb.Insert(0, ZALDETIA.HelperClasses.Resources.Strings.AllCustomLinesMustBeApprovedBeforeALeadTimeCanBeGenerated + System.Environment.NewLine + System.Environment.NewLine);
								yield return new InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.HardStop, true);
							}
						}
					}
				}

				if (rc) {
					if (targetStatus == QuoteStatus.Accept
					 || targetStatus == QuoteStatus.Certified
					 || targetStatus == QuoteStatus.Project ||
						 targetStatus == QuoteStatus.SpecialPending) {
						// check for LIMs with Assessments but NO configurations
						foreach (clsLineItemMaster lim in quote.LineItemMasters) {
							// The first master that has an assessment but no configuration stops
							// the check. SpecialPending targets get the order-specific wording.
							if (lim.HasAssessmentWithoutConfiguration()) {
								yield return new InvalidQuoteMessage(result, targetStatus == QuoteStatus.SpecialPending ? ZALDETIA.HelperClasses.Resources.Strings.ActionInvalidForAssessmentStubForOrder : ZALDETIA.HelperClasses.Resources.Strings.ActionInvalidForAssessmentStub, ErrorTypes.HardStop, false);
								rc = false;
								break;
							}
						}
					}
				}

				if (rc && targetStatus == QuoteStatus.SpecialPending) {
					// Check all LIMs with TouchQuotes for Assessment mismatches,
					// if invalid mismatches are found, display a WARNING message.
					foreach (clsLineItemMaster lim in quote.LineItemMasters) {
						// Assessment mismatches only produce a warning. rc then follows whatever
						// the consumer left in result.IsValid.
						if (lim.TouchQuote != null && lim.TouchQuote.HasAssessmentMismatches()) {
							yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.SomeLinesHaveMismatchesBetweenTheAssessmentAndConfiguration, ErrorTypes.Warning, false);
							rc = result.IsValid;
							break;
						}
					}
				}

				if (rc && targetStatus == QuoteStatus.SpecialPending) {
					// The second nested iterator runs only for SpecialPending targets once
					// everything above has passed. Like the first, it resets result and writes its
					// outcome into it.
					foreach (InvalidQuoteMessage message in ValidPendingOrderBizLogic2(appObject, quote, result, isDirty)) {
						yield return message;
					}
					rc = result.IsValid;
				}

				// Attachment file names may be at most 100 characters. The null-conditional Count
				// skips this check when there are no attachments.
				if (rc && quote.QuoteAttachments?.Count > 0) {
					if (quote.QuoteAttachments.Where(qa => qa.AttachmentFileName.Length > 100).Any()) {
						yield return new InvalidQuoteMessage(result, string.Format(ZALDETIA.HelperClasses.Resources.Strings.OneOrMoreAttachmentsHaveFileNamesThatExceedLength, 100.ToString()), ErrorTypes.HardStop, false);
						rc = false;
					}
				}
			}
			finally {
				// Runs when the enumeration finishes or is disposed early, so a consumer that
				// stops after a hard stop still leaves IsValid false.
				result.IsValid = rc;
			}
		}

		//For Pending Orders
		private static IEnumerable<InvalidQuoteMessage> ValidPendingOrderBizLogic(clsApplicationObject appObject, clsQuotation quote, QuoteStatus targetStatus, bool forCancel, ValidQuoteResult result) {
			result.IsValid = true;
			bool rc = true;

			try {
				// An impersonated session can never place an order.
				if (rc && appObject.User.ImpersonatedSession) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.ImpersonateSessionOrderMessage, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc) {
					// An expired price lock blocks ordering unless the request is a cancel. It
					// only blocks quotes whose workflow queue status is not above zero. A lock
					// date of DateTime.MinValue means no lock.
					if (!forCancel && quote.PriceLockExpiration != DateTime.MinValue && quote.PriceLockExpiration < System.DateTime.Today) {
						if (quote.WorkflowQueueQuoteStatus <= 0) {
							string sPriceLockDate = quote.PriceLockExpiration.ToShortDateString();
							yield return new InvalidQuoteMessage(result, string.Format(ZALDETIA.HelperClasses.Resources.Strings.QuoteCannotBeOrderedBecauseThePriceLockExpirationHasPassed, sPriceLockDate), ErrorTypes.HardStop, false);
							rc = false;
						}
					}
				}

				if (rc && !appObject.User.ValidateSecurity("Order")) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.AccessDenied, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc) {
					// Passing null parameters returns the resource message unformatted. A non-null
					// message is a hard stop.
					string effectiveDateMessage = SubmitOrderHelper.ValidateQuoteEffectiveDate(quote, appObject
							, ZALDETIA.HelperClasses.Resources.Strings.QuotesCannotBeOrderedWithAQuoteEffectiveDate
							, ZALDETIA.HelperClasses.Resources.Strings.QuotesCannotBeOrderedWithAFutureQuoteEffectiveDate
							, null);
					if (effectiveDateMessage != null) {
						yield return new InvalidQuoteMessage(result, effectiveDateMessage, ErrorTypes.HardStop, false);
						rc = false;
					}
				}

				if (rc) {
					// Any master with a HardStop or ProceedIfNotOrdered stop type removes
					// OrderOutside, and that blocks the order here.
					StopTypeAllowableAction allowableOrderActions = DetermineAllowableSendInActionsFromLIMStopTypes(quote);

					//Some line has a hardstop and OrderOutside is not allowed.
					if (((int)allowableOrderActions & (int)StopTypeAllowableAction.OrderOutside) == 0) {
						yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.LineHardStopsMessage, ErrorTypes.HardStop, false);
						rc = false;
					}
				}

				if (rc) {
					// allowToContinue is false, so any ship-date problem arrives as a hard stop
					// with an invalid result.
					InvalidQuoteMessage oMessage = ValidateShipDates(appObject.AppConfig, quote, false);

					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}

				if (rc) {
					StatusTypes status = appObject.DataAccess.GetClientStatus(quote.ClientID);
					// Inactive or deleted clients block ordering unless the user holds
					// AllowInactiveOrDeletedClientsToOrder. With that right they only get a
					// warning.
					if (status == StatusTypes.Inactive || status == StatusTypes.Deleted) {
						if (appObject.User.ValidateSecurity("AllowInactiveOrDeletedClientsToOrder")) {
							yield return new InvalidQuoteMessage(result, String.Format(ZALDETIA.HelperClasses.Resources.Strings.AllowInactiveClientsToOrder, appObject.AppConfig.SystemNameClientSingular), ErrorTypes.Warning, false);
							rc = result.IsValid;
						}
						else {
							yield return new InvalidQuoteMessage(result, String.Format(ZALDETIA.HelperClasses.Resources.Strings.PreventInactiveOrDeletedClientsToOrder, appObject.AppConfig.SystemNameClientSingular), ErrorTypes.HardStop, false);
							rc = false;
						}
					}
				}

				if (rc) {
					// A null result means no credit check is configured or the quote is within the
					// limit. A warning stops the order only if its result becomes invalid.
					InvalidQuoteMessage oMessage = SubmitOrderHelper.PerformCreditCheck(appObject, CreditCheckContext.Order, quote);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}

				// A quote already in Ordered status in Remote separation mode must reach the
				// configured authorization endpoint before it can be reordered. Any exception from
				// that request, including an invalid base address, counts as a connectivity
				// failure.
				if (rc && quote.Status == QuoteStatus.Ordered) {
					if (appObject.AppConfig.SeparationMode == CommonLibrary.SeparationMode.SeparationMode.Remote) {
						// The probe runs when the auth path is configured or WebCP is off.
						// GetAsync is waited on synchronously. Only an exception marks failure, so
						// a response with any HTTP status counts as reachable.
						if (!string.IsNullOrEmpty(appObject.AppConfig.CalnoVioAuthApiPath) || !appObject.AppConfig.WebCPEnabled) {
							var bSuccess = true;
							try {
								HttpClient client = new HttpClient();
								client.BaseAddress = new Uri(appObject.AppConfig.CalnoVioAuthApiPath);
								var task = client.GetAsync("");
								task.Wait();
							}
							catch {
								bSuccess = false;
							}
							if (!bSuccess) {
								yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.UnableToReorderDueToConnectivityIssues, ErrorTypes.HardStop, false);
							}

							rc = bSuccess;
						}
					}
				}
			}
			finally {
				// Publishes this iterator's outcome to the shared result. The caller reads it
				// after the foreach ends.
				result.IsValid = rc;
			}
		}

		/// <summary>
		/// Returns null unless the effective date is overridden. With the
		/// CanOrderWithPastQuoteEffectiveDate right, only an effective date after today is refused.
		/// Example: overridden and dated tomorrow returns the future message. Without the right,
		/// any override is refused. Parameters, when not null, are formatted into the chosen
		/// message.
		/// </summary>
		public static string ValidateQuoteEffectiveDate(clsQuotation quote, clsApplicationObject appObject, string EffectiveDateDisallowedMessage, string FutureEffectiveDateDisallowedMessage, object[] Parameters) {
			string message = null;

			if (quote.IsEffectiveDateOverridden) {
				if (appObject.User.ValidateSecurity("CanOrderWithPastQuoteEffectiveDate")) {
					DateTime? effectiveDate = quote.EffectiveDate;
					if (effectiveDate.HasValue && effectiveDate.Value > DateTime.Today) {
						message = FutureEffectiveDateDisallowedMessage;
					}
				}
				else {
					message = EffectiveDateDisallowedMessage;
				}

				if (!string.IsNullOrEmpty(message) && Parameters != null) {
					message = string.Format(message, Parameters);
				}
			}

			return message;
		}

		/// <summary>
		/// The second set of order checks. They run after the assessment and stop-type checks and
		/// share the same result object and early-exit pattern.
		/// </summary>
		private static IEnumerable<InvalidQuoteMessage> ValidPendingOrderBizLogic2(clsApplicationObject appObject, clsQuotation quote, ValidQuoteResult result, DirtyStatus isDirty) {
			result.IsValid = true;
			bool rc = true;

			try {
				// Lines that failed engineering block the order unless AllowOrderWithDeniedLines
				// is set. The same flag is passed on as deniedLinesAreOK for the next check.
				if (rc && !appObject.AppConfig.AllowOrderWithDeniedLines && !NoLinesFailedEngineering(appObject.AppConfig, quote)) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.SomeSpecialOrderLinesCannotBeCreatedTheyNeedToBeDeletedOrReSubmitedToEngineering, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc && !NoLinesNeedEngineering(appObject.AppConfig, quote, appObject.AppConfig.AllowOrderWithDeniedLines)) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.SomeLinesRequireEngineeringThisQuoteMustBeSubmittedForEngineeringBeforeItCanBeOrdered, ErrorTypes.HardStop, false);
					rc = false;
				}

				// Reordering is refused when every top-level line has left ProductionStatus.None.
				// A quote with no lines also counts as fully locked.
				if (rc && appObject.AppConfig.CheckLineLocked && AllLinesLockedForProduction(quote)) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.AllLinesAreLockedForProductionThisOrderCannotBeReordered, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc && quote.QuoteFlag != QuoteFlags.None) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.ThisQuotationHasBeenFlaggedForFollowUpPleaseClearTheFlagBeforeOrdering, ErrorTypes.HardStop, false);
					rc = false;
				}

				// Every top-level line must have ConfigurationStatus.None. Any other status needs
				// attention first.
				if (rc && !NoLinesHaveConfigurationStatusOtherThan(quote, ConfigurationStatus.None)) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.ThisQuotationHasLinesThatRequireAttentionInCannotBeOrderedUntilTheStatusOfTheseLinesHasChanged, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc && quote.Hold) {
					yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.ThisQuotationHasBeenPlacedOnHoldItCannotBeOrderedUntilTheHoldStatusIsRemoved, ErrorTypes.HardStop, false);
					rc = false;
				}

				if (rc) {
					InvalidQuoteMessage oMessage = NoLinesOverMaximumQty(quote);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}

				if (rc) {
					InvalidQuoteMessage oMessage = CheckRequiresRetention(appObject, quote);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}

				// Users with the CanOverrideCreditHold right skip the credit-hold check. The
				// lookup goes through the SQL or the other remote data access, as UseRDASQL
				// decides. Manufacturer users get different wording.
				if (rc && !appObject.User.ValidateSecurity("CanOverrideCreditHold")) {
					bool quoteClientHasCreditHold;

					if (WorkflowHelperShared.UseRDASQL(appObject)) {
						quoteClientHasCreditHold = appObject.RemoteDataAccessSQL.IsClientOnCreditHold(quote.ClientID);
					}
					else {
						quoteClientHasCreditHold = appObject.RemoteDataAccess.IsClientOnCreditHold(quote.ClientID);
					}

					if (quoteClientHasCreditHold) {
						string message;
						if (appObject.User.Manufacturer) {
							message = ZALDETIA.HelperClasses.Resources.Strings.ThisClientRecordHasBeenPlacedOnHold;
						}
						else {
							message = ZALDETIA.HelperClasses.Resources.Strings.YourClientRecordHasBeenPlacedOnHoldPleaseContactCustomerSupport;
						}

						yield return new InvalidQuoteMessage(result, message, ErrorTypes.HardStop, false);
						rc = false;
					}
				}

				if (rc) {
					// This call can change the quote itself, setting its expiration date and XML
					// certificate, even when it returns no message.
					InvalidQuoteMessage oMessage = ValidatePendingOrderCertified(appObject, quote, isDirty);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}
			}
			finally {
				result.IsValid = rc;
			}
		}

		/// <summary>
		/// Returns null when neither product-group dates nor line dates are enforced, or when the
		/// quote's ship date is already before today. Lines without start or stop dates are
		/// skipped, as are canceled or deleted lines and PO lines with an order quantity of zero or
		/// less.
		/// </summary>
		public static InvalidQuoteMessage ValidateShipDates(ApplicationConfiguration.clsApplicationConfiguration appConfig, clsQuotation quote, bool allowToContinue) {
			if ((!appConfig.UseProductGroupDates && !appConfig.EnforceLineItemDates) || quote.ShipDate < System.DateTime.Today) {
				return null;
			}
			StringBuilder sb = new StringBuilder();
			InvalidQuoteMessage oMessage;
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				if (!lim.AllLinesCanceledOrDeleted()) {
					foreach (clsLineItem li in lim.LineItems) {
						if (li.StartShipDate == DateTime.MinValue && li.StopShipDate == DateTime.MinValue) {
							continue;
						}
						if (li.Canceled == CanceledStatus.True || li.Deleted) {
							continue;
						}
						if (li.POLineItem != null && li.POLineItem.OrderQty <= 0) {
							continue;
						}
						if (li.ShipDate < li.StartShipDate) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineStartShipDate, lim.NumberForDisplay, li.Number, li.Description, li.StartShipDate.ToShortDateString()).AppendLine();
						}
						else if (li.ShipDate >= li.StopShipDate && li.StopShipDate > DateTime.MinValue) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineStopShipDate, lim.NumberForDisplay, li.Number, li.Description, li.StopShipDate.ToShortDateString()).AppendLine();
						}
					}
				}
			}
			if (sb.Length > 0) {
				sb.Insert(0, ZALDETIA.HelperClasses.Resources.Strings.TheFollowingItemSAreNotAvailableOnTheDateRequested + System.Environment.NewLine + System.Environment.NewLine);
				// allowToContinue turns the list into a question with a valid result. Otherwise it
				// is a hard stop with an invalid result. Each returned message has its own new
				// result object.
				if (allowToContinue) {
					sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.WouldYouLikeToContinue);
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = true }, sb.ToString(), ErrorTypes.Warning, true);
				}
				else {
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, sb.ToString(), ErrorTypes.HardStop, true);
				}
				return oMessage;
			}
			return null;
		}

		/// <summary>
		/// The context picks the order or certify settings. The SQL path returns the answer
		/// directly. The other path returns a code, and any code other than Success becomes a
		/// server-error hard stop. When the quote exceeds the limit, #CLIENT# in the configured
		/// message is replaced by the client name. The result is a warning when proceeding is
		/// allowed by configuration or right, and a hard stop otherwise.
		/// </summary>
		public static InvalidQuoteMessage PerformCreditCheck(clsApplicationObject appObject, CreditCheckContext context, clsQuotation quote) {
			bool isAtOrder = context == CreditCheckContext.Order;

			if (isAtOrder ? appObject.AppConfig.CheckCreditLimitAtOrder : appObject.AppConfig.CheckCreditLimitAtCertify) {
				bool exceedsCreditLimit;

				if (WorkflowHelperShared.UseRDASQL(appObject)) {
					exceedsCreditLimit = appObject.RemoteDataAccessSQL.WillQuoteExceedClientCreditLimit(quote.ClientID, quote.QuotationID, quote.GetTotalDealerPrice(appObject.AppConfig.PackingChargeIncludedInHandling, appObject.AppConfig.PackingChargeIncludeQuantity),
						quote.CashDepositsTotal(appObject.AppConfig.IncludeIncompletePaymentsInTotals), false, appObject.AppConfig.CheckOutstandingQuotesInCreditLimitChecks,
						appObject.AppConfig.DeductCashDepositsInCreditCheck, appObject.AppConfig.DeductCreditMemosInCreditCheck, appObject.AppConfig.PackingChargeIncludedInHandling, appObject.AppConfig.PackingChargeIncludeQuantity);
				}
				else {
					if (appObject.RemoteDataAccess.WillQuoteExceedClientCreditLimit(quote.ClientID, quote.QuotationID, quote.GetTotalDealerPrice(appObject.AppConfig.PackingChargeIncludedInHandling, appObject.AppConfig.PackingChargeIncludeQuantity),
						quote.CashDepositsTotal(appObject.AppConfig.IncludeIncompletePaymentsInTotals), false, appObject.AppConfig.CheckOutstandingQuotesInCreditLimitChecks,
						appObject.AppConfig.DeductCashDepositsInCreditCheck, appObject.AppConfig.DeductCreditMemosInCreditCheck, out exceedsCreditLimit, appObject.AppConfig.PackingChargeIncludedInHandling, appObject.AppConfig.PackingChargeIncludeQuantity) != WeltaRia.WebCommon.ReturnCodes.Success) {

						return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, ZALDETIA.HelperClasses.Resources.Strings.ThereWasAnErrorTryingToContactTheServer, ErrorTypes.HardStop, false); //The server didn't return a status of 200 OK or was otherwise not found
					}
				}

				if (exceedsCreditLimit) {
					var message = isAtOrder ? appObject.AppConfig.OrderCreditLimitCheckMessage : appObject.AppConfig.CertifyCreditLimitCheckMessage;
					string clientName = appObject.DataAccess.GetClientName(quote.ClientID);
					if (clientName.Length == 0) {
						clientName = "NO CLIENT NAME SPECIFIED";
					}
					message = message.Replace("#CLIENT#", clientName);

					bool allowToProceed = isAtOrder ? appObject.AppConfig.AllowToProceedWhenOverCreditLimitAtOrder : appObject.AppConfig.AllowToProceedWhenOverCreditLimitAtCertify;
					if (!allowToProceed) {
						allowToProceed = appObject.User.ValidateSecurity(isAtOrder ? "AllowToProceedWhenOverCreditLimitAtOrder" : "AllowToProceedWhenOverCreditLimitAtCertify");
					}

					if (allowToProceed) {
						message = message + System.Environment.NewLine + System.Environment.NewLine + ZALDETIA.HelperClasses.Resources.Strings.WouldYouLikeToContinue;
						return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = true }, message, ErrorTypes.Warning, false);
					}

					return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, message, ErrorTypes.HardStop, false);
				}
			}

			return null;
		}

		/// <summary>
		/// Checks only the top-level lines of each master through the overload below. It stops at
		/// the first master that fails.
		/// </summary>
		public static bool NoLinesFailedEngineering(ApplicationConfiguration.clsApplicationConfiguration appConfig, clsQuotation quote) {
			var rc = true;

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				rc = NoLinesFailedEngineering(appConfig, lim.LineItems.OfType<clsLineItem>());

				if (!rc) {
					break;
				}
			}

			return rc;
		}

		/// <summary>
		/// A line has failed engineering when it is a special-order unit with non-blank unapproved
		/// changes and is neither deleted nor canceled. Child lines are searched only when
		/// GenerateWorkflowTasksForLineItemChildLines is on.
		/// </summary>
		private static bool NoLinesFailedEngineering(ApplicationConfiguration.clsApplicationConfiguration appConfig, IEnumerable<clsLineItem> lines) {
			bool rc = true;

			foreach (clsLineItem line in lines) {
				if (line.SpecialOrderUnit && line.SpecialOrderChangesNotApproved != null && line.SpecialOrderChangesNotApproved.Trim().Length > 0 && !line.Deleted && line.Canceled != CanceledStatus.True) {
					rc = false;
					break;
				}
				if (appConfig.GenerateWorkflowTasksForLineItemChildLines) {
					if (!NoLinesFailedEngineering(appConfig, line.LineItems)) {
						rc = false;
						break;
					}
				}
			}

			return rc;
		}

		/// <summary>
		/// Special-order top-level lines pass when they are approved and have either no unapproved
		/// changes or deniedLinesAreOK set. Deleted or canceled lines also pass. Any other
		/// special-order line means engineering is still needed. | evaluates both operands, which
		/// is harmless for plain booleans.
		/// </summary>
		public static bool NoLinesNeedEngineering(ApplicationConfiguration.clsApplicationConfiguration appConfig, clsQuotation quote, bool deniedLinesAreOK) {
			var rc = true;

			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem line in lim.LineItems) {
					if (line.IsSpecialOrderUnit(appConfig.GenerateWorkflowTasksForLineItemChildLines)) {
						if (line.IsSpecialOrderApproved(appConfig.GenerateWorkflowTasksForLineItemChildLines) && (String.IsNullOrEmpty(line.SpecialOrderChangesNotApproved) | deniedLinesAreOK)) {
							continue;
						}

						if (line.Deleted || line.Canceled == CanceledStatus.True) {
							continue;
						}

						rc = false;
						break;
					}
				}

				if (!rc) {
					break;
				}
			}

			return rc;
		}

		/// <summary>
		/// Returns false as soon as one top-level line has ProductionStatus.None. An empty quote
		/// returns true.
		/// </summary>
		public static bool AllLinesLockedForProduction(clsQuotation quote) {
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem line in lim.LineItems) {
					if (line.productionStatus == ProductionStatus.None) {
						return false;
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Returns true only when every top-level line has the given status. A quote with no lines
		/// also returns true.
		/// </summary>
		private static bool NoLinesHaveConfigurationStatusOtherThan(clsQuotation quote, ConfigurationStatus status) {
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				foreach (clsLineItem line in lim.LineItems) {
					if (line.ConfigurationStatus != status) {
						return false;
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Only lines whose master and the line itself both have MaximumQtyEnabled are checked. The
		/// first line with a quantity above its maximum returns a hard stop. The message shows the
		/// master number and that maximum.
		/// </summary>
		public static InvalidQuoteMessage NoLinesOverMaximumQty(clsQuotation quote) {
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				if (lim.MaximumQtyEnabled) {
					foreach (clsLineItem line in lim.LineItems) {
						if (line.MaximumQtyEnabled) {
							if (line.MaximumQty < line.Quantity) {
								string text = string.Format(ZALDETIA.HelperClasses.Resources.Strings.LineOverMaxQuantityMessage, lim.NumberForDisplay, line.MaximumQty.ToString());
								return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, text, ErrorTypes.HardStop, false);
							}
						}
					}
				}
			}

			return null;
		}

		/// <summary>
		/// When the client or the order type requires retention, every top-level line needs at
		/// least one retention that is not deleted and has a percentage above zero. break only
		/// leaves the inner loop, but rc stays false once set. Users with the
		/// OverrideRequiresRetention right get a warning that asks to continue.
		/// </summary>
		private static InvalidQuoteMessage CheckRequiresRetention(clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote) {
			var rc = true;
			if (appObject.AppConfig.EnableRetentionAndHeldItems) {
				var clientRequiresRetention = appObject.DataAccess.DoesClientRequireRetention(quote.ClientID);
				var orderTypeRequiresRetention = appObject.DataAccess.DoesOrderTypeRequireRetention(quote.OrderType);
				if (clientRequiresRetention || orderTypeRequiresRetention) {
					foreach (clsLineItemMaster lim in quote.LineItemMasters) {
						foreach (clsLineItem li in lim.LineItems) {
							if (li.Retentions.Count == 0) {
								rc = false;
								break;
							}

							var hasRetention = false;
							foreach (LineItemRetention retList in li.Retentions) {
								if (retList.Deleted == false && retList.Percentage > 0) {
									hasRetention = true;
									break;
								}
							}

							if (!hasRetention) {
								rc = false;
								break;
							}
						}
					}

					if (!rc) {
						if (appObject.User.ValidateSecurity("OverrideRequiresRetention")) {
							var questionString = ZALDETIA.HelperClasses.Resources.Strings.RetentionRequiredForAllLinesMessage + Environment.NewLine + Environment.NewLine + ZALDETIA.HelperClasses.Resources.Strings.WouldYouLikeToOrderTheQuoteAnyway;
							return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = true }, questionString, ErrorTypes.Warning, false);
						}
						else {
							return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, ZALDETIA.HelperClasses.Resources.Strings.RetentionRequiredForAllLinesMessage, ErrorTypes.HardStop, false);
						}
					}
				}
			}

			return null;
		}

		/// <summary>
		/// Defaults to 360 expiration days unless ordering may override that. Where certification
		/// is skipped or not shown, the quote is stamped with a new expiration date and a
		/// certificate. Otherwise it returns a hard stop for uncertified or expired quotes and for
		/// heavy changes to a certified quote. A null return can still mean the quote was modified.
		/// </summary>
		public static InvalidQuoteMessage ValidatePendingOrderCertified(clsApplicationObject appObject, clsQuotation quote, DirtyStatus isDirty) {
			int nExpDays = 360;

			if (appObject.AppConfig.AllowOverrideForQuoteExpirationDateDuringOrdering) {
				nExpDays = appObject.AppConfig.QuoteExpirationDaysInFutureForOrder;
			}

			if (appObject.AppConfig.CertifyVisible) {
				if (appObject.AppConfig.AllowAllUserSkipCertify && (quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None || quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Retrieved)) {
					// The expiration date is set before the certificate is built because
					// GenerateXMLCertificate writes that date into the XML.
					quote.ExpirationDate = System.DateTime.Today.AddDays(nExpDays);
					quote.XMLCertificate = GenerateXMLCertificate(quote);
				}
				else if (appObject.User.Manufacturer && appObject.AppConfig.SkipCertifyForInternalQuotes & appObject.RemoteDataAccessSQL.UserIsManufacturer(quote.PIT.gUserID)) {
					quote.ExpirationDate = System.DateTime.Today.AddDays(nExpDays);
					quote.XMLCertificate = GenerateXMLCertificate(quote);
				}
				else {
					// Only non-manufacturer users are refused here. Statuses from certification
					// onward, such as ordered, pending, held and service orders, are treated as
					// already past certification.
					if (quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Certified
					    && !appObject.User.Manufacturer
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SpecialPending
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.OrderHeld
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.PendingCreditHold
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.PendingPrePayNumber
						&& quote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.serviceOrder) {
						
						return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, ZALDETIA.HelperClasses.Resources.Strings.ThisQuotationHasNotBeenCertifiedPleaseCertifyTheQuotationBeforeOrdering, ErrorTypes.HardStop, false);
					}

					if (quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Certified && quote.ExpirationDate < System.DateTime.Today) {
						return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, ZALDETIA.HelperClasses.Resources.Strings.ThisCertifiedQuoteHasExpiredPleaseReCertifyItBeforeOrdering, ErrorTypes.HardStop, false);
					}

					if (appObject.User.Manufacturer) {
						if (quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None || quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Retrieved) {
							quote.ExpirationDate = System.DateTime.Today.AddDays(nExpDays);
							quote.XMLCertificate = GenerateXMLCertificate(quote);
						}
					}
				}

				// A Heavy dirty status on a certified quote means it must be certified again
				// before ordering.
				if (isDirty == DirtyStatus.Heavy && quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Certified) {
					return new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, ZALDETIA.HelperClasses.Resources.Strings.ThisCertifiedQuotationHasBeenModifiedItCannotBeOrderedWithTheModificationsItMustBeReCertified, ErrorTypes.HardStop, false);
				}
			}
			else {
				quote.ExpirationDate = System.DateTime.Today.AddDays(nExpDays);
				quote.XMLCertificate = GenerateXMLCertificate(quote);
			}

			return null;
		}

		/// <summary>
		/// Generates an XML certificate based on the expiration date of the quote.
		/// </summary>
		/// <param name="quote">The Quote object that will be used to generate the certificate.</param>
		/// <returns>A certificate as an XML string.</returns>
		public static string GenerateXMLCertificate(clsQuotation quote) {
			var sb = new StringBuilder();
			// The output has the form QuoteStatus/NameValues/NameValue with the Name "Quote
			// Expiration Date" and the Value as yyyy-MM-dd in the invariant culture, so the text
			// does not depend on the user's locale.
			var xtw = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());

			xtw.WriteStartElement("QuoteStatus");
			var cultureInfo = CultureInfo.InvariantCulture;

			xtw.WriteStartElement("NameValues");
				xtw.WriteStartElement("NameValue");
					xtw.WriteStartElement("Name");
						xtw.WriteString("Quote Expiration Date");
					xtw.WriteEndElement();
					xtw.WriteStartElement("Value");
						xtw.WriteString(quote.ExpirationDate.ToString("yyyy-MM-dd", cultureInfo));
					xtw.WriteEndElement();
				xtw.WriteEndElement();
			xtw.WriteEndElement();

			xtw.WriteEndElement();

			// Flush and Close must run before reading the builder, or buffered elements may be
			// missing from the returned string.
			xtw.Flush();
			xtw.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Lines may be updated for an order when certification is hidden or the quote is in one of
		/// the listed statuses. Certified and Retrieved quotes are not in the list.
		/// </summary>
		public static bool AllowLineUpdatesForPendingOrder(ApplicationConfiguration.clsApplicationConfiguration appConfig, clsQuotation quote) {
			return (
				!appConfig.CertifyVisible
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.None
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.Ordered
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.SpecialPending
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.OrderHeld
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.PendingCreditHold
				|| quote.Status == CommonLibrary.Quotation.QuoteStatus.PendingPrePayNumber
			);
		}

		/// <summary>
		/// Valid by default. When price books are enabled and the quote is in the order flow or not
		/// yet ordered, a set price book must exist and its start and end dates must include the
		/// effective date. Both ends are inclusive. With no price book (0), only the three desktop
		/// suite quote types pass, and quote.TouchQuote must then be non-null.
		/// </summary>
		public static bool HasValidPriceBook(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote, bool serviceRequest, bool isInOrderFlow) {
			bool isValidPriceBook = true;

			if (appObject.AppConfig.EnablePriceBooks) {
				System.DateTime priceBookDate = programmingPoints.GetPriceBookEffectiveDate(new GetPriceBookEffectiveDateParams(appObject, quote, isInOrderFlow));

				if (isInOrderFlow || quote.Status != QuoteStatus.Ordered) {
					if (quote.PriceBook != 0) {
						clsPriceBook priceBook = appObject.DataAccess.GetPriceBookObject(quote.PriceBook);
						if (priceBook == null || priceBook.StartDate > priceBookDate.Date || priceBook.EndDate < priceBookDate.Date) {
							isValidPriceBook = false;
						}
					}
					else if (quote.TouchQuote.QuoteType == TabletQuoteType.Desktop_Suite || quote.TouchQuote.QuoteType == TabletQuoteType.Desktop_Suite_Simplified || quote.TouchQuote.QuoteType == TabletQuoteType.Desktop_Suite_Touchscreen) {
						isValidPriceBook = true;
					}
					else {
						isValidPriceBook = false;
					}
				}
			}

			return isValidPriceBook;
		}

		public enum CheckForUpdatesResults {
			NoUpdatesRequired, //no update required
			ServerHasUpdates, //new pk on server
			ShouldUpdate, //pk needs to be updated
			SkipUpdates, //pk out of date, but will skip updating
		}

		/// <summary>
		/// The first branch that matches wins: a configured skip for service orders, then a new PK
		/// released on the server (only asked when checkServerForNewPK is true), then out-of-date
		/// lines. useCurrentPKVersion and reasons are only filled in by the third branch; otherwise
		/// they keep the defaults set here.
		/// </summary>
		public static CheckForUpdatesResults ShouldUpdateLinesBeforeOrder(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote, UpdateLocations location, bool checkServerForNewPK, out bool useCurrentPKVersion, out LineItemsOutOfDateReason reasons) {
			List<string> messagesForSkippedLines;
			useCurrentPKVersion = false;
			reasons = LineItemsOutOfDateReason.None;

			CheckForUpdatesResults rc;
			if (quote.ChildType == ChildQuoteTypes.ServiceOrder && appObject.AppConfig.ServiceOrdersSkipPKUpdate) {
				rc = CheckForUpdatesResults.SkipUpdates;
			}
			else if (checkServerForNewPK && programmingPoints.NewPKHasBeenReleasedForLineItems(new NewPKHasBeenReleasedForLineItemsParams(appObject, quote))) {
				bool skipPKUpdateForThisScenario = false;
				if (location == UpdateLocations.fromOrderFlow) {
					if (appObject.AppConfig.CertifyVisible) {
						// In the server branch, the skip rules apply only to the order flow. With
						// certification shown, a quote that has ever been ordered (FirstOrderDate
						// set) also skips when SkipPKUpdateOnReOrder is on.
						skipPKUpdateForThisScenario = (quote.Status == QuoteStatus.Ordered && appObject.AppConfig.SkipPKUpdateOnReOrder) || (quote.Status == QuoteStatus.OrderHeld && appObject.AppConfig.SkipPKUpdateOnHeldOrders) || (appObject.AppConfig.SkipPKUpdateOnReOrder ? quote.FirstOrderDate != DateTime.MinValue : false);
					}
					else {
						skipPKUpdateForThisScenario = (quote.Status == QuoteStatus.Ordered && appObject.AppConfig.SkipPKUpdateOnReOrder) || (quote.Status == QuoteStatus.OrderHeld && appObject.AppConfig.SkipPKUpdateOnHeldOrders);
					}
				}

				if (skipPKUpdateForThisScenario) {
					rc = CheckForUpdatesResults.SkipUpdates;
				}
				else {
					rc = CheckForUpdatesResults.ServerHasUpdates;
				}
			}
			else if (LineItemsOutOfDate(appObject, programmingPoints, false, quote, false, location, out useCurrentPKVersion, out reasons, out messagesForSkippedLines)) {
				bool skipPKUpdateForThisScenario = false;
				if (location == UpdateLocations.fromOrderFlow) {
					if (appObject.AppConfig.CertifyVisible) {
						skipPKUpdateForThisScenario = (quote.Status == QuoteStatus.Ordered && appObject.AppConfig.SkipPKUpdateOnReOrder) || (quote.Status == QuoteStatus.OrderHeld && appObject.AppConfig.SkipPKUpdateOnHeldOrders);
					}
					else {
						// In the local branch, the rule based on the first order date and the rule
						// for service orders with EditServiceLinesWithOriginalPK apply only when
						// certification is hidden.
						skipPKUpdateForThisScenario = (quote.Status == QuoteStatus.Ordered && appObject.AppConfig.SkipPKUpdateOnReOrder) || (quote.Status == QuoteStatus.OrderHeld && appObject.AppConfig.SkipPKUpdateOnHeldOrders) || ((appObject.AppConfig.SkipPKUpdateOnReOrder && quote.FirstOrderDate != DateTime.MinValue) || (quote.ChildType == ChildQuoteTypes.ServiceOrder && appObject.AppConfig.EditServiceLinesWithOriginalPK));
					}
				}

				if (skipPKUpdateForThisScenario) {
					rc = CheckForUpdatesResults.SkipUpdates;
				}
				else {
					rc = CheckForUpdatesResults.ShouldUpdate;
				}
			}
			else {
				rc = CheckForUpdatesResults.NoUpdatesRequired;
			}

			return rc;
		}

		/// <summary>
		/// Makes sure the latest configurator versions are loaded before the programming point
		/// compares the lines. useCurrentPKVersion is true only when the lines are out of date for
		/// reasons other than MIN_PKVERSION. Example: reasons containing MIN_PKVERSION give false.
		/// </summary>
		public static bool LineItemsOutOfDate(clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool checkMinVersionOnly, clsQuotation quote, bool allowTestPK, UpdateLocations location, out bool useCurrentPKVersion, out LineItemsOutOfDateReason reasons, out List<string> messagesForSkippedLines) {
			honce.EnsureAppObjectConfiguratorLatestVersionsSet(appObject);

			LineItemsOutOfDateInfo outDateInfo = new LineItemsOutOfDateInfo(checkMinVersionOnly, quote, allowTestPK, appObject, location);
			bool rc = programmingPoints.LineItemsOutOfDate(outDateInfo);
			reasons = outDateInfo.OutOfDateReason;
			useCurrentPKVersion = rc && !((reasons & LineItemsOutOfDateReason.MIN_PKVERSION) == LineItemsOutOfDateReason.MIN_PKVERSION);
			messagesForSkippedLines = outDateInfo.SkippedLines;

			return rc;
		}

		/// <summary>
		/// Checks that run after the lines have been updated: stop types, product usability, hard
		/// limitations and order dates, in that order. It uses the same shared-result and
		/// early-exit pattern as the other iterators.
		/// </summary>
		public static IEnumerable<InvalidQuoteMessage> ValidatePendingOrderAfterUpdateLines(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote, ValidQuoteResult result) {
			result.IsValid = true;
			bool rc = true;

			try {
				if (rc) {
					StopTypeAllowableAction allowableOrderActions = DetermineAllowableSendInActionsFromLIMStopTypes(quote);

					//Some line has a hardstop and OrderOutside is not allowed.
					if (((int)allowableOrderActions & (int)StopTypeAllowableAction.OrderOutside) == 0) {
						yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.LineHardStopsMessage, ErrorTypes.HardStop, false);
						rc = false;
					}
				}


				if (rc) {
					InvalidQuoteMessage oMessage = SubmitOrderHelper.ValidateProductUseablity(appObject, programmingPoints, quote, false);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}

				// Users with the AllowHardLimitations right may order lines that have hard
				// limitations.
				if (rc && !appObject.User.ValidateSecurity("AllowHardLimitations")) {
					if (HasHardStopType(quote)) {
						yield return new InvalidQuoteMessage(result, ZALDETIA.HelperClasses.Resources.Strings.SomeLinesHighlightedInRedHaveInvalidConfigurationsPleaseChangeTheseLinesToAProperConfigurationAndTryAgain, ErrorTypes.HardStop, false);
						rc = false;
					}
				}

				if (rc) {
					InvalidQuoteMessage oMessage = SubmitOrderHelper.ValidateOrderDates(appObject, quote, false);
					if (oMessage != null) {
						yield return oMessage;
						if (oMessage.ShouldStopAction()) {
							rc = false;
						}
					}
				}
			}
			finally {
				result.IsValid = rc;
			}
		}

		/// <summary>
		/// Returns at the first master with a hard stop. The master overload also marks the master
		/// StopType.Stop when one of its lines qualifies, so the quote is changed as a side effect.
		/// </summary>
		public static bool HasHardStopType(clsQuotation Quote) {
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster Lim in Quote.LineItemMasters) {
				if (HasHardStopType(Lim)) {
					return true;
				}
			}
			return false;
		}

		private static bool HasHardStopType(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM) {
			if (LIM.StopType == StopTypeEnum.Stop) {
				return true;
			}
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem line in LIM.LineItems) {
				if (HasHardStopType(line)) {
					LIM.StopType = StopTypeEnum.Stop;
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// A line qualifies when its StopType is Stop. A line that is not a special-order unit also
		/// qualifies when it has any deserialized limitation above Option level. Otherwise its
		/// child lines are searched recursively.
		/// </summary>
		private static bool HasHardStopType(ZALDETIA.CommonLibrary.Quotation.clsLineItem LI) {
			if (LI.StopType == StopTypeEnum.Stop) {
				return true;
			}
			else {
				var strLimitations = LI.Limitations;
				if (!string.IsNullOrEmpty(strLimitations)) {
					var limits = WeltaRia.LimitationForUpdatePK.LoadSerialization(strLimitations);
					foreach (WeltaRia.LimitationForUpdatePK limit in limits) {
						if (!LI.SpecialOrderUnit) {
							if (limit.LimitationLevel != WeltaRia.LimitationLevels.Option) {
								return true;
							}
						}
					}
				}
			}
			foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem line in LI.LineItems) {
				if (HasHardStopType(line)) {
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Returns null unless product-group dates or line dates are enforced. Lines with a PO line
		/// item are only checked while its status matches the "EN" or "RV" codes, provided both
		/// codes exist. The code list is fetched at most once per call and then reused.
		/// </summary>
		public static InvalidQuoteMessage ValidateOrderDates(clsApplicationObject appObject, clsQuotation quote, bool allowToContinue) {
			if (!appObject.AppConfig.UseProductGroupDates && !appObject.AppConfig.EnforceLineItemDates) {
				return null;
			}
			POLineItemStatusCode enStatus = null;
			POLineItemStatusCode rvStatus = null;
			POLineItemStatusCodeList statusCodes = null;
			StringBuilder sb = new StringBuilder();
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				if (!lim.AllLinesCanceledOrDeleted()) {
					foreach (clsLineItem li in lim.LineItems) {
						if (li.POLineItem != null) {
							if (enStatus == null || rvStatus == null) {
								statusCodes = statusCodes ?? appObject.DataAccess.GetPOHeaderStatusCodes();
								enStatus = statusCodes.FindStatusCode("EN");
								rvStatus = statusCodes.FindStatusCode("RV");
							}
							if (enStatus != null && rvStatus != null) {
								if (li.POLineItem.StatusCode1 != enStatus.ID && li.POLineItem.StatusCode1 != rvStatus.ID) {
									continue;
								}
							}
						}
						// A start order date after today, or a stop order date on or before today,
						// lists the line. DateTime.MinValue means that limit is not set.
						if (li.StartOrderDate != DateTime.MinValue && DateTime.Today < li.StartOrderDate) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineStartOrderDate, lim.NumberForDisplay, li.Number, li.Description, li.StartOrderDate.ToShortDateString()).AppendLine();
						}
						else if (li.StopOrderDate != DateTime.MinValue && DateTime.Today >= li.StopOrderDate) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineStopOrderDate, lim.NumberForDisplay, li.Number, li.Description, li.StopOrderDate.ToShortDateString()).AppendLine();
						}
					}
				}
			}
			if (sb.Length > 0) {
				sb.Insert(0, ZALDETIA.HelperClasses.Resources.Strings.TheFollowingItemSAreNotAvailableBecauseOfOrderDateRestrictions + System.Environment.NewLine + System.Environment.NewLine);
				InvalidQuoteMessage oMessage;
				if (allowToContinue) {
					sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.WouldYouLikeToContinue);
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = true }, sb.ToString(), ErrorTypes.Warning, true);
				}
				else {
					sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.TheOrderCannotBePlacedUntilTheseLinesAreRemoved);
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, sb.ToString(), ErrorTypes.HardStop, true);
				}
				return oMessage;
			}
			return null;
		}

		/// <summary>
		/// Only active with product-group dates. Each master that is not fully canceled and has
		/// lines is described by its own description, or by its first line's description when that
		/// is empty. The usable-permission value picks the message.
		/// </summary>
		public static InvalidQuoteMessage ValidateProductUseablity(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote, bool allowToContinue) {
			if (!appObject.AppConfig.UseProductGroupDates) {
				return null;
			}
			StringBuilder sb = new StringBuilder();
			foreach (clsLineItemMaster lim in quote.LineItemMasters) {
				if (!lim.AllLinesCanceledOrDeleted()) {
					if (lim.LineItems.Count > 0) {
						string itemDescr = "";
						if (lim.Description.Length > 0) {
							itemDescr = lim.Description;
						}
						else {
							itemDescr = ((clsLineItem)lim.LineItems[0]).Description;
						}
						if (lim.UseablePermission == UseablePermissions.NotUseable) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineInvalidConfiguration, lim.NumberForDisplay, itemDescr).AppendLine();
							WeltaRia.ProgrammingPoints.OverrideProductGroupFailMessageParamInfo oProdGrpParams = new WeltaRia.ProgrammingPoints.OverrideProductGroupFailMessageParamInfo(sb.ToString(), lim);
							// When the programming point overrides the message, its text replaces
							// everything collected so far, including entries for earlier masters.
							if (programmingPoints != null) {
								if (programmingPoints.OverrideProductGroupFailMessage(oProdGrpParams)) {
									sb = new StringBuilder(oProdGrpParams.Message);
								}
							}
						}
						else if (lim.UseablePermission == UseablePermissions.NotInDateRangeForPricing) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineInvalidPricing, lim.NumberForDisplay, itemDescr).AppendLine();
						}
						else if (lim.UseablePermission == UseablePermissions.NotInDateRangeForShipping) {
							sb.AppendFormat(ZALDETIA.HelperClasses.Resources.Strings.LineInvalidStartStopDates, lim.NumberForDisplay, itemDescr).AppendLine();
						}
					}
				}
			}
			if (sb.Length > 0) {
				sb.Insert(0, ZALDETIA.HelperClasses.Resources.Strings.TheFollowingItemSAreNotAvailableBecauseOfRestrictions + System.Environment.NewLine + System.Environment.NewLine);
				InvalidQuoteMessage oMessage;
				if (allowToContinue) {
					sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.WouldYouLikeToContinue);
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = true }, sb.ToString(), ErrorTypes.Warning, true);
				}
				else {
					sb.AppendLine().Append(ZALDETIA.HelperClasses.Resources.Strings.TheOrderCannotBePlacedUntilTheseLinesAreRemoved);
					oMessage = new InvalidQuoteMessage(new ValidQuoteResult() { IsValid = false }, sb.ToString(), ErrorTypes.HardStop, true);
				}
				return oMessage;
			}
			return null;
		}

		/// <summary>
		/// The initial flag requires the OrderStartWorkflow right and a quote not yet queued. A
		/// matching workflow ID is attached only when SubmitOrderIfNoWorkflowFound is on and the ID
		/// is above zero. The programming point is called before the flag is read, so it can change
		/// ShouldStartWorkflow, and both must end up true.
		/// </summary>
		public static bool ShouldOrderStartWorkflowQueue(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints) {
			var osPPP = new OrderStartWorkflowParams(appObject, quote);
			osPPP.ShouldStartWorkflow = (appObject.User.ValidateSecurity("OrderStartWorkflow")) && (quote.WorkflowQueueQuoteStatus == WorkflowQueueQuoteStatus.NotQueued);
			if (appObject.AppConfig.SubmitOrderIfNoWorkflowFound) {
				var wfm = WorkflowHelperShared.GetOrCreateWFInfo(appObject, quote);
				var wf = WorkflowHelperShared.FindWorkflow(wfm, appObject, quote, programmingPoints);
				if (wf.WorkflowID > 0) {
					osPPP.WorkflowID = wf.WorkflowID;
				}
			}
			return programmingPoints.OrderStartWorkflow(osPPP) && osPPP.ShouldStartWorkflow;
		}
	}
}
