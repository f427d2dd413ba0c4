/*
 * Turns a stored line item master and its line items into configurator objects and writes
 * configurator results back to the master. ConvertLIMToWG copies the master's fields onto a new
 * window group and loads one serialized unit configuration into it. It then matches each line item
 * to a grouping inside the loaded group and makes a second pass that places every line as children
 * or as an additional line. ConvertLIMToRoom does the same for a room and its walls, and
 * TranslateLineDescriptions regenerates the group's descriptions and stores them on the master and
 * its lines. Static helpers propagate quantities, assign minor line numbers, detect and prepare
 * special order lines, and copy special unit drawings from old lines or masters to new ones.
 */
namespace WeltaRia.BusinessLogic {
	using System;
	using System.Collections.Generic;
	using System.Net.Mail;

	using System.Xml.Serialization;
	using System.Globalization;

	using WeltaRia.Data;
	using WeltaRia.Log;
	using WeltaRia.BusinessLogic;

	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Quotation;



	using ZALDETIA.ApplicationConfiguration;

	/// <summary>
	/// Convertor takes clsLineItemMaster on objects to ??? as on objects and back again
	/// </summary>
	public partial class Convertor {

		// Converts a LineItemMaster to a Room or Standard Unit
		// Note that mixed units such as AWindowGroupLogic are not saved to LineItemMaster
		// When they are, the casting of the returning obj/abstract must change, because
		// it would be a altered AWindowGroupLogic class
		[CLSCompliant(false)]
		public AWindowGroup ConvertLIMToWG(clsLineItemMaster oLIM, ConvertLIMToWGParams convertParams) {

			// A timing counter is only created when the data access exposes a performance list.
			// Otherwise oPP stays null and the stop before returning is skipped.
			ParadigmPerformance oPP = null;
			if (((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList != null) {
				oPP = ((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList.AddCounter("Load Unit", "Loading unit into configurator");
				oPP.Start();
			}

			// create the object
			AWindowGroup oWG = (AWindowGroup)GetWindowGroup(convertParams.DataAccess);
			// These flags are set on the new group before LoadSerialization runs further down, so
			// the load can see them.
			oWG.UpdatePKRunning = convertParams.CheckPKUpdate;
			oWG.CallConfiguratorOnQtyChange = oLIM.CallConfiguratorOnQtyChange;
			oWG.CanGenerateBOM = oLIM.GenerateBOM;
			oWG.ScreensRequired = convertParams.ScreensRequired;
			oWG.BaseNumber = oLIM.Number;

			// A master with exactly one line takes that line's quantity; with zero or several
			// lines it keeps the master quantity. For example, a single line with quantity 3 under
			// a master with quantity 1 gives the group 3.
			if (oLIM.LineItemCount() == 1) {
				oWG.Quantity = ((clsLineItem)oLIM.LineItems[0]).Quantity;
			} else {
				oWG.Quantity = oLIM.Quantity;
			}

			oWG.FromQuoteTemplate = oLIM.isFromQuoteTemplate;
			//set the orignal room field from LIM.
			oWG.CommentRoomField = oLIM.Room;

			// The client stock unit ID is copied only while m_NoClientStockUnits is false. The
			// same check guards the per-line copy below.
			if (!m_NoClientStockUnits) {
				oWG.ClientStockUnitID = oLIM.ClientSKUID;
			}

			// The count check short-circuits, so a master with no lines never indexes
			// LineItems[0]. Only the first line's purchase order line supplies the group-level
			// reason ID.
			if ((oLIM.LineItemCount() > 0) && (((clsLineItem)oLIM.LineItems[0]).POLineItem != null)) {
				oWG.RapidResponseReasonID = ((clsLineItem)oLIM.LineItems[0]).POLineItem.RapidResponseReasonID;
			}

			// sets a flag to force dependency handling in the configurator
			oWG.NeedsExtraServerProcessing = oLIM.NeedsExtraServerProcessing;

			oWG.ShortDescription = oLIM.Description;
			// the description is a broken out one, so load it
			if (oLIM.DescriptionXML != null && oLIM.DescriptionXML.Length > 0) {
				oWG.BrokenOutDescriptions = clsBrokenOutDescriptionHelper.LoadSerialization(oLIM.DescriptionXML);
			}

			oWG.LineItemMasterID = oLIM.LineItemMasterID;
			oWG.Context = convertParams.Context;
			// All three SmartClone flags are true in the SpecialOrder context and false in every
			// other context.
			bool cloneChildWG = oWG.Context == WindowGroupContexts.SpecialOrder;
			oWG.ChildLineItemMasters = oLIM.LineItemMasters.SmartClone(cloneChildWG, cloneChildWG, cloneChildWG);

            // Exactly one configuration source is loaded: the unit-level assessment, the stacked
            // assessment, a fixed-up configuration when NeedFixUnitConfig is set, or else the
            // stored UnitConfiguration. Each branch writes its result into
            // convertParams.PKUpdateMessages, so the caller reads those messages from the params
            // after the call.
            if (convertParams.LoadAssessmentConfiguration == TQWinAssessmentTypes.UnitLevel) {
                convertParams.PKUpdateMessages = oWG.LoadSerialization(oLIM.TouchQuote.GetUncompressedAssessmentUnitConfiguration(),
                    convertParams.CheckPKUpdate,
                    false,
                    convertParams.Preferences,
                    true);
            } else if (convertParams.LoadAssessmentConfiguration == TQWinAssessmentTypes.StackedLevel) {
                convertParams.PKUpdateMessages = oWG.LoadSerialization(
                    oLIM.TouchQuote.GetUncompressedAssessmentStackedUnitConfiguration(),
                    convertParams.CheckPKUpdate,
                    false,
                    convertParams.Preferences,
                    true);
            } else if (oLIM.NeedFixUnitConfig) {
                convertParams.PKUpdateMessages = oWG.LoadSerialization(
                    oLIM.GetUnitConfigurationDOM(convertParams.Context == WindowGroupContexts.SpecialOrder),
                    convertParams.CheckPKUpdate,
                    false,
                    convertParams.Preferences,
                    true);
            } else {
                convertParams.PKUpdateMessages = oWG.LoadSerialization(oLIM.UnitConfiguration,
                    convertParams.CheckPKUpdate,
                    false,
                    convertParams.Preferences,
                    true);
            }

			// This is the first pass over the lines. Each line is looked up by its current or
			// original ID among the groupings of the configuration just loaded.
			// OnceSpecialOrderApproved is only ever raised here, never cleared, so any approved
			// line marks the whole group.
			foreach (clsLineItem oli in oLIM.LineItems) {
				AMullWindowGroup amwgMull = oWG.FindWindowGrouping(oli.LineItemID, oli.OriginalLineItemID);
				if (!oWG.OnceSpecialOrderApproved) {
					oWG.OnceSpecialOrderApproved = oli.OnceSpecialOrderApproved;
				}
				// Only a line that matched a grouping has its saved commercial, tax, special order
				// and status fields copied onto that grouping's CommonDLL.
				if (amwgMull != null) {
					amwgMull.CommonDLL.SpecialOrderStatusID = oli.SpecialOrderStatusID;
					amwgMull.CommonDLL.PKNotes = oli.PKNotes;
					if (oli.POLineItem != null) {
						amwgMull.CommonDLL.RapidResponse = oli.POLineItem.RapidResponse;
						amwgMull.CommonDLL.RapidResponseReasonId = oli.POLineItem.RapidResponseReasonID;
					}
					amwgMull.CommonDLL.CanHaveServiceCharge = oli.CanHaveServiceCharge;
					amwgMull.CommonDLL.ServiceCharge = oli.ServiceCharge;

					amwgMull.CommonDLL.CustomProcessComplete = oli.SpecialOrderProcessComplete;
					amwgMull.CommonDLL.CustomProcessApproved = oli.SpecialOrderApproval;

					if (!m_NoClientStockUnits) {
						amwgMull.CommonDLL.ClientStockUnitID = oli.ClientSKUID;
					}
					amwgMull.CommonDLL.PKGeneratedLineID = oli.PKGeneratedLineID;
					// Both the manufacturing and the shipping branch IDs are resolved through
					// GetShippingBranchName.
					amwgMull.CommonDLL.ManufacturingBranchName = convertParams.DataAccess.GetShippingBranchName(oli.ManufacturingBranchID);
					amwgMull.CommonDLL.ShippingBranchName = convertParams.DataAccess.GetShippingBranchName(oli.ShippingBranchID);

					if (!amwgMull.OnceSpecialOrderApproved) {
						amwgMull.OnceSpecialOrderApproved = oli.OnceSpecialOrderApproved;
					}

					amwgMull.CommonDLL.CustomProcess = oli.SpecialOrderUnit;
					amwgMull.CommonDLL.CurrentCPDealerPrice = oli.DealerPrice;
					amwgMull.CommonDLL.CurrentCPDealerPriceOverride = oli.OverrideDealerPrice;

					amwgMull.CommonDLL.CustomProcessComment = oli.SpecialOrderChangesDocument;
					amwgMull.CommonDLL.CustomerTaxable = oli.CustomerIsTaxable;
					amwgMull.CommonDLL.DealerTaxable = oli.DealerIsTaxable;
					amwgMull.CommonDLL.CustomerTaxableLocked = oli.CustomerTaxableLocked;
					amwgMull.CommonDLL.DealerTaxableLocked = oli.DealerTaxableLocked;

					amwgMull.CommonDLL.Commissionable = oli.Commissionable;

					// DateTime.MinValue means "not set". The line's dates are only reconciled when
					// the grouping has a start quote date. A line start date that is unset or
					// earlier than the group's moves forward to the group's. For example, a group
					// start on day 10 and a line start on day 5 gives the line day 10.
					if (amwgMull.StartQuoteDate != DateTime.MinValue) {
						/*******************************************
                         * BEGIN: Quote Management
                         * *****************************************/
						DateTime windowGroupStartQuote = amwgMull.StartQuoteDate;
						DateTime windowGroupStartOrder = amwgMull.StartOrderDate;
						DateTime windowGroupStartShip = amwgMull.StartShipDate;
						DateTime windowGroupExpireQuote = amwgMull.StopQuoteDate;
						DateTime windowGroupExpireOrder = amwgMull.StopOrderDate;
						DateTime windowGroupExpireShip = amwgMull.StopShipDate;

						// When both the group date and the line date are MinValue, neither
						// condition holds, so the line stays unset.
						if ((windowGroupStartQuote != DateTime.MinValue && oli.StartQuoteDate == DateTime.MinValue) || oli.StartQuoteDate < windowGroupStartQuote) {
							oli.StartQuoteDate = windowGroupStartQuote;
						}
						if ((windowGroupStartOrder != DateTime.MinValue && oli.StartOrderDate == DateTime.MinValue) || oli.StartOrderDate < windowGroupStartOrder) {
							oli.StartOrderDate = windowGroupStartOrder;
						}
						if ((windowGroupStartShip != DateTime.MinValue && oli.StartShipDate == DateTime.MinValue) || oli.StartShipDate < windowGroupStartShip) {
							oli.StartShipDate = windowGroupStartShip;
						}
						// A line with no stop date takes the group's, and a line stop date later
						// than the group's is pulled back to it.
						if ((windowGroupExpireQuote != DateTime.MinValue && oli.StopQuoteDate > windowGroupExpireQuote) || (oli.StopQuoteDate == DateTime.MinValue && windowGroupExpireQuote != DateTime.MinValue)) {
							oli.StopQuoteDate = windowGroupExpireQuote;
						}
						if ((windowGroupExpireOrder != DateTime.MinValue && oli.StopOrderDate > windowGroupExpireOrder) || (oli.StopOrderDate == DateTime.MinValue && windowGroupExpireOrder != DateTime.MinValue)) {
							oli.StopOrderDate = windowGroupExpireOrder;
						}
						if ((windowGroupExpireShip != DateTime.MinValue && oli.StopShipDate > windowGroupExpireShip) || oli.StopShipDate == DateTime.MinValue && windowGroupExpireShip != DateTime.MinValue) {
							oli.StopShipDate = windowGroupExpireShip;
						}
					} else {
						// A grouping with no start quote date clears all six of the line's dates,
						// even ones the line had stored.
						oli.StartQuoteDate = DateTime.MinValue;
						oli.StartOrderDate = DateTime.MinValue;
						oli.StartShipDate = DateTime.MinValue;
						oli.StopQuoteDate = DateTime.MinValue;
						oli.StopOrderDate = DateTime.MinValue;
						oli.StopShipDate = DateTime.MinValue;
					}
					/*******************************************
                     * END: Quote Management
                     * *****************************************/
					amwgMull.IsManagedAccessory = oli.IsManagedAccessory;
					amwgMull.ManagedAccessoryCode = oli.ManagedAccessoryCode;

					amwgMull.CommonDLL.ManagedAccessoryCodeList = oli.ManagedAccessoryCodeList;
					amwgMull.CommonDLL.ManagedAccessoryInformationList = (List<LineItemManagedAccessoryInformation>)oli.ManagedAccessoryInformationList;
					amwgMull.CommonDLL.IsManagedAccessory = oli.IsManagedAccessory;

					// The values at ExtraFields index 3 and 4 are cast to string, so each entry
					// must hold a string or null.
					amwgMull.CommonDLL.LineItemExtraField3 = (string)oli.ExtraFields[3];
					amwgMull.CommonDLL.LineItemExtraField4 = (string)oli.ExtraFields[4];

					// the original code did not preserve these fields when translating from
					// LineItem back to a WindowGroup. However, the information is needed a part of
					// processing return requests
					amwgMull.NeedsCustomColor = oli.NeedsCustomColor;
					amwgMull.CustomColorType = oli.CustomColorType;
					amwgMull.CommonDLL.CustomColorType = oli.CustomColorType;
					amwgMull.CommonDLL.NeedsCustomColor = oli.NeedsCustomColor;

					// The line's tax values are narrowed to float, because the CommonDLL fields
					// are single precision.
					amwgMull.CommonDLL.Tax3 = Convert.ToSingle(oli.Tax3);
					amwgMull.CommonDLL.Tax4 = Convert.ToSingle(oli.Tax4);

					amwgMull.CommonDLL.CommentRoomField = oli.Room;
					amwgMull.CommonDLL.CommentRoomFieldEdited = false;//always make this false.
					amwgMull.CommonDLL.ShortDescription = oli.Description;
					amwgMull.CommonDLL.Installable = oli.Installable;
					amwgMull.CommonDLL.InstallationCharge = oli.InstallationCharge;
					amwgMull.CommonDLL.IsScreen = oli.IsScreen;
					amwgMull.CommonDLL.IsDoor = oli.IsDoor;
					amwgMull.CommonDLL.IsRemake = oli.IsRemake;
					amwgMull.CommonDLL.OriginalOrderNumber = oli.OriginalOrderNumber;
					amwgMull.CommonDLL.HasPKCustomSetupCharge = oli.HasPKCustomSetupCharge;
					// The setup charge name comes from the application configuration, not from the
					// line, so every matched grouping gets the same name.
					amwgMull.CommonDLL.PKCustomSetupChargeName = ((IAppDataAccess)convertParams.DataAccess).ParadigmPlusAppConfig.PKCustomSetupChargeName;
					// The grouping receives a clone of the warranties rather than the line's own
					// object, or null when the line has none.
					amwgMull.CommonDLL.WarrantiesAssigned = oli.Warranties == null ? null : oli.Warranties.Clone();

					// The special order BOM and the custom unit type sync only apply to lines
					// flagged as special order units.
					if (oli.SpecialOrderUnit) {
						amwgMull.CommonDLL.SpecialOrderBOM = oli.SpecialOrderBOM;
						SyncCustomUnitType(amwgMull, oli.ExtraData);
					}

					/**************************************************
					 * BEGIN: Specail(Conditional) Order Flags TAS 2.0
					 **************************************************/
					amwgMull.CommonDLL.Cancelled = oli.Canceled;
					amwgMull.CommonDLL.PKPreFinished = oli.PKPreFinished;
					amwgMull.CommonDLL.PricingComplete = oli.PricingComplete;
					amwgMull.CommonDLL.PKExtendedInstallWarranty = oli.PKExtendedInstallWarranty;
					amwgMull.CommonDLL.SentToBackendSystem = oli.SentToBackendSystem;
					/**************************************************
					 * END: Specail(Conditional) Order Flags
					 **************************************************/

					amwgMull.CommonDLL.SharedCustomAppData = oli.ExtraDataClass.SharedCustomAppData;
					amwgMull.CommonDLL.ForCopy = convertParams.ForCopy;
					// Matched lines and unmatched lines numbered 0 get their children set here.
					// Other unmatched lines are left for the second pass.
					SetChildLineItems(oWG, oli, convertParams.ForCopy);
				} else if (oli.Number == 0) {
					SetChildLineItems(oWG, oli, convertParams.ForCopy);
				}
			}

			//set special order units drawings from stored
			FillSpecialUnitDrawing(oLIM, oWG);

			// In the second pass each line ends up in exactly one place. A matched line loads its
			// children under its grouping, and an unmatched line numbered 0 loads its children
			// under the group itself. Any other line is converted and appended to
			// AdditionalLinesOriginal.
			foreach (clsLineItem oli in oLIM.LineItems) {
				AMullWindowGroup amwgMull = oWG.FindWindowGrouping(oli.LineItemID, oli.OriginalLineItemID);
				if (amwgMull != null) {
					LoadChildren(oWG, amwgMull, oli, convertParams.ForCopy);
				} else if (oli.Number == 0) {
					LoadChildren(oWG, oli, convertParams.ForCopy);
				} else {
					oWG.AdditionalLinesOriginal.Add(ConvertLIToCommon(oli, convertParams.ForCopy, convertParams.DataAccess));
				}
			}
			// AfterConvertToWG runs once, after both passes have finished.
			AfterConvertToWG(oWG, convertParams);

			if (oPP != null) {
				oPP.Stop();
			}
			return oWG;
		}

		// convert a LIM to a Room
		[CLSCompliant(false)]
		public ARoom ConvertLIMToRoom(clsLineItemMaster oLIM, ConvertLIMToWGParams convertParams) {

			// This uses the same optional timing counter pattern as ConvertLIMToWG, with a
			// room-specific label.
			ParadigmPerformance oPP = null;
			if (((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList != null) {
				oPP = ((IAppDataAccess)convertParams.DataAccess).ParadigmPerformanceList.AddCounter("Load Room Unit", "Loading room unit into configurator");
				oPP.Start();
			}
			// The room gets only a subset of the master fields that the window group conversion
			// sets. Client stock unit, line item master ID, context and child masters are not
			// copied here.
			ARoom oR = (ARoom)convertParams.DataAccess.GetRoom();
			oR.CallConfiguratorOnQtyChange = oLIM.CallConfiguratorOnQtyChange;
			oR.CanGenerateBOM = oLIM.GenerateBOM;
			oR.ScreensRequired = convertParams.ScreensRequired;
			oR.BaseNumber = oLIM.Number;

			if (oLIM.LineItemCount() == 1) {
				oR.Quantity = ((clsLineItem)oLIM.LineItems[0]).Quantity;
			} else {
				oR.Quantity = oLIM.Quantity;
			}

			oR.FromQuoteTemplate = oLIM.isFromQuoteTemplate;

			oR.CommentRoomField = oLIM.Room;

			if ((oLIM.LineItemCount() > 0) && (((clsLineItem)oLIM.LineItems[0]).POLineItem != null)) {
				oR.RapidResponseReasonID = ((clsLineItem)oLIM.LineItems[0]).POLineItem.RapidResponseReasonID;
			}

			// sets a flag to force dependency handling in the configurator
			oR.NeedsExtraServerProcessing = oLIM.NeedsExtraServerProcessing;

			oR.ShortDescription = oLIM.Description;
			// the description is a broken out one, so load it
			if (oLIM.DescriptionXML != null && oLIM.DescriptionXML.Length > 0) {
				oR.BrokenOutDescriptions = clsBrokenOutDescriptionHelper.LoadSerialization(oLIM.DescriptionXML);
			}

            // A room always loads the stored UnitConfiguration, whatever the assessment setting
            // is. The load's messages are returned through convertParams.
            convertParams.PKUpdateMessages = oR.LoadSerialization(
                oLIM.UnitConfiguration,
                convertParams.CheckPKUpdate,
                convertParams.Preferences);

			// When ResetIDs is set, the room gets a fresh Guid so it no longer shares an identity
			// with the source.
			if (convertParams.ResetIDs) {
				oR.ID = Guid.NewGuid();
			}

			// Each wall produced by the room's configuration is finished with the same
			// post-conversion step as a standalone window group.
			foreach (AWindowGroup oWG in oR.Walls) {
				AfterConvertToWG(oWG, convertParams);
			}

			if (oPP != null) {
				oPP.Stop();
			}

			return oR;
		}

		// This funtion updates the LIM with the new translations from the WindowGroup
		[CLSCompliant(false)]
		public bool TranslateLineDescriptions(clsLineItemMaster lineItemMaster, AWindowGroup windowGroup) {
			AMullWindowGroup amwgMullixBase;
			bool usingWindowGroup = false;
			// Drawing, extra line generation and description generation run in this order before
			// ShortDescription and BrokenOutDescriptions are read below.
			windowGroup.DrawMe();
			windowGroup.GenerateExtraLines();
			windowGroup.GenerateDescription();
			// save the description
			lineItemMaster.Description = windowGroup.ShortDescription;
			lineItemMaster.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(windowGroup.BrokenOutDescriptions, true);
			// The current culture is recorded with the saved description. The assessment culture
			// is also updated when the TouchQuote holds an assessment configuration.
			lineItemMaster.PKCultureID = CultureInfo.CurrentCulture.LCID;
            if (lineItemMaster.TouchQuote.HasAssessmentUnitConfiguration()) {
                lineItemMaster.TouchQuote.AssessmentPKCultureID = CultureInfo.CurrentCulture.LCID;
            }
			foreach (clsLineItem lineItem in lineItemMaster.LineItems) {
				amwgMullixBase = windowGroup.FindWindowGrouping(lineItem.LineItemID, lineItem.OriginalLineItemID);
				// A top-level line with no matching grouping falls back to the first mull group
				// and is translated as the whole group. A deeper unmatched line passes null.
				if (amwgMullixBase == null && lineItem.LineLevel == 0) {
					amwgMullixBase = windowGroup.mullWindowGroups[0];
					usingWindowGroup = true;
				}
				GetLineItemTranslation(lineItem, amwgMullixBase, usingWindowGroup);
			}
			// The method has no failure path of its own, so it returns true whenever it completes.
			return true;
		}

		/// <summary>
		/// Only Wall_Unit lines change quantity. Generated lines are scaled and other wall unit
		/// lines are overwritten. For example, a generated line with quantity 2 and a new quantity
		/// of 3 becomes 6, while a non-generated line becomes 3. The recursion visits all children
		/// whatever their type.
		/// </summary>
		public static void ApplyQuantity(clsLineItem oli2, float NewQuantity) {
			if (oli2.ConfiguratorType == ConfiguratorTypes.Wall_Unit) {
				if (oli2.IsPKGenerated) {
					oli2.Quantity = oli2.Quantity * NewQuantity;
				} else {
					oli2.Quantity = NewQuantity;
				}
			}
			foreach (clsLineItem oli in oli2.LineItems) {
				ApplyQuantity(oli, NewQuantity);
			}
		}



		/// <summary>
		/// This is an optional log supplied by the caller. Nothing in this part of the class reads
		/// it.
		/// </summary>
		public WeltaRia.Log.LogUtility CallerVerboseDebugLog {
			get;
			set;
		}
        public bool VerboseDebugging {
            get;
            set;
        }

		/// <summary>
		/// Numbering starts at whichever is larger: one past the master's greatest minor number, or
		/// the requested number. For example, greatest 4 with requested 3 starts at 5, and greatest
		/// 1 with requested 3 starts at 3. The counter is shared across all lines.
		/// </summary>
		[CLSCompliant(false)]
		private static void AssignMinorLineNumbers(clsLineItemMaster lim, int nextMinorLineNumber) {
			int MinorLineNumber;
			if ((lim.GreatestMinorNumber + 1) > nextMinorLineNumber) {
				MinorLineNumber = lim.GreatestMinorNumber + 1;
			} else {
				MinorLineNumber = nextMinorLineNumber;
			}
			//Assign all of the minor LineNumbers
			foreach (object o in lim.LineItems) {
				AssignMinorLineNumber((clsLineItem)o, ref MinorLineNumber);
			}
		}

		/// <summary>
		/// Numbering is pre-order. Only lines still holding m_cAssignMeANumber are numbered, and a
		/// parent gets its number before its children. Because nextNumber is passed by ref,
		/// numbering continues across siblings and subtrees. For example, starting at 5, a marked
		/// parent and a marked child get 5 and 6.
		/// </summary>
		[CLSCompliant(false)]
		private static void AssignMinorLineNumber(clsLineItem line, ref int nextNumber) {
			if (line.Number == m_cAssignMeANumber) {
				line.Number = nextNumber;
				nextNumber++;
			}
			foreach (clsLineItem subline in line.LineItems) {
				AssignMinorLineNumber(subline, ref nextNumber);
			}
		}

		/// <summary>
		/// Top-level lines are always checked, and their direct children only when
		/// RunSecondPassForMullingGroups is on. Deeper levels are never checked. A master with no
		/// lines returns false.
		/// </summary>
		[CLSCompliant(false)]
		private static bool HasSpecialOrderUnit(clsLineItemMaster lim, ParadigmPlusAppConfig appConfig) {
			bool containsSpecialOrderUnit = false;
			foreach (clsLineItem lineItem in lim.LineItems) {
				if (lineItem.SpecialOrderUnit) {
					containsSpecialOrderUnit = true;
					break;
				}

				if (appConfig.RunSecondPassForMullingGroups) {
					foreach (clsLineItem lineItemChild in lineItem.LineItems) {
						if (lineItemChild.SpecialOrderUnit) {
							containsSpecialOrderUnit = true;
							// This break only leaves the inner child loop. The check after it
							// stops the outer loop.
							break;
						}
					}
				}
				if (containsSpecialOrderUnit) {
					break;
				}
			}
			return containsSpecialOrderUnit;
		}

		/// <summary>
		/// Nothing happens unless the master holds a special order unit by the rules of
		/// HasSpecialOrderUnit. The form callback is optional. The master's drawing defaults to its
		/// serialized primes unless one is already set. Prices are zeroed unless
		/// KeepSpecialOrderEstimates is on. The special BOM is generated before the lines are
		/// reset.
		/// </summary>
		[CLSCompliant(false)]
		private static void ProcessSpecialOrderForNewLine(clsLineItemMaster lim, AWindowGroup wg, Action<clsLineItemMaster> showSpecialOrderForm, string descriptionFormat, ApplicationConfiguration.clsApplicationConfiguration centerPointAppConfig) {
			if (HasSpecialOrderUnit(lim, wg.ParadigmPlusAppConfig)) {
				if (showSpecialOrderForm != null) {
					showSpecialOrderForm(lim);
				}

				if (!lim.SpecialUnitDrawingSet) {
					lim.SpecialUnitDrawing = lim.SerializedDrawingPrimes;
				}
				if (!wg.ParadigmPlusAppConfig.KeepSpecialOrderEstimates) {
					lim.Price = 0.0;
				}
				GenerateSpecialBOM(lim, wg);
				foreach (clsLineItem lineItemChild in lim.LineItems) {
					// Each special top-level line is reset to a new pending special order. Its
					// status IDs go to 0, completion and approval flags are cleared, and it can no
					// longer be copied. Its description is reformatted recursively, which also
					// reaches its special descendants.
					if (lineItemChild.SpecialOrderUnit) {

						lineItemChild.SpecialOrderCanCopy = false;
						lineItemChild.SpecialOrderUnit = true;
						lineItemChild.SpecialOrderDate = DateTime.Now;
						lineItemChild.specialOrderStatus = SpecialOrderStatus.Pending;
						if (!lineItemChild.SpecialUnitDrawingSet) {
							lineItemChild.SpecialUnitDrawing = lineItemChild.SerializedDrawingPrimes;
						}
						SetSpecialLineDescription(lineItemChild, descriptionFormat);
						lineItemChild.SpecialUnitPricingSet = false;
						lineItemChild.SpecialOrderStatusID = 0;
						lineItemChild.SpecialOrderStatusIDOriginal = 0;
						lineItemChild.SpecialOrderProcessComplete = false;
						lineItemChild.SpecialOrderApproval = false;

						if (!wg.ParadigmPlusAppConfig.KeepSpecialOrderEstimates) {
							lineItemChild.ListPrice = 0.0;
							lineItemChild.DealerPrice = 0.0;
							lineItemChild.ManufacturerPrice = 0.0;
							lineItemChild.CustomerPrice = 0.0;
						}
					}

					// Grandchild lines are visited under every child, special or not, when either
					// configuration flag is on. This flag pair differs from the single flag
					// HasSpecialOrderUnit uses for its detection.
					if (wg.ParadigmPlusAppConfig.RunSecondPassForMullingGroups || centerPointAppConfig.GenerateWorkflowTasksForLineItemChildLines) {
						foreach (clsLineItem lineItemChildChild in lineItemChild.LineItems) {
							if (lineItemChildChild.SpecialOrderUnit) {

								// Grandchildren get the same reset as the children, except that
								// their description and status IDs are not changed in this loop.
								lineItemChildChild.SpecialOrderCanCopy = false;
								lineItemChildChild.SpecialOrderUnit = true;
								lineItemChildChild.SpecialOrderDate = DateTime.Now;
								lineItemChildChild.specialOrderStatus = SpecialOrderStatus.Pending;
								if (!lineItemChildChild.SpecialUnitDrawingSet) {
									lineItemChildChild.SpecialUnitDrawing = lineItemChildChild.SerializedDrawingPrimes;
								}
								lineItemChildChild.SpecialUnitPricingSet = false;
								lineItemChildChild.SpecialOrderProcessComplete = false;
								lineItemChildChild.SpecialOrderApproval = false;

								if (!wg.ParadigmPlusAppConfig.KeepSpecialOrderEstimates) {
									lineItemChildChild.ListPrice = 0.0;
									lineItemChildChild.DealerPrice = 0.0;
									lineItemChildChild.ManufacturerPrice = 0.0;
									lineItemChildChild.CustomerPrice = 0.0;
								}

							}
						}
					}
				}
			}
		}

		//recursive function that iterates throug the line items children and delimits their description from the parent
		[CLSCompliant(false)]
		private static void SetSpecialLineDescription(clsLineItem lineItem, string descriptionFormat) {
			// The format receives the existing description as argument 0. For example, "{0}
			// (special)" with "Door" gives "Door (special)". Null or empty descriptions are left
			// as they are. Children are visited whether or not the parent is special.
			if (lineItem.SpecialOrderUnit) {
				if (!string.IsNullOrEmpty(lineItem.Description)) {
					lineItem.Description = string.Format(descriptionFormat, lineItem.Description);
				}
			}
			foreach (clsLineItem child in lineItem.LineItems) {
				SetSpecialLineDescription(child, descriptionFormat);
			}
		}

		[CLSCompliant(false)]
		private static void SyncSpecialUnitDrawings(clsLineItem oldLI, clsLineItem newLI) {

			// A new special line that already has its own drawing keeps it, and nothing is copied.
			if (newLI.SpecialUnitDrawingSet && newLI.SpecialOrderUnit) {
				return;
			}

			//no additional drawings on either lines
			if (oldLI.AdditionalDrawings.Count == 0 && newLI.AdditionalDrawings.Count == 0) {
				newLI.SpecialUnitDrawing = oldLI.SpecialUnitDrawing;
				newLI.SpecialUnitDrawingSet = oldLI.SpecialUnitDrawingSet;
			} else if (oldLI.AdditionalDrawings.Count == 0) { //has no additional on old line, we will look for primary in new line and sync it
				// Section 0 of the new line's extra drawings stands in for the line itself. If
				// that drawing is primary, the line-level drawing is copied; otherwise the old
				// line's drawing goes onto that drawing.
				LineItemDrawing newDrawing = newLI.AdditionalDrawings.FindByDrawingSection(0);
				if (newDrawing != null) {
					if (newDrawing.Primary) {
						newLI.SpecialUnitDrawing = oldLI.SpecialUnitDrawing;
						newLI.SpecialUnitDrawingSet = oldLI.SpecialUnitDrawingSet;
					} else {
						newDrawing.SpecialUnitDrawing = oldLI.SpecialUnitDrawing;
						newDrawing.SpecialUnitDrawingSet = oldLI.SpecialUnitDrawingSet;
					}
				}
			} else if (newLI.AdditionalDrawings.Count == 0) {  //has no additional on new line, we will look for primary in old line and sync it
				// If the old line's section 0 drawing is primary, the old line-level drawing is
				// used. Otherwise that section's own drawing is used.
				LineItemDrawing oldDrawing = oldLI.AdditionalDrawings.FindByDrawingSection(0);
				if (oldDrawing != null) {
					if (oldDrawing.Primary) {
						newLI.SpecialUnitDrawing = oldLI.SpecialUnitDrawing;
						newLI.SpecialUnitDrawingSet = oldLI.SpecialUnitDrawingSet;
					} else {
						newLI.SpecialUnitDrawing = oldDrawing.SpecialUnitDrawing;
						newLI.SpecialUnitDrawingSet = oldDrawing.SpecialUnitDrawingSet;
					}
				}
			} else {    //have additional drawings on both lines, we will sync by section
				// Sections are matched by DrawingSection, and a section with no old counterpart is
				// left unchanged. A primary old section takes the line-level drawing rather than
				// its own.
				foreach (LineItemDrawing drawing in newLI.AdditionalDrawings) {
					LineItemDrawing oldDrawing = oldLI.AdditionalDrawings.FindByDrawingSection(drawing.DrawingSection);
					if (oldDrawing != null) {
						if (oldDrawing.Primary) {
							drawing.SpecialUnitDrawing = oldLI.SpecialUnitDrawing;
							drawing.SpecialUnitDrawingSet = oldLI.SpecialUnitDrawingSet;
						} else {
							drawing.SpecialUnitDrawing = oldDrawing.SpecialUnitDrawing;
							drawing.SpecialUnitDrawingSet = oldDrawing.SpecialUnitDrawingSet;
						}

						// in case of v350, the .NET object doesn't know about the primary flag until the configurator window group is serialized
						if (drawing.Primary) {
							newLI.SpecialUnitDrawing = drawing.SpecialUnitDrawing;
							newLI.SpecialUnitDrawingSet = drawing.SpecialUnitDrawingSet;
						}
					}
				}
			}

			// As a last step, a special line still without a set drawing falls back to its
			// serialized primes.
			if (newLI.SpecialOrderUnit && !newLI.SpecialUnitDrawingSet) {
				newLI.SpecialUnitDrawing = newLI.SerializedDrawingPrimes;
			}
		}

		/// <summary>
		/// This follows the same four cases as the line overload, applied to masters. The early
		/// return needs a set drawing and a special order unit per HasSpecialOrderUnit. In the case
		/// where both masters have extra drawings, no section is copied back to the master.
		/// </summary>
		[CLSCompliant(false)]
		private static void SyncSpecialUnitDrawings(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, ParadigmPlusAppConfig appConfig) {

			if (newLIM.SpecialUnitDrawingSet && HasSpecialOrderUnit(newLIM, appConfig)) {
				return;
			}

			//no additional drawings on either lines
			if (oldLIM.AdditionalDrawings.Count == 0 && newLIM.AdditionalDrawings.Count == 0) {
				newLIM.SpecialUnitDrawing = oldLIM.SpecialUnitDrawing;
				newLIM.SpecialUnitDrawingSet = oldLIM.SpecialUnitDrawingSet;
			} else if (oldLIM.AdditionalDrawings.Count == 0) { //has no additional on old line, we will look for primary in new line and sync it
				LineItemDrawing newDrawing = newLIM.AdditionalDrawings.FindByDrawingSection(0);
				if (newDrawing != null) {
					if (newDrawing.Primary) {
						newLIM.SpecialUnitDrawing = oldLIM.SpecialUnitDrawing;
						newLIM.SpecialUnitDrawingSet = oldLIM.SpecialUnitDrawingSet;
					} else {
						newDrawing.SpecialUnitDrawing = oldLIM.SpecialUnitDrawing;
						newDrawing.SpecialUnitDrawingSet = oldLIM.SpecialUnitDrawingSet;
					}
				}
			} else if (newLIM.AdditionalDrawings.Count == 0) {  //has no additional on new line, we will look for primary in old line and sync it
				LineItemDrawing oldDrawing = oldLIM.AdditionalDrawings.FindByDrawingSection(0);
				if (oldDrawing != null) {
					if (oldDrawing.Primary) {
						newLIM.SpecialUnitDrawing = oldLIM.SpecialUnitDrawing;
						newLIM.SpecialUnitDrawingSet = oldLIM.SpecialUnitDrawingSet;
					} else {
						newLIM.SpecialUnitDrawing = oldDrawing.SpecialUnitDrawing;
						newLIM.SpecialUnitDrawingSet = oldDrawing.SpecialUnitDrawingSet;
					}
				}
			} else {    //have additional drawings on both lines, we will sync by section
				foreach (LineItemDrawing drawing in newLIM.AdditionalDrawings) {
					LineItemDrawing oldDrawing = oldLIM.AdditionalDrawings.FindByDrawingSection(drawing.DrawingSection);
					if (oldDrawing != null) {
						if (oldDrawing.Primary) {
							drawing.SpecialUnitDrawing = oldLIM.SpecialUnitDrawing;
							drawing.SpecialUnitDrawingSet = oldLIM.SpecialUnitDrawingSet;
						} else {
							drawing.SpecialUnitDrawing = oldDrawing.SpecialUnitDrawing;
							drawing.SpecialUnitDrawingSet = oldDrawing.SpecialUnitDrawingSet;
						}
					}
				}
			}

			// The fallback only runs when the master's drawing is null or empty, the master holds
			// a special order unit, and the drawing is not flagged as set.
			if (newLIM.SpecialUnitDrawing == null || newLIM.SpecialUnitDrawing.Length == 0) {
				if (HasSpecialOrderUnit(newLIM, appConfig) && !newLIM.SpecialUnitDrawingSet) {
					newLIM.SpecialUnitDrawing = newLIM.SerializedDrawingPrimes;
				}
			}
		}
	}
}
