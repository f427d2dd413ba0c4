/*
 * Carries state from an existing line item master and its tree of line items onto a newly
 * configured replacement, so that identity, numbering, order and special-order data, locks and
 * pricing survive reconfiguration. SyncLineItemMaster copies master-level fields, then pairs each
 * new top-level line with an old one, by PK-generated line ID, by LineItemID or by position, and
 * hands each pair to SyncLineItem. SyncLineItem copies line fields, pushes price locks down, syncs
 * pricing through Pricing.ConfiguratorSyncPricing, and then recurses over child lines using
 * similar pairing rules. After the child loop it calls SyncMissingLines (only when its flag is
 * set) and SyncPKLines, passing both the oAlreadyUsed and oAlreadyCompared lists. A new line left
 * without a partner has a positive Number replaced by m_cAssignMeANumber, and
 * AssignMinorLineNumbers runs last on the master.
 */
namespace WeltaRia.BusinessLogic
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.NameValue;
	using static ZALDETIA.CommonLibrary.Pricing;
	using ZALDETIA.CommonLibrary.Quotation;

	public partial class Convertor
	{
		#region Methods

		/// <summary>
		/// Mutates newLM in place from oldLM. overallQuantity becomes the master quantity and is
		/// applied to every top-level line with a nonzero quantity. With copyLM set, newLM keeps
		/// its own ItemID and line pairing skips ID matching.
		/// </summary>
		public void SyncLineItemMaster(clsLineItemMaster oldLM, clsLineItemMaster newLM, bool syncSpecialOrderBOM, float overallQuantity, bool copyLM, bool respectLockSetting, bool combinedUpdateAndChangeForAlternate, bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ParadigmPlusAppConfig appConfig, int nextMinorLineNumber, bool keepLineNumbersOnCopy, clsQuotation quote, string specialOrderDescriptionFormat, WebConfiguratorContext context)
		{
			// The new master takes over the old master's ID, so it keeps the old master's
			// identity.
			newLM.LineItemMasterID = oldLM.LineItemMasterID;

			// A configuration method already set on the new master wins; the old one is used only
			// when the new one is None.
			if (newLM.InitialConfigurationMethod == InitialConfigurationMethods.None)
			{
				newLM.InitialConfigurationMethod = oldLM.InitialConfigurationMethod;
			}

			// The old room is kept only when the configuration does not let PK set the
			// comment/room field.
			if (!appConfig.LetPKSetCommentRoomField)
			{
				newLM.Room = oldLM.Room;
			}

			newLM.IsDealerQuoteLine = oldLM.IsDealerQuoteLine;

			// Child masters are shared from the old master only when the new one has not loaded
			// its own.
			if (!newLM.LineItemMasters.DataLoaded)
			{
				newLM.LineItemMasters = oldLM.LineItemMasters;
			}

			// Cloned rather than assigned, so the new master does not hold the old master's
			// object.
			if (oldLM.TouchQuote != null)
			{
				newLM.TouchQuote = oldLM.TouchQuote.Clone();
			}

			if (oldLM.MyBuild != null)
			{
				newLM.MyBuild = oldLM.MyBuild.Clone();
			}

			newLM.LineItemMasterHashCode = oldLM.LineItemMasterHashCode;
			newLM.isFromQuoteTemplate = oldLM.isFromQuoteTemplate;
			
			// The lock is only ever turned on here: if the old master was locked, the new one
			// becomes locked with the old number; otherwise the new master's own lock and number
			// stay.
			if (oldLM.NumberLocked)
			{
				newLM.NumberLocked = true;
				newLM.Number = oldLM.Number;
			}

			newLM.Quantity = overallQuantity;
			
			// Lines with a quantity of 0 are skipped, so they stay at 0 rather than being scaled
			// to the master quantity.
			foreach (clsLineItem oLI2 in newLM.LineItems)
			{
				if (oLI2.Quantity != 0)
				{
					ApplyQuantity(oLI2, newLM.Quantity);
				}
			}

			// When copying, the new master keeps its freshly assigned ItemID.
			if (!copyLM)
			{
				newLM.ItemID = oldLM.ItemID;
			}

			newLM.OriginalLineItemMasterID = oldLM.OriginalLineItemMasterID;
			newLM.POControlState = oldLM.POControlState;
			newLM.DealerVendor = oldLM.DealerVendor.Clone();
			newLM.ContractAdjustment = oldLM.ContractAdjustment;
			newLM.SourceLineItemMaster = oldLM.SourceLineItemMaster;

			if (HasSpecialOrderUnit(newLM, appConfig))
			{
				SyncSpecialUnitDrawings(oldLM, newLM, appConfig);
			}

			// When the old master had no special-order drawing but the new one now has a
			// special-order unit and mulling-group second pass is on, every top-level line is
			// flagged as special order with both its current and original status IDs reset to 0.
			if (!oldLM.HasSpecialOrderDrawing() && HasSpecialOrderUnit(newLM, appConfig) && appConfig.RunSecondPassForMullingGroups)
			{
				foreach (clsLineItem oLI in newLM.LineItems)
				{
					oLI.SpecialOrderUnit = true;
					oLI.SpecialOrderStatusID = 0;
					oLI.SpecialOrderStatusIDOriginal = 0;
				}
			}

			if (HasSpecialOrderUnit(newLM, appConfig))
			{
				newLM.LastEngineeringTime = oldLM.LastEngineeringTime;
			}

			newLM.ReorderFlag = oldLM.ReorderFlag;
			newLM.ReorderDetails = oldLM.ReorderDetails;
			newLM.ReturnLIM = oldLM.ReturnLIM;
			newLM.LastPKUpdateSkipStatus = oldLM.LastPKUpdateSkipStatus;

			// Tablet information and product data are copied field by field from the old
			// TouchQuote onto the new one.
			newLM.TouchQuote.TabletInformation.Location = oldLM.TouchQuote.TabletInformation.Location;
			newLM.TouchQuote.TabletInformation.OpeningCondition = oldLM.TouchQuote.TabletInformation.OpeningCondition;
			newLM.TouchQuote.TabletInformation.OpeningConditionText = oldLM.TouchQuote.TabletInformation.OpeningConditionText;
			newLM.TouchQuote.TabletInformation.WBCProductCategory = oldLM.TouchQuote.TabletInformation.WBCProductCategory;
			newLM.TouchQuote.TabletInformation.WBCProductType = oldLM.TouchQuote.TabletInformation.WBCProductType;
			newLM.TouchQuote.TabletInformation.WBCProductTypeText = oldLM.TouchQuote.TabletInformation.WBCProductTypeText;
			newLM.TouchQuote.TabletInformation.ItemName = oldLM.TouchQuote.TabletInformation.ItemName;
			newLM.TouchQuote.TabletInformation.LineNumber = oldLM.TouchQuote.TabletInformation.LineNumber;
			newLM.TouchQuote.ProductId = oldLM.TouchQuote.ProductId;
			newLM.TouchQuote.SecondMeasureStatus = oldLM.TouchQuote.SecondMeasureStatus;
			newLM.TouchQuote.AssessmentStackedUnitConfigurationNative = oldLM.TouchQuote.AssessmentStackedUnitConfigurationNative;

			// Takeoff data is rebuilt rather than shared: the new list is emptied and gets one new
			// entry per old entry, built with 0 as its first argument plus the old name and
			// values.
			newLM.TouchQuote.TakeoffData.Clear();
			foreach (TouchQuoteLineItemMasterTakeoffData data in oldLM.TouchQuote.TakeoffData)
			{
				newLM.TouchQuote.TakeoffData.Add(new TouchQuoteLineItemMasterTakeoffData(0, data.Name, data.NumericValue, data.StringValue));
			}

			newLM.TouchQuote.TabletInformation.ManufacturerBrandID = oldLM.TouchQuote.TabletInformation.ManufacturerBrandID;

			// Pairing chooses the first rule that applies: PK-generated ID when configured and the
			// new line is PK-generated, else LineItemID when configured and not copying, else
			// position. Only the first rule also writes the old LineItemID onto the new line.
			for (Int32 i = 0; i < newLM.LineItems.Count; i++)
			{
				Boolean bCheckForMissingLines = true;
				clsLineItem oli2 = (clsLineItem)newLM.LineItems[i];
				clsLineItem oli = null;

				if (appConfig.UsePKGeneratedLineID && oli2.IsPKGenerated)
				{
					oli = FindMatchingLineItem(oli2.PKGeneratedLineID, oldLM);
					if (oli != null)
					{
						oli2.LineItemID = oli.LineItemID;
					}

					bCheckForMissingLines = false;
				}
				else if (appConfig.MatchIDsWhenSynchingLineItems && !copyLM && bCheckForMissingLines)
				{
					oli = FindMatchingLineItem(oli2.LineItemID, oldLM);
				}
				else if (i < oldLM.LineItemCount())
				{
					oli = (clsLineItem)oldLM.LineItems[i];
				}

				if (oli != null)
				{
					// SyncLineItem overwrites Room from the old line, so a room edited on this new
					// line is saved first and reapplied to the line and its children afterwards.
					string room = null;
					if (GetCommentRoomEditedLines().Contains(oli2.LineItemID))
					{
						room = oli2.Room;
					}

					// This value is passed into SyncLineItem's bCheckForMissingLines parameter, so
					// at this level missing-line syncing of children follows
					// RunSecondPassForMullingGroups.
					Boolean runSecondPassForMullingGroup = appConfig.RunSecondPassForMullingGroups;
					CopyValueAddLines(oli2, oli);
					SyncLineItem(oli2, oli, syncSpecialOrderBOM, copyLM, respectLockSetting, runSecondPassForMullingGroup, combinedUpdateAndChangeForAlternate, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
					if (room != null)
					{
						oli2.SetAllRoom(room);
					}
				}
				else if (oli2.Number > 0)
				{
					oli2.Number = m_cAssignMeANumber;
				}
			}

			// Runs after every top-level line has either copied its number or been marked.
			AssignMinorLineNumbers(newLM, nextMinorLineNumber);
		}

		/// <summary>
		/// Recursive per-line sync: copies fields from oli onto oli2, applies locks and pricing,
		/// then pairs and syncs oli2's children against oli's children the same way, so deeper
		/// levels are handled through repeated calls.
		/// </summary>
		private void SyncLineItem(
			clsLineItem oli2,
			clsLineItem oli,
			Boolean SyncSpecialOrderBOM,
			Boolean copyLM,
			Boolean respectLockSetting,
			Boolean bCheckForMissingLines,
			Boolean combinedUpdateAndChangeForAlternate,
			Boolean keepOverRidePricing,
			Boolean keepOverriddenCustomerPricing,
			ParadigmPlusAppConfig appConfig,
			Boolean keepLineNumbersOnCopy,
			clsQuotation quote,
			String specialOrderDescriptionFormat,
			WebConfiguratorContext context)
		{
			// Numbers carry over unless copying without keepLineNumbersOnCopy, and never when
			// either side is -1. Example: copyLM true with keepLineNumbersOnCopy false keeps the
			// new line's number.
			if ((!(copyLM) || keepLineNumbersOnCopy) && oli2.Number != -1 && oli.Number != -1)
			{
				oli2.Number = oli.Number;
			}

			oli2.OriginalLineItemID = oli.OriginalLineItemID;

			// The PO line is replaced by a copy of the old one, but the new line's Shippable and
			// RapidResponseAllowed are saved first and restored, so they come from the new
			// configuration.
			Boolean isShippable = oli2.POLineItem.Shippable;
			Boolean rapidResponseAllowed = oli2.POLineItem.RapidResponseAllowed;
			oli2.POLineItem = new clsPOLineItem(oli.POLineItem);
			oli2.POLineItem.Shippable = isShippable;
			oli2.POLineItem.RapidResponseAllowed = rapidResponseAllowed;

			oli2.LineItemHashCode = oli.LineItemHashCode;
			oli2.ChildLineItemVisible = oli.ChildLineItemVisible;
			oli2.CustomLineItemControlVisibility = oli.CustomLineItemControlVisibility;
			oli2.PackageName = oli.PackageName;
			oli2.PackageNumber = oli.PackageNumber;
			oli2.SentToBackendSystem = oli.SentToBackendSystem;
			oli2.PONumber = oli.PONumber;
			oli2.ProjectName = oli.ProjectName;
			oli2.CPRNumber = oli.CPRNumber;
			oli2.JambDepth = oli.JambDepth;
			oli2.ShipDate = oli.ShipDate;
			oli2.ManufacturerPricingLocked = oli.ManufacturerPricingLocked;

			if (oli.TouchQuote != null)
			{
				oli2.TouchQuote = oli.TouchQuote.Clone();
			}

			// ManufacturerPricingLocked was just copied from the old line. When it is set, the old
			// prices win, and the modifier and discount lists are rebuilt as new list objects.
			if (oli2.ManufacturerPricingLocked)
			{
				oli2.ListPrice = oli.ListPrice;
				oli2.DealerPrice = oli.DealerPrice;
				oli2.ManufacturerPrice = oli.ManufacturerPrice;
				oli2.PricingModifiers = new clsNameValueVisibleList(oli.PricingModifiers);
				oli2.Discounts = new clsNameValueVisibleList(oli.Discounts);
			}

			oli2.JambDepthText = oli.JambDepthText;
			oli2.Canceled = oli.Canceled;
			oli2.ReasonCodeDate = oli.ReasonCodeDate;
			oli2.ReasonCode = oli.ReasonCode;
			oli2.ResponsibilityCode = oli.ResponsibilityCode;
			oli2.RefItemNum = oli.RefItemNum;
			oli2.RefOrderNum = oli.RefOrderNum;
			oli2.RefSequenceNum = oli.RefSequenceNum;
			oli2.RefSpacerNum = oli.RefSpacerNum;
			oli2.Comment = oli.Comment;
			oli2.TaskID = oli.TaskID;
			oli2.OrderDate = oli.OrderDate;
			oli2.CustomerDiscountableAmount = oli.CustomerDiscountableAmount;
			oli2.ManufacturingNotRequired = oli.ManufacturingNotRequired;

			oli2.ProductTypeID = oli.ProductTypeID;
			oli2.Retentions = new LineItemRetentionList(oli.Retentions);
			oli2.HeldItems = new LineItemHeldItemList(oli.HeldItems);
			oli2.IndependentCustomerPrice = oli.IndependentCustomerPrice;
			oli2.Discountable = oli.Discountable;
			oli2.CustomerIsTaxable = oli.CustomerIsTaxable;
			oli2.PreFinished = oli.PreFinished;
			oli2.MarginPreferencesSet = oli.MarginPreferencesSet;
			oli2.Room = oli.Room;
			oli2.IntegrationData = oli.IntegrationData;

			oli2.MarkupPct = oli.MarkupPct;
			oli2.MarkupAmt = oli.MarkupAmt;
			oli2.TwoStepMarkupAmt = oli.TwoStepMarkupAmt;
			oli2.TwoStepMarkupPct = oli.TwoStepMarkupPct;

			oli2.CustomerPricingOption = oli.CustomerPricingOption;
			oli2.productionStatus = oli.productionStatus;
			oli2.ManufacturingStatus = oli.ManufacturingStatus;
			oli2.FreightPct = oli.FreightPct;
			oli2.FreightCharge = oli.FreightCharge;
			oli2.FreightTaxable = oli.FreightTaxable;
			oli2.LaborBucketPct = oli.LaborBucketPct;
			oli2.LaborBucketAmt = oli.LaborBucketAmt;
			oli2.LaborTaxable = oli.LaborTaxable;
			oli2.Backordered = oli.Backordered;
			oli2.Tax1 = oli.Tax1;
			oli2.Tax2 = oli.Tax2;
			oli2.LastRevisionDate = oli.LastRevisionDate;
			// Each dealer charge is copied only when PK does not set that charge itself.
			if (!appConfig.PKSetsDealerShippingCharge) { oli2.DealerFreight = oli.DealerFreight; }
			if (!appConfig.PKSetsDealerHandlingCharge) { oli2.DealerHandling = oli.DealerHandling; }
			if (!appConfig.PKSetsDealerMiscCharge) { oli2.DealerMisc = oli.DealerMisc; }
			oli2.DealerFreightTaxable = oli.DealerFreightTaxable;
			oli2.DealerHandlingTaxable = oli.DealerHandlingTaxable;
			oli2.DealerMiscTaxable = oli.DealerMiscTaxable;
			oli2.PriceChangeType = oli.PriceChangeType;
			oli2.SourceLineItem = oli.SourceLineItem;
			oli2.DelayedReleaseStatus = oli.DelayedReleaseStatus;

			// Lock flags are only ever set to true here, never cleared. Each flag set on the old
			// line is pushed onto the old line's non-CrossLine children, then copied to the new
			// line and pushed onto the new line's non-CrossLine children.
			if (respectLockSetting)
			{
				if (oli.CustomerPriceLocked || oli.DealerPriceLocked || oli.CustomerListPriceLocked || oli.DealerQuotePriceLocked)
				{
					foreach (clsLineItem oli3 in oli.LineItems)
					{
						if (oli3.ConfiguratorType != ConfiguratorTypes.CrossLine)
						{
							if (oli.CustomerPriceLocked)
							{
								oli3.CustomerPriceLocked = true;
							}

							if (oli.DealerPriceLocked)
							{
								oli3.DealerPriceLocked = true;
							}

							if (oli.CustomerListPriceLocked)
							{
								oli3.CustomerListPriceLocked = true;
							}

							if (oli.DealerQuotePriceLocked)
							{
								oli3.DealerQuotePriceLocked = true;
							}
						}
					}
				}

				oli2.CustomerPriceLocked = oli.CustomerPriceLocked;
				oli2.DealerPriceLocked = oli.DealerPriceLocked;
				oli2.CustomerListPriceLocked = oli.CustomerListPriceLocked;
				oli2.DealerQuotePriceLocked = oli.DealerQuotePriceLocked;
				// These flags were just copied from oli, so the test matches the old line's lock
				// state.
				if (oli2.CustomerPriceLocked || oli2.DealerPriceLocked || oli2.CustomerListPriceLocked || oli2.DealerQuotePriceLocked)
				{
					foreach (clsLineItem oli3x in oli2.LineItems)
					{
						if (oli3x.ConfiguratorType != ConfiguratorTypes.CrossLine)
						{
							if (oli.CustomerPriceLocked)
							{
								oli3x.CustomerPriceLocked = true;
							}

							if (oli.DealerPriceLocked)
							{
								oli3x.DealerPriceLocked = true;
							}

							if (oli.CustomerListPriceLocked)
							{
								oli3x.CustomerListPriceLocked = true;
							}

							if (oli.DealerQuotePriceLocked)
							{
								oli3x.DealerQuotePriceLocked = true;
							}
						}
					}
				}
			}

			// Only the first two extra-field slots are copied.
			oli2.ExtraFields[0] = oli.ExtraFields[0];
			oli2.ExtraFields[1] = oli.ExtraFields[1];
			oli2.OverrideDealerPrice = oli.OverrideDealerPrice;
			oli2.LINotes = oli.LINotes;

			if (oli2.SpecialOrderUnit)
			{
				SyncSpecialUnitDrawings(oli, oli2);
			}

			// When BOM editing is allowed and the old special-order line has a nonempty BOM, it
			// replaces both the new BOMXML and the SpecialOrderBOM.
			if (appConfig.AllowSpecialOrderLineBOMEdit && oli.SpecialOrderUnit && oli.SpecialOrderBOM != null && oli.SpecialOrderBOM.Length > 0)
			{
				oli2.BOMXML = oli.SpecialOrderBOM;
				oli2.SpecialOrderBOM = oli.SpecialOrderBOM;
			}

			// Special-order fields are carried over only when the new line is a special-order
			// unit.
			if (oli2.SpecialOrderUnit)
			{
				// When the context shows the special-order notes question, the new line keeps its
				// own changes document.
				if (!BusinessLogicQandA.ContextShowsSpecialOrderNotesQuestion(context))
				{
					oli2.SpecialOrderChangesDocument = oli.SpecialOrderChangesDocument;
				}

				oli2.SpecialOrderChangesInternalNotes = oli.SpecialOrderChangesInternalNotes;
				oli2.SpecialOrderCanCopy = oli.SpecialOrderCanCopy;
				oli2.SpecialOrderExpireDate = oli.SpecialOrderExpireDate;
				oli2.SpecialOrderIntegrationData = oli.SpecialOrderIntegrationData;

				oli2.SpecialOrderRouting = oli.SpecialOrderRouting;
				oli2.SpecialOrderDate = oli.SpecialOrderDate;

				oli2.SpecialOrderAttachementFileName = oli.SpecialOrderAttachementFileName;
				oli2.SpecialOrderAttachmentData = oli.SpecialOrderAttachmentData;

				oli2.SpecialOrderChangesNotApproved = oli.SpecialOrderChangesNotApproved;

				oli2.specialOrderStatus = oli.specialOrderStatus;
				// The status ID is kept from the new line when PK sets it.
				if (!appConfig.SpecialOrderStatusIDSetByPK)
				{
					oli2.SpecialOrderStatusID = oli.SpecialOrderStatusID;
				}

				oli2.SpecialUnitPricingSet = oli.SpecialUnitPricingSet;
				oli2.SpecialOrderEmailSent = oli.SpecialOrderEmailSent;
				oli2.SpecialOrderOpened = oli.SpecialOrderOpened;
				oli2.SpecialOrderApproval = oli.SpecialOrderApproval;
				oli2.SpecialOrderApprovalDate = oli.SpecialOrderApprovalDate;
				oli2.SpecialOrderQuantityReapproval = oli.SpecialOrderQuantityReapproval;
				oli2.SpecialOrderSchedulingType = oli.SpecialOrderSchedulingType;
				oli2.SpecialOrderWorkStatus = oli.SpecialOrderWorkStatus;
				oli2.SpecialOrderExtraFieldsXml = oli.SpecialOrderExtraFieldsXml;

				// Array.Clone copies only the outer array, so for the byte arrays the inner arrays
				// are still shared with the old line.
				if (oli.SpecialOrderAttachmentFileNameMulti != null)
				{
					oli2.SpecialOrderAttachmentFileNameMulti = (string[])oli.SpecialOrderAttachmentFileNameMulti.Clone();
				}

				if (oli.SpecialOrderAttachmentDataMulti != null)
				{
					oli2.SpecialOrderAttachmentDataMulti = (byte[][])oli.SpecialOrderAttachmentDataMulti.Clone();
				}

				oli2.SpecialOrderProcessComplete = oli.SpecialOrderProcessComplete;

				// Runs after the BOM-edit copy above, so with SyncSpecialOrderBOM the old BOM ends
				// up in SpecialOrderBOM either way.
				if (SyncSpecialOrderBOM)
				{
					oli2.SpecialOrderBOM = oli.SpecialOrderBOM;
				}

				// A line that has just become special order, or any line when regeneration is
				// configured, gets its new description wrapped by the format as argument {0}:
				// format "SO: {0}" with "Window" gives "SO: Window". Otherwise the old description
				// is kept.
				if (appConfig.GenerateNewDescriptionForSpecialOrderUpdates || !oli.SpecialOrderUnit)
				{
					oli2.Description = String.Format(specialOrderDescriptionFormat, oli2.Description);
				}
				else
				{
					oli2.Description = oli.Description;
				}

				oli2.SpecialOrderCustomField1 = oli.SpecialOrderCustomField1;
				oli2.SpecialOrderCustomField2 = oli.SpecialOrderCustomField2;
				oli2.OnceSpecialOrderApproved = oli.OnceSpecialOrderApproved;
				oli2.SpecialOrderAccessory = oli.SpecialOrderAccessory;
				oli2.SpecialOrderGlass = oli.SpecialOrderGlass;
				oli2.SpecialOrderGrilles = oli.SpecialOrderGrilles;
				oli2.SpecialOrderSize = oli.SpecialOrderSize;
				oli2.SpecialOrderWoodType = oli.SpecialOrderWoodType;
				oli2.SpecialOrderOther = oli.SpecialOrderOther;
				oli2.SpecialOrderLeadTime = oli.SpecialOrderLeadTime;
			}

			// Runs after lock flags, manufacturer prices and markups have been copied onto oli2,
			// so the pricing sync sees their final values.
			Pricing.ConfiguratorSyncPricing(oli2, oli, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig.RecalculateDiscounts, copyLM, appConfig.PKSetsSpecialOrderPrice, respectLockSetting, quote);

			oli2.CustomColor = oli.CustomColor;
			oli2.CachedCustomerExtendedPrice = oli.CachedCustomerExtendedPrice;
			oli2.CachedCustomerPrice = oli.CachedCustomerPrice;
			oli2.CachedCustomerListPrice = oli.CachedCustomerListPrice;
			oli2.CachedDealerQuotePrice = oli.CachedDealerQuotePrice;
			oli2.InstallationCharges = oli.InstallationCharges.Clone();

			oli2.HiddenLine = oli.HiddenLine;

			oli2.ShippingMethodID = oli.ShippingMethodID;
			oli2.ShippingZoneID = oli.ShippingZoneID;
			oli2.RushOrder = oli.RushOrder;

			// Old and new children recorded here are passed to SyncMissingLines and SyncPKLines.
			// They are filled here only by PK-ID matches; SyncPKLines adds its own pairs.
			List<clsLineItem> oAlreadyUsed = new List<clsLineItem>();
			List<clsLineItem> oAlreadyCompared = new List<clsLineItem>();

			for (Int32 i = 0; i < oli2.LineItems.Count; i++)
			{
				clsLineItem li2 = (clsLineItem)oli2.LineItems[i];
				clsLineItem li = null;

				// Child pairing is like the master level, but ID matching is also allowed while
				// copying when combinedUpdateAndChangeForAlternate is set.
				if (appConfig.UsePKGeneratedLineID && li2.IsPKGenerated)
				{
					li = FindMatchingLineItem(li2.PKGeneratedLineID, oli);
					if (li != null)
					{
						oAlreadyUsed.Add(li);
						oAlreadyCompared.Add(li);
						li2.LineItemID = li.LineItemID;
					}
				}
				else if (appConfig.MatchIDsWhenSynchingLineItems && (!copyLM || combinedUpdateAndChangeForAlternate))
				{
					li = FindMatchingLineItem(li2.LineItemID, oli);
					if (li != null)
					{
						// An ID match is dropped when the unit type differs, or when one side is
						// numbered -1 and the other is 0 or more. The new child then gets a fresh
						// Guid, so later matching cannot tie it to the old child.
						if (li.UnitType != li2.UnitType || li.Number == -1 && li2.Number >= 0 || li.Number >= 0 && li2.Number == -1)
						{
							// need to reset li2 if the according size differs
							li2.LineItemID = System.Guid.NewGuid();
							li = null;
						}
					}
				}
				else if (i < oli.LineItems.Count)
				{
					li = (clsLineItem)oli.LineItems[i];
				}

				if (li != null)
				{
					// Recursion passes this call's flags down unchanged, so the whole subtree
					// follows one missing-line setting.
					SyncLineItem(li2, li, SyncSpecialOrderBOM, copyLM, respectLockSetting, bCheckForMissingLines, combinedUpdateAndChangeForAlternate, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
				}
				else if (li2.Number > 0)
				{
					li2.Number = m_cAssignMeANumber;
				}
			}

			if (bCheckForMissingLines)
			{
				SyncMissingLines(oli, oli2, SyncSpecialOrderBOM, copyLM, respectLockSetting, oAlreadyUsed, oAlreadyCompared, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
			}

			// Always runs, whether or not missing lines were checked.
			SyncPKLines(oli, oli2, SyncSpecialOrderBOM, copyLM, respectLockSetting, oAlreadyUsed, oAlreadyCompared, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
		}

		/// <summary>
		/// The four overloads do the same linear scan over the direct children of a line or a
		/// master. Each returns the first child whose ID equals the key, or null when none does.
		/// </summary>
		private static clsLineItem FindMatchingLineItem(Guid LineItemID, clsLineItem Parent)
		{
			foreach (clsLineItem li in Parent.LineItems)
			{
				if (li.LineItemID == LineItemID)
				{
					return li;
				}
			}

			return null;
		}

		/// <summary>
		/// String == compares by value, so a null key also matches a child whose PKGeneratedLineID
		/// is null.
		/// </summary>
		private static clsLineItem FindMatchingLineItem(String pkGeneratedLineItemID, clsLineItem Parent)
		{
			foreach (clsLineItem li in Parent.LineItems)
			{
				if (li.PKGeneratedLineID == pkGeneratedLineItemID)
				{
					return li;
				}
			}

			return null;
		}

		private static clsLineItem FindMatchingLineItem(Guid LineItemID, clsLineItemMaster Parent)
		{
			foreach (clsLineItem li in Parent.LineItems)
			{
				if (li.LineItemID == LineItemID)
				{
					return li;
				}
			}

			return null;
		}

		private static clsLineItem FindMatchingLineItem(String pkGeneratedLineItemID, clsLineItemMaster Parent)
		{
			foreach (clsLineItem li in Parent.LineItems)
			{
				if (li.PKGeneratedLineID == pkGeneratedLineItemID)
				{
					return li;
				}
			}

			return null;
		}

		/// <summary>
		/// For each old child, takes the first new child not yet paired that matches on PK ID (when
		/// configured and the old child is PK-generated) or else on UnitType. The old child must
		/// not be canceled and must not be in oAlreadyUsed, and the new child must not be in
		/// oAlreadyCompared.
		/// </summary>
		private void SyncPKLines(clsLineItem oLI, clsLineItem oLI2, Boolean SyncSpecialOrderBOM, Boolean copyLM, Boolean respectLockSetting, List<clsLineItem> oAlreadyUsed, List<clsLineItem> oAlreadyCompared, Boolean keepOverRidePricing, Boolean keepOverriddenCustomerPricing, ParadigmPlusAppConfig appConfig, Boolean keepLineNumbersOnCopy, clsQuotation quote, String specialOrderDescriptionFormat, WebConfiguratorContext context)
		{
			foreach (clsLineItem li in oLI.LineItems)
			{
				foreach (clsLineItem li2 in oLI2.LineItems)
				{
					Boolean matchFound = false;

					if (appConfig.UsePKGeneratedLineID && li.IsPKGenerated)
					{
						matchFound = li.PKGeneratedLineID == li2.PKGeneratedLineID &&
									 li.Canceled == CanceledStatus.False &&
									 !oAlreadyUsed.Contains(li) && !oAlreadyCompared.Contains(li2);
					}
					else
					{
						matchFound = li.UnitType == li2.UnitType &&
									 li.Canceled == CanceledStatus.False &&
									 !oAlreadyUsed.Contains(li) && !oAlreadyCompared.Contains(li2);
					}

					// Only PK-generated old children are actually synced, with missing-line
					// checking forced on. Non-PK matches just reserve the pair. The break lets
					// each old child claim at most one new child, so with old [A, B] and new [C,
					// D] of the same type, A takes C and B takes D.
					if (matchFound)
					{
						// PK only line updates are called only if the line item is already there
						if (li.IsPKGenerated)
						{
							if (appConfig.UsePKGeneratedLineID)
							{
								li2.LineItemID = li.LineItemID;
							}

							SyncLineItem(li2, li, SyncSpecialOrderBOM, copyLM, respectLockSetting, true, false, keepOverRidePricing, keepOverriddenCustomerPricing, appConfig, keepLineNumbersOnCopy, quote, specialOrderDescriptionFormat, context);
						}

						oAlreadyUsed.Add(li);
						oAlreadyCompared.Add(li2);
						break;
					}
				}
			}
		}

		#endregion
	}
}
