using System;
using System.Windows;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.ComponentModel;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data;
using ZALDETIA.PKError;

namespace WeltaRia
{
	public partial class Convertor : IDisposable
	{
		/// <summary>
		/// Fills the pricing info for a the passed line item.
		/// </summary>
		/// <param name="oLI">Line to apply pricing to</param>
		/// <param name="listPrice">The new List Price</param>
		/// <param name="discountedPrice">The new Discounted Price</param>
		/// <param name="customerListPrice">The new Customer List Price</param>
		/// <param name="oOldLIM">Old line item master to pull locks from</param>
		/// <param name="fManufacturerPrice">The manufacturer's price for the line (for E-Commerce systems).</param>
		/// <param name="KeepOverRidePricing">Keep the old override pricing</param>
		/// <param name="respectLockSetting">Respect dealer price and customer price locks.</param>
		/// <param name="dealerQuotePrice">The new dealer quote price</param>
		/// <param name="KeepOverriddenCustomerPricing">Should override pricing be copied forward?</param>
		/// <param name="Cost">The cost (new, or copied from the old)</param>
		private void FillLineItemPrice(ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI, float listPrice, float discountedPrice,
			float customerListPrice, clsLineItemMaster oOldLIM, float fManufacturerPrice, bool KeepOverRidePricing,
			bool respectLockSetting, float dealerQuotePrice, bool KeepOverriddenCustomerPricing, double Cost)
		{
			float dealerPriceToAssign = 0.0F; //This is where we will hold the new DEaler Price.
			float customerPriceToAssign = 0.0F;
			float dealerQuoteToAssign = 0.0F;
			float customerListToAssign = 0.0F;

			// With no old master, or an empty one, there are no locks or overrides to respect, and
			// the original prices equal the new ones.
			if (oOldLIM != null && oOldLIM.LineItems.Count > 0)
			{
				//Locking Purposes
				ZALDETIA.CommonLibrary.Quotation.clsLineItem oItemToCompare = oOldLIM.GetLineItem(oLI.LineItemID);
				if (oItemToCompare != null)
				{
					//Get the locked values into vars.
					if (respectLockSetting && oItemToCompare.DealerQuotePriceLocked)
					{
						dealerQuoteToAssign = System.Convert.ToSingle(oItemToCompare.DealerQuotePrice);
					}
					else
					{
						dealerQuoteToAssign = dealerQuotePrice;
					}

					// A customer list lock takes precedence over a kept customer override. The
					// locked value is used as both customer price and customer list price.
					if (respectLockSetting && oItemToCompare.CustomerListPriceLocked)
					{
						customerPriceToAssign = System.Convert.ToSingle(oItemToCompare.CustomerListPrice);
						customerListToAssign = customerPriceToAssign;
					}
					else if (KeepOverriddenCustomerPricing && oItemToCompare.OverrideCustomerPrice)
					{
						oLI.OverrideCustomerPrice = oItemToCompare.OverrideCustomerPrice;
						customerPriceToAssign = System.Convert.ToSingle(oItemToCompare.CustomerPrice);
						customerListToAssign = customerListPrice;
					}
					else
					{
						customerPriceToAssign = customerListPrice;
						customerListToAssign = customerPriceToAssign;
					}

					// A manufacturer price of zero means none was supplied, so the list price is
					// used instead.
					if (fManufacturerPrice == 0)
						fManufacturerPrice = listPrice;

					//Dealer Price
					float originalDealerPrice;
					// An old dealer price is kept when its override is kept or the price is
					// locked. OriginalDealerPrice still records the newly computed price so the
					// two can be compared.
					if ((KeepOverRidePricing && oItemToCompare.OverrideDealerPrice) ||
						(respectLockSetting && oItemToCompare.DealerPriceLocked))
					{
						dealerPriceToAssign = System.Convert.ToSingle(oItemToCompare.DealerPrice);
						oLI.OverrideDealerPrice = oItemToCompare.OverrideDealerPrice; //This is the in the line item master!
						originalDealerPrice = discountedPrice;
					}
					else
					{
						oLI.OverrideDealerPrice = false;
						dealerPriceToAssign = discountedPrice;
						originalDealerPrice = dealerPriceToAssign;
					}

					SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dealerPriceToAssign, customerPriceToAssign, listPrice,
						fManufacturerPrice, originalDealerPrice, customerListPrice, dealerQuoteToAssign, customerListToAssign,
						Cost);

					//This sets the dealer price
					//The way that this works is that the amount that the user typed is the "new overridden discount" which we must set.
					//The rules is that if you only override one industry.  We want to keep that same override in that industry.
					//The only way to determine this is to find the discount that is "overridden discount" and to to transpose it across Dealer and Customer.
					//So we would have to go find which one has the Overridden dealer discount stuff
					if (!KeepOverRidePricing && oItemToCompare.OverrideDealerDiscount && oItemToCompare.Discounts != null &&
						oItemToCompare.Discounts.Count > 0)
					{
						ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible discountToModfy = FindOverriddenDiscount(oItemToCompare.Discounts);
						//Determine which discount should be modified
						if (discountToModfy != null)
						{
							//Now we have to figure out what percent discount would have been required in the old discount (based on the List Price used) so that we can keep it the same
							//We have to do the opposite of the calc because we want the final DISCOUNTED PRICE.  Not the discount itself.

							float overriddenDiscountedPriceOld;
							// An old list price of zero gives no percentage, so the discount value
							// is taken off the new list as a flat amount, and the discount's Value
							// is left unchanged.
							if (oItemToCompare.ListPrice == 0)
							{
								overriddenDiscountedPriceOld = System.Convert.ToSingle(listPrice - discountToModfy.ValueD);
							}
							else
							{
								float percentDiscount = System.Convert.ToSingle(discountToModfy.Value) / System.Convert.ToSingle(oItemToCompare.ListPrice) * 100;
								overriddenDiscountedPriceOld = (1 - percentDiscount / 100) * listPrice;
								double discountAmountNew = listPrice - overriddenDiscountedPriceOld;
								discountAmountNew = Math.Round(discountAmountNew, 2);

								// This changes the discount object in place, and that object still
								// belongs to the old line's Discounts list.
								discountToModfy.Value = discountAmountNew.ToString();
							}

							dealerPriceToAssign = overriddenDiscountedPriceOld;
							//We have to make sure that we have the dealer to use that old price...

							oLI.OverrideDealerDiscount = oItemToCompare.OverrideDealerDiscount;
							oLI.Discounts.Add(discountToModfy);
							// This second call overwrites every price field from the first call,
							// so the values passed here are what the line ends up with.
							SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dealerPriceToAssign, customerListPrice, listPrice,
								fManufacturerPrice, discountedPrice, customerListPrice, dealerQuoteToAssign, customerListToAssign,
								Cost);
						}
					}
				}
				else
				{
					// The line is new to the old master, so the original prices are set the same
					// as the new ones.
					if (fManufacturerPrice == 0)
						fManufacturerPrice = listPrice;

					dealerPriceToAssign = discountedPrice;
					customerPriceToAssign = customerListPrice;
					customerListToAssign = customerPriceToAssign;
					dealerQuoteToAssign = dealerQuotePrice;

					SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dealerPriceToAssign, customerPriceToAssign, listPrice,
						fManufacturerPrice, dealerPriceToAssign, customerListPrice, dealerQuoteToAssign, customerListToAssign,
						Cost); //This one is the new discount.  But there is nothing to compare so it is exactly the same as the orig
				}
			}
			else
			{
				if (fManufacturerPrice == 0)
					fManufacturerPrice = listPrice;

				dealerPriceToAssign = discountedPrice;
				customerPriceToAssign = customerListPrice;
				customerListToAssign = customerPriceToAssign;
				dealerQuoteToAssign = dealerQuotePrice;

				SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dealerPriceToAssign, customerPriceToAssign, listPrice,
					fManufacturerPrice, dealerPriceToAssign, customerListPrice, dealerQuoteToAssign, customerListToAssign,
					Cost); // There is no info to compare, so theOrig is exactly the same.
			}
		}

		private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible FindOverriddenDiscount(
			ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList discounts)
		{
			ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible returnDiscount = null;
			for (int i = 0; i < discounts.Count; i++)
			{
				ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible tmpDiscount = discounts[i];

				// This returns the first discount whose name starts with the marker, or null if
				// none does.
				if (tmpDiscount.Name.StartsWith(OVERRIDDEN_DISCOUNT))
				{
					returnDiscount = tmpDiscount;
					break;
				}
			}
			return returnDiscount;
		}

		/// <summary>
		///Calculates the cost of the passed OIWin object
		/// </summary>
		private float CalculateCost(AMullWindowGroup oMWG, string sItemMasterConnectionString, string sCalculateCostAssembly,
			string sCalculateCostClass)
		{
			ACostDataAccess oDA;
			float Cost = 0.0F;

			// If BOM generation fails, the error is shown and the cost is 0; no cost lookup is
			// created in that case.
			try
			{
				oMWG.GenerateBOM();
			}
			catch (Exception Ex)
			{
				clsPKError oError = new clsPKError();
				oError.DisplayError(Ex);
				return 0;
			}

			// A new lookup object is loaded and initialized on every call.
			oDA = CreateCostDataAccess(sCalculateCostAssembly, sCalculateCostClass, sItemMasterConnectionString);

			//#2440 - Now we need to check if this object has multilevel BOMs
			if (HaveMultiLevelBom(oMWG))
			{
				Cost = GenerateCostMultiLevelBom(oMWG, oDA);
			}
			else
			{
				Cost = GenerateCostFlatBom(oMWG, oDA);
			}

			return Cost;
		}

		private ACostDataAccess CreateCostDataAccess(string sCalculateCostAssembly, string sCalculateCostClass,
			string sItemMasterConnectionString)
		{
			ACostDataAccess oDA = null;

			System.Reflection.Assembly assembly = Assembly.Load(sCalculateCostAssembly);

			if (assembly != null)
			{
				// The class name is matched ignoring case, and a class that is not found raises an
				// ApplicationException.
				oDA = (ACostDataAccess) assembly.CreateInstance(sCalculateCostClass, true);
				if (oDA == null)
					throw (new ApplicationException("Could not create object " + sCalculateCostAssembly + "." + sCalculateCostClass));
			}

			oDA.Initialize(sItemMasterConnectionString);
			return oDA;
		}

		private float GenerateCostFlatBom(AMullWindowGroup oMWG, ACostDataAccess oDA)
		{
			float Cost = 0.0F;

			ArrayList oParts = new ArrayList();
			//Now, iterate through all parts get pricing
			foreach (BOMGroup oBG in oMWG.CommonDLL.BOM)
			{
				foreach (BOMItem oBI in oBG)
				{
					//Now that we have the part, go through each one
					foreach (MBOMItem oMI in oBI.MBOMItems)
					{
						// Copies are collected so the aggregation step can change Value without
						// touching the BOM items.
						MBOMItem oNew = new MBOMItem();
						oNew.ID = oMI.ID;
						oNew.Value = oMI.Value;
						oParts.Add(oNew);
					} //foreach--Items are single "items"
				} //for mbom items
			} //foreach - bg

			foreach (AWindow wn in oMWG.Windows)
			{
				foreach (BOMGroup oBG in wn.BOM)
				{
					foreach (BOMItem oBI in oBG)
					{
						//Now that we have the part, go through each one
						foreach (MBOMItem oMI in oBI.MBOMItems)
						{
							MBOMItem oNew = new MBOMItem();
							oNew.ID = oMI.ID;
							oNew.Value = oMI.Value;
							oParts.Add(oNew);
						} //foreach - mbom
					} //foreach--Items are single "items"
				} //for mbom items
			} //foreach - bg

			Cost = CalculateCost(oParts, oDA);

			return Cost;
		}

		private float CalculateCost(ArrayList alParts, ACostDataAccess oDA)
		{
			float Cost = 0.0F;
			ArrayList alAggegatePart = new ArrayList();
			//Now, iterate through all parts get pricing
			foreach (MBOMItem oBI in alParts)
			{
				bool bExisting = false;
				foreach (MBOMItem oBI1 in alAggegatePart)
				{
					if (oBI1.ID == oBI.ID)
					{
						bExisting = true;
						// Each quantity is rounded to 5 decimals before it is added, so 1.234567
						// and 2 for the same ID add up to 3.23457.
						oBI1.Value += System.Convert.ToSingle(Math.Round(oBI.Value, 5));
						break;
					}
				}
				if (!bExisting)
				{
					// The first item seen for an ID becomes the running total, and its Value is
					// changed in place. The callers pass copies so the BOM items themselves stay
					// unchanged.
					oBI.Value = System.Convert.ToSingle(Math.Round(oBI.Value, 5));
					alAggegatePart.Add(oBI);
				}
			}


			foreach (MBOMItem b in alAggegatePart)
			{
				// There is one price lookup per distinct ID, multiplied by the summed quantity. A
				// price of 10 with a quantity of 3.23457 adds 32.3457.
				float InitialCost = oDA.LookupPrice(b.ID);
				InitialCost = InitialCost * System.Convert.ToSingle(b.Value); //2294 Line Conversion - Convert to UI Number			
				Cost += InitialCost; //This is the cost
			}
			return Cost;
		}

		private float GenerateCostMultiLevelBom(AMullWindowGroup oMWG, ACostDataAccess oDA)
		{
			float Cost = 0.0F;

			ArrayList oParts = new ArrayList();
			//Now, iterate through all parts get pricing
			foreach (MultilevelBom oMWLineConfigBOM in oMWG.CommonDLL.MultiLevelBOM)
			{
				//Now that we have the part, go through each one
				foreach (MultilevelBomPart oMI in oMWLineConfigBOM.Parts)
				{
					MBOMItem oNew = new MBOMItem();
					oNew.ID = oMI.ID;
					oNew.Value = oMI.Value;
					oParts.Add(oNew);
				} //for mbom items
				// Get any children parts
				oParts.AddRange(GetChildParts(oMWLineConfigBOM));
			}

			foreach (AWindow window in oMWG.CommonDLL.Windows)
			{
				foreach (MultilevelBom mlb in window.MultiLevelBOM)
				{
					//Now that we have the part, go through each one
					foreach (MultilevelBomPart mlbp in mlb.Parts)
					{
						MBOMItem newItem = new MBOMItem();
						newItem.ID = mlbp.ID;
						newItem.Value = mlbp.Value;
						oParts.Add(newItem);
					}
					// Get any children parts
					oParts.AddRange(GetChildParts(mlb));
				}
			}

			Cost = CalculateCost(oParts, oDA);

			return Cost;
		}

		private ArrayList GetChildParts(MultilevelBom mlb)
		{
			ArrayList childParts = new ArrayList();


			// Parts are collected depth first: each child's own parts come before those of its
			// children. The caller adds the top-level parts.
			foreach (MultilevelBom child in mlb)
			{
				//Now that we have the part, go through each one
				foreach (MultilevelBomPart mlbp in child.Parts)
				{
					MBOMItem newItem = new MBOMItem();
					newItem.ID = mlbp.ID;
					newItem.Value = mlbp.Value;
					childParts.Add(newItem);
				}
				// Recursively get any more children
				childParts.AddRange(GetChildParts(child));
			}

			return childParts;
		}

		// Test if this group has any Multilevel BOM stored
		private bool HaveMultiLevelBom(AMullWindowGroup oMWG)
		{
			bool MultiLevel = false;

			// Check all the windows for BOMGroups
			foreach (AWindow oAW in oMWG.CommonDLL.Windows)
			{
				if (oAW.MultiLevelBOM.Count > 0)
				{
					MultiLevel = true;
					break;
				}
			}

			return MultiLevel;
		}

		private void SetLineItemPrice(clsLineItem oLI, float listPrice, float mfrPrice, float dlrPrice, float ctrPrice,
			float OrigListPrice, float OrigMfrPrice, float OrigDlrPrice, float OrigCustListPrice, float DealerQuotePrice,
			float CurrentCustomerListPrice, double Cost)
		{
			if (clsQuotation.RoundPricesBeforeStoring)
			{
				//this code can leave a hole in the silly act of overriding your customer list with something more exact than 2 decimals.
				int roundToNDecimals = 2; //Round to the nearest penny

				// Math.Round here uses its default midpoint mode, which rounds halves to the even
				// digit.
				oLI.ListPrice = System.Math.Round(Convert.ToDouble(listPrice), roundToNDecimals);
				oLI.ManufacturerPrice = System.Math.Round(Convert.ToDouble(mfrPrice), roundToNDecimals);
				oLI.DealerPrice = System.Math.Round(Convert.ToDouble(dlrPrice), roundToNDecimals);
				oLI.CustomerListPrice = System.Math.Round(Convert.ToDouble(CurrentCustomerListPrice), roundToNDecimals);
				oLI.CustomerPrice = System.Math.Round(Convert.ToDouble(ctrPrice), roundToNDecimals);
				// The two-step price always mirrors the dealer price.
				oLI.TwoStepPrice = System.Math.Round(Convert.ToDouble(dlrPrice), roundToNDecimals);
				oLI.CustomerListPriceService = System.Math.Round(Convert.ToDouble(OrigCustListPrice), roundToNDecimals);
				oLI.DealerQuotePrice = System.Math.Round(Convert.ToDouble(DealerQuotePrice), roundToNDecimals);
				// Extended values multiply the unrounded unit price by quantity and then round. A
				// unit price of 1.004 with quantity 10 stores 1.00 each but 10.04 extended.
				oLI.ManufacturerExtendedPrice = System.Math.Round((mfrPrice*oLI.Quantity), roundToNDecimals);
				oLI.DealerExtendedPrice = System.Math.Round((dlrPrice*oLI.Quantity), roundToNDecimals);
				oLI.CustomerExtendedPrice = System.Math.Round((ctrPrice*oLI.Quantity), roundToNDecimals);
				oLI.TwoStepExtendedPrice = System.Math.Round((dlrPrice*oLI.Quantity), roundToNDecimals);
				oLI.OriginalDealerPrice = System.Math.Round(Convert.ToDouble(OrigDlrPrice), roundToNDecimals);
				oLI.OriginalListPrice = System.Math.Round(Convert.ToDouble(OrigListPrice), roundToNDecimals);
				oLI.OriginalManufacturerPrice = System.Math.Round(Convert.ToDouble(OrigMfrPrice), roundToNDecimals);

				oLI.ManufacturerCost = System.Math.Round(Cost, roundToNDecimals);
				oLI.ManufacturerExtendedCost = System.Math.Round(Cost*oLI.Quantity, roundToNDecimals);
			}
			else
			{
				oLI.ListPrice = Convert.ToDouble(listPrice);
				oLI.ManufacturerPrice = Convert.ToDouble(mfrPrice);
				oLI.DealerPrice = Convert.ToDouble(dlrPrice);
				oLI.CustomerListPrice = Convert.ToDouble(CurrentCustomerListPrice);
				oLI.CustomerPrice = Convert.ToDouble(ctrPrice);
				oLI.TwoStepPrice = Convert.ToDouble(dlrPrice);
				oLI.CustomerListPriceService = Convert.ToDouble(OrigCustListPrice);
				oLI.DealerQuotePrice = Convert.ToDouble(DealerQuotePrice);

				oLI.ManufacturerExtendedPrice = (mfrPrice*oLI.Quantity);
				oLI.DealerExtendedPrice = (dlrPrice*oLI.Quantity);
				oLI.CustomerExtendedPrice = (ctrPrice*oLI.Quantity);
				oLI.TwoStepExtendedPrice = (dlrPrice*oLI.Quantity);

				oLI.OriginalDealerPrice = Convert.ToDouble(OrigDlrPrice);
				oLI.OriginalListPrice = Convert.ToDouble(OrigListPrice);
				oLI.OriginalManufacturerPrice = Convert.ToDouble(OrigMfrPrice);

				oLI.ManufacturerCost = Cost;
				oLI.ManufacturerExtendedCost = Cost*oLI.Quantity;
			}
		}

		private LineItemList ProcessExtraLines(CommonList customLines, ref int LineNumber, Guid ConfiguratorID,
			clsLineItemMaster oOldLIM, float RotationAngle, bool KeepOverRidePricing, ref int iOrder, bool respectLockSetting,
			int iLineLevel, bool KeepOverriddenCustomerPricing, ParadigmPlusAppConfig AppConfig, BackgroundWorker worker,
			bool forConfiguratorPricing, IAppDataAccess DataAccess)
		{
			LineItemList returnCollection = new LineItemList();

			float dealerPrice = 0.0F;
			float customerListPrice = 0.0F;
			float totalBasePrice = 0.0F;
			float manfacturePrice = 0.0F;
			float customerListPrice2 = 0.0F;
			double Cost = 0.0F;
			PrimeContainer oPC = null;

			foreach (MIREVELCommon mirevel in customLines)
			{
				ArrayList alPC = new ArrayList();

				mirevel.DrawMe();

				// A drawing is kept only when the container has primitives or layers; otherwise an
				// empty list is serialized. The rotation angle is set on the object's own
				// container.
				if (mirevel.oPC.oPrimes.Count > 0 || mirevel.oPC.oLayers.Count > 0)
				{
					oPC = mirevel.oPC;
					oPC.RotationAngle = RotationAngle;
					alPC.Add(oPC);
				}

				#region Generate Descriptions if not background pricing or AppConfig entry says to skip it.
				// Descriptions are skipped only for background pricing when the setting asks for
				// it. A failure is shown and the line is still built.
				if (!forConfiguratorPricing || !AppConfig.SkipDescriptionsForBackgroundPricing)
				{
					try
					{
						mirevel.GenerateDescriptions();
					}
					catch (Exception exception)
					{
						var clsError = new clsPKError();
						clsError.DisplayError(exception);
					}
				}
				#endregion
				// On cancellation the lines built so far are returned and the current line is
				// dropped.
				if (worker != null && worker.CancellationPending)
					return returnCollection;
				#region Pricing
				// A pricing failure is shown and the line is still built from whatever the object
				// holds.
				try
				{
					DateTime pricingStartTime = DateTime.Now;
					mirevel.Pricing();

					// The timing covers only the Pricing call, and it is recorded only when
					// recording is enabled and a recorder is registered.
					if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData &&
						ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
					{
						ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject
							.InsertConfiguratorPerformanceRecordTimed(pricingStartTime, DateTime.Now,
								CommonLibrary.PerformanceData.TimedInfoOperation.DLLPricingForSingleLineConfigOrAccessory, true,
								ConfiguratorTypes.Door_Configurator,
								Windowset.GetIdentifierForWindowSetList(mirevel.WindowSets),
								m_oConfigApp.ConfiguratorSessionID, m_bForCombinedProductSelectionAndDEC, DataAccess.CurrentBrandID);
					}
				}
				catch (Exception exception)
				{
					var clsError = new clsPKError();
					clsError.DisplayError(exception);
				}
				#endregion
				if (worker != null && worker.CancellationPending)
					return returnCollection;
				clsLineItem oLI = new clsLineItem();
				oLI.PricingComplete = mirevel.PricingComplete;
				if (!forConfiguratorPricing || !AppConfig.SkipSaveDrawingsForBackgroundPricing)
					oLI.SerializedDrawingPrimes = new PrimeConverter().ConvertPrimeToStream(alPC);

				//2901: PKGeneratedLines which do not specifically request a description will use the sOrigDescription, which is their product description.
				// The oLI.ShortDescription is pulled from the Extra Data (the parsed LineItemDescription) which is empty, because the description was not generated.
				if (mirevel.ShortDescription != null)
				{
					oLI.Description = mirevel.ShortDescription;
				}

				oLI.DescriptionXML = clsBrokenOutDescriptionHelper.GetSerialization(mirevel.BrokenOutDescriptions, true);
				oLI.LeadTime = -1;
				oLI.PurchasingLeadTime = -1;
				oLI.Quantity = mirevel.ExtraLineQuantity;
				oLI.ProductCode = mirevel.ProductCode;
				oLI.PKGeneratedLineID = mirevel.PKGeneratedLineID;

				oLI.Series = mirevel.Series;
				oLI.UnitType = mirevel.UnitType;
				oLI.Family = mirevel.Family;
				oLI.EDIString = mirevel.EDIString;

				// Categories are cut to the stored lengths of 75 and 50 characters, so an
				// 80-character Category1 keeps its first 75.
				if (mirevel.Category1 != null)
					oLI.Category1 = mirevel.Category1.Substring(0, Math.Min(mirevel.Category1.Length, 75)); //Match clsLineItemMaster
				if (mirevel.Category2 != null)
					oLI.Category2 = mirevel.Category2.Substring(0, Math.Min(mirevel.Category2.Length, 50));
				if (mirevel.Category3 != null)
					oLI.Category3 = mirevel.Category3.Substring(0, Math.Min(mirevel.Category3.Length, 50));
				if (mirevel.Category4 != null)
					oLI.Category4 = mirevel.Category4.Substring(0, Math.Min(mirevel.Category4.Length, 50));
				if (mirevel.Category5 != null)
					oLI.Category5 = mirevel.Category5.Substring(0, Math.Min(mirevel.Category5.Length, 50));

				oLI.IsPKGenerated = true;

				oLI.ShippingVolume = mirevel.ShippingVolume;
				oLI.Warehouse = mirevel.WarehouseLocation;
				oLI.SendToManufacturing = mirevel.SendToManufacturing;
				oLI.Weight = mirevel.Weight;

				oLI.POLineItem.Shippable = mirevel.Shippable;
				oLI.POLineItem.RapidResponseAllowed = mirevel.RapidResponseAllowed;
				oLI.POLineItem.RapidResponseReasonID = mirevel.RapidResponseReasonId;
				oLI.MaximumQty = mirevel.MaximumQty;
				oLI.POLineItem.RapidResponse = mirevel.RapidResponse;

				oLI.CategoryCode = mirevel.CategoryCode;
				oLI.LineColors = CopyToStringList(mirevel.LineColors);
				oLI.PackingCharge = mirevel.PackingCharge;

				#region Set Charges from the UI if the AppConfig Entry calls for it
				if (AppConfig.PKSetsDealerShippingCharge)
					oLI.DealerFreight = mirevel.DealerShippingCharge;

				if (AppConfig.PKSetsDealerHandlingCharge)
					oLI.DealerHandling = mirevel.DealerHandlingCharge;

				if (AppConfig.PKSetsDealerMiscCharge)
					oLI.DealerMisc = mirevel.DealerMiscCharge;
				#endregion

				oLI.SpecialOrderUnit = mirevel.CustomProcess;

				oLI.SpecialOrderStatusID = mirevel.SpecialOrderStatusID;
				// The original status starts out equal to the current one.
				oLI.SpecialOrderStatusIDOriginal = oLI.SpecialOrderStatusID;

				oLI.PKNotes = mirevel.PKNotes;

				oLI.Installable = mirevel.Installable;
				oLI.OSMCount = mirevel.OSMCount;

				oLI.CustomerIsTaxable = mirevel.CustomerTaxable;
				oLI.DealerIsTaxable = mirevel.DealerTaxable;

				oLI.CustomerTaxableLocked = mirevel.CustomerTaxableLocked;
				oLI.DealerTaxableLocked = mirevel.DealerTaxableLocked;

				oLI.Commissionable = mirevel.Commissionable;

				oLI.ShippingBranchID = oDA.GetShippingBranchID(mirevel.ShippingBranchName);
				oLI.ManufacturingBranchID = oDA.GetShippingBranchID(mirevel.ManufacturingBranchName);

				oLI.InstallationCharge = mirevel.InstallationCharge;
				oLI.IsScreen = mirevel.IsScreen;
				oLI.IsDoor = mirevel.IsDoor;
				oLI.IsRemake = mirevel.IsRemake;
				oLI.OriginalOrderNumber = mirevel.OriginalOrderNumber;
				oLI.HasPKCustomSetupCharge = mirevel.HasPKCustomSetupCharge;

				oLI.BOMXML = mirevel.BOMXML;

				// The special order BOM is copied only for custom-process lines.
				if (oLI.SpecialOrderUnit)
				{
					oLI.SpecialOrderBOM = mirevel.SpecialOrderBOM;
				}
				oLI.Canceled = mirevel.Cancelled;
				oLI.CanHaveServiceCharge = mirevel.CanHaveServiceCharge;
				oLI.ServiceCharge = mirevel.ServiceCharge;
			   oLI.IsManagedAccessory = mirevel.IsManagedAccessory;
				oLI.ManagedAccessoryCodeList = mirevel.ManagedAccessoryCodeList;
				oLI.ManagedAccessoryInformationList = new LineItemManagedAccessoryInformationList(mirevel.ManagedAccessoryInformationList);

				//2900, set warranties
				if (mirevel.WarrantiesAssigned != null)
					oLI.Warranties = mirevel.WarrantiesAssigned.Clone();

				//2880, get extra fields
				oLI.ExtraFields[3] = mirevel.LineItemExtraField3;
				oLI.ExtraFields[4] = mirevel.LineItemExtraField4;

				//3012, alert
				oLI.NeedsCustomColor = mirevel.NeedsCustomColor;
				oLI.CustomColorType = mirevel.CustomColorType;

				//Save glass count for stats in the BackgroundPricingWorker
				oLI.ExtraFields[9] = mirevel.GlassCount.ToString();
				// Index 8 holds the window count and index 9 the glass count, both as strings.
				oLI.ExtraFields[8] = mirevel.Windows.Count.ToString();
				#region Pricing and pricing modifiers
				// These totals are declared outside the loop and keep their values between lines;
				// only customerListPrice2 is reset before CalculatePrice updates them by ref.
				customerListPrice2 = 0;
				totalBasePrice = Convert.ToSingle(mirevel.BasePrice);
				dealerPrice = Convert.ToSingle(mirevel.DealerQuotePrice);
				CalculatePrice(ref totalBasePrice, ref customerListPrice2, ref customerListPrice, ref Cost, mirevel);

				// Clones have Custom and Override cleared so they come in as generated values
				// rather than user edits.
				foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv in mirevel.PricingModifiers)
				{
					ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv1 =
						(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible) nv.Clone();
					nv1.Custom = false;
					nv1.Override = false;
					oLI.PricingModifiers.Add(nv1);
				}

				foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv in mirevel.Discounts)
				{
					ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv1 =
						(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible) nv.Clone();
					nv1.Custom = false;
					nv1.Override = false;
					oLI.Discounts.Add(nv1);
				}

				foreach (ZALDETIA.CommonLibrary.NameValue.DiscountCode oDC in mirevel.DiscountCodes)
				{
					ZALDETIA.CommonLibrary.NameValue.DiscountCode oNew = new ZALDETIA.CommonLibrary.NameValue.DiscountCode();
					oNew.ID = oDC.ID;
					oNew.Name = oDC.Name;
					oNew.AutoGenerated = oDC.AutoGenerated;

					foreach (string st in oDC.GetPricingModifiers())
					{
						oNew.AddPricingModifier(st);
					}

					oLI.DiscountCodes.Add(oNew);
				}

				foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv in mirevel.CustomerPricingModifiers)
				{
					ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible nv1 =
						(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible) nv.Clone();
					nv1.Custom = false;
					nv1.Override = false;
					oLI.PricingModifiersCustomer.Add(nv1);
				}
				#endregion
				oLI.Room = mirevel.CommentRoomField;

				if (mirevel.CommentRoomFieldEdited)
				{
					m_lLineRoomEdited.Add(mirevel.ID);
				}
				oLI.LineItemOrder = iOrder;
				iOrder++;
				// Lines that do not request a number get -1. Otherwise the line takes the caller's
				// LineNumber and advances it only when m_iNextMinorLineNumber is 1; any other
				// value gets m_cAssignMeANumber. iOrder advances for every line.
				if (!mirevel.GenerateLineNumber)
				{
					oLI.Number = -1;
				}
				else if (m_iNextMinorLineNumber == 1)
				{
					oLI.Number = LineNumber;
					LineNumber++;
				}
				else
				{
					oLI.Number = m_cAssignMeANumber; // ok, when it's cCount + 0.0002 , we don't have to computer it, it will be done later
				}
				oLI.LineLevel = iLineLevel;
				// LineItemID has to be set before FillLineItemPrice, which uses it to find the
				// matching line in the old master.
				oLI.LineItemID = mirevel.ID;
				oLI.ConfiguratorID = ConfiguratorID;
				oLI.ConfiguratorType = ConfiguratorTypes.Door_Configurator;
				#region Set value on new Line Item and add discount if appropriate
				// manfacturePrice is never assigned in this method, so it is always 0 here and
				// FillLineItemPrice falls back to the list price. The base price goes in as list
				// price and customerListPrice2 goes in as discounted price.
				FillLineItemPrice(oLI, totalBasePrice, customerListPrice2, customerListPrice, oOldLIM, manfacturePrice,
					KeepOverRidePricing, respectLockSetting, dealerPrice, KeepOverriddenCustomerPricing, Cost);

				//Finish Off the Tax items
				oLI.Tax3 = mirevel.Tax3;
				oLI.Tax4 = mirevel.Tax4;
				oLI.ManufacturerFreight = mirevel.ManufacturerFreight;
				if (worker != null && worker.CancellationPending)
					return returnCollection;
				#endregion
				#region Extra Data XML and Warnings
				// Number is -1, LineNumber or m_cAssignMeANumber at this point, so this is true
				// only when one of those is 0.
				bool lineIsPKGeneratedLine = oLI.Number == 0;

				// Only skip Extra Data generation if it's for background ConfigurationPricing (this is the only time we will have AppConfig to determine whether to Skip Extra Data Gen)
				//#3207 Genreate for the Configurator Pricing Background Activity
				if (!forConfiguratorPricing || !AppConfig.SkipExtraDataXMLForBackgroundPricing)
				{
					//2901 Optimized for Large Projects
					string sExtraDataXML = GenerateLineItemExtraData(mirevel, lineIsPKGeneratedLine);
					// Background pricing stores the parsed ExtraData object; otherwise the raw XML
					// string is stored.
					if (forConfiguratorPricing)
						oLI.ExtraDataClass = new ExtraData(sExtraDataXML);
					else
						oLI.ExtraData = sExtraDataXML;
				}

				foreach (AppliedPromotion promotion in mirevel.AppliedPromotions)
				{
					oLI.AppliedPromotions.Add(promotion.Clone());
				}

				returnCollection.Add(oLI);
				#endregion
			}
			return returnCollection;
		}

		private bool GetCustomProcessFlag(MullWindowGroupList oMGL)
		{
			bool bReturn = false;

			//Go through each one and if any one is custom, set the SO flag
			foreach (AMullWindowGroup group in oMGL)
			{
				if (group.CommonDLL.CustomProcess)
				{
					bReturn = true;
					break;
				}
			}

			return bReturn;
		}

		/// <summary>
		/// This is a recursive function for loading the pass-through cloned objects into the CommonDLL MWG object.
		/// </summary>
		private void LoadChildren(AWindowGroup wg, AMullWindowGroup group, clsLineItem oLI, bool forCopy)
		{
			foreach (clsLineItem oLIChild in oLI.LineItems)
			{
				// Only PK-generated children are converted into the original additional lines.
				if (oLIChild.IsPKGenerated)
				{
					group.CommonDLL.AdditionalLinesOriginal.Add(ConvertLIToCommon(oLIChild, forCopy));
				}
				LoadChildren(wg, oLIChild, forCopy);
			}

			// The copy flag is set after the children have been loaded, including when there are
			// none.
			group.CommonDLL.ForCopy = forCopy;
		}
	} //edn - class
} //end - namespace
