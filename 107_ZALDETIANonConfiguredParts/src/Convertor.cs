/*
 * Turns a non-configured catalog part into quote line items, and back again. ConvertNCIToLIM
 * builds a master holding one line item, and ConvertNCIToLI builds a bare line item. Both work out
 * a list price from the unit price and the length, which may be rounded, then let CalculatePrice
 * take off a matching discount. The result goes to a FillLineItemPrice overload, which may keep an
 * earlier dealer override before SetLineItemPrice rounds and stores the price fields.
 * ConvertLIMToNCI reverses the step from the master's first line item. The data access object and
 * minor line number are set once per instance and shared by every conversion.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Windows.Forms;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.NonConfiguredParts.Data;

namespace ZALDETIA.NonConfiguredParts
{
	public class Convertor
	{
		//--- Constants
		private const string OVERRIDDEN_DISCOUNT = "Overridden Discount";
		/// <summary>
		/// Name given to the pricing modifier that records the undiscounted unit price when prices
		/// are added as modifiers; also matched by prefix.
		/// </summary>
		private const string BASE_PRICE = "Base Price";
		//--- End Constants

		//--- Private Variables
		private IDataAccess oDA;
		/// <summary>
		/// Every line item built by this instance gets this same Number, so callers need a new
		/// Convertor for each new minor line.
		/// </summary>
		private int m_iNextMinorLineNumber;
		//--- End privates variables

		public Convertor(IDataAccess DA, int NextMinorLineNumber)
		{
			m_iNextMinorLineNumber = NextMinorLineNumber;
			oDA = DA;
		}//end constructor

		public clsLineItemMaster ConvertNCIToLIM(NonConfigItem oNCI, Guid ConfiguratorID, int BaseNumber, clsNamefValueList alDiscounts, clsLineItemMaster oOldLIM, bool bKeepOverRidePricing, bool bAddPriceAsModifier, ClientInfo oClientInfo)
		{
			// Same as the full overload with copyLI false, so an existing line item's ID is reused
			// when an old master is given.
			return ConvertNCIToLIM(oNCI, ConfiguratorID, BaseNumber, alDiscounts, oOldLIM, bKeepOverRidePricing, bAddPriceAsModifier, oClientInfo, false);
		}//end ConvertNCIToLIM

		/// <summary>
		/// Builds a one-item master for the part. When copyLI is false and oOldLIM has items, the
		/// new item takes the first old item's LineItemID, which lets FillLineItemPrice find the
		/// old item and carry over its overrides; copyLI true always gives a fresh ID and so fresh
		/// pricing.
		/// </summary>
		public clsLineItemMaster ConvertNCIToLIM(NonConfigItem oNCI, Guid ConfiguratorID, int BaseNumber, clsNamefValueList alDiscounts, clsLineItemMaster oOldLIM, bool bKeepOverRidePricing, bool bAddPriceAsModifier, ClientInfo oClientInfo,
			bool copyLI)
		{
			clsLineItem oLI;
			clsLineItemMaster oLIM;
			decimal decListPrice;
			decimal decWholesale;
			float listPrice = 0;
			float dealerPrice = 0;

			oLIM = new clsLineItemMaster(BaseNumber);
			// Stores only the part's ID in XML, which is what ConvertLIMToNCI does not need but
			// other readers of UnitConfiguration can use to find the part.
			oLIM.UnitConfiguration = CreateSerialization(oNCI);
			oLIM.Description = "";
			oLIM.LeadTime = 0;
			oLIM.Quantity = 1;
			oLIM.Price = 0.0;
			oLIM.CallConfiguratorOnQtyChange = false;
			oLIM.SetImage(oNCI.Image);

			if (oNCI.CanHaveLength)
			{
				oLIM.Room = "Length: " + oNCI.Length.ToString() + " " + oNCI.LengthUOM.ToString();
			}
			else
			{
				oLIM.Room = "None Assigned";
			}//end if

			oLI = new clsLineItem();
			if (oNCI.ItemNumber != null && oNCI.ItemNumber.Length > 0) //Always add to item number
				oLI.Description = oNCI.ItemNumber.Trim() + "\r\n" + oNCI.Description;
			else //We must have the description if no item number
				oLI.Description = oNCI.Description;

			// Lead time is looked up by item number even when that number is null or empty.
			oLI.LeadTime = oDA.GetLeadTime(oNCI.ItemNumber);
			oLI.Quantity = 1;
			oLI.ProductCode = oNCI.ItemNumber;
			// The unit of measure rides in the first extra field; ConvertLIMToNCI reads it back
			// from the same slot.
			oLI.ExtraFields[0] = oNCI.UOM;
			oLI.PackingCharge = 0.0;
			oLI.SetImage(oNCI.Image);
			oLI.ReasonCode = oNCI.ReasonCodeID;
			// Tax rates are copied only for taxable parts and only when client info is supplied;
			// otherwise Tax3 and Tax4 keep the line item's defaults.
			if (oNCI.Taxable && oClientInfo != null)
			{
				oLI.Tax3 = (double)oClientInfo.Tax1;
				oLI.Tax4 = (double)oClientInfo.Tax2;
			}
			// Without a length, the list price is just the unit price.
			decListPrice = Convert.ToDecimal(oNCI.Price);

			if (oNCI.CanHaveLength)
			{
				// Length-based parts are priced per length unit. With FeetWhole rounding and a
				// length in inches, the inches are turned into whole feet rounded up, e.g. 30 in
				// gives 30/12 = 2.5, rounded up to 3, and a 10.00 unit price gives 30.00. Other
				// rounding types and other units leave the length as entered.
				float length = oNCI.Length;
				if (oNCI.CanRoundLength)
				{
					switch (oNCI.RoundingType)
					{
						case RoundingTypes.FeetWhole:
							if (oNCI.LengthUOM == UnitOfMeasurement.Inches)
							{
								length = ZALDETIA.CommonLibrary.GeneralMath.Round(((float)oNCI.Length / 12),0,GeneralMath.RoundDirection.Up);
							}//end
							break;
					}//end switch
				}//end if

				decListPrice = Convert.ToDecimal(length * oNCI.Price);
			}//end if

			dealerPrice = 0;
			// Only parts with an item number get discounts; a part without one keeps its full list
			// price as the dealer price.
			if (oNCI.ItemNumber != null && oNCI.ItemNumber.Length > 0)
				CalculatePrice(Convert.ToSingle(decListPrice), ref dealerPrice, alDiscounts, oLI, oNCI.DiscountID);
			else //No item number, so pass in the listprice
				dealerPrice = Convert.ToSingle(decListPrice);

			oLI.LineItemOrder = 1;
			oLI.Number = m_iNextMinorLineNumber;
			// The room text shows the entered length and unit, not the rounded value used for
			// pricing.
			if (oNCI.CanHaveLength == true)
			{
				oLI.Room = "Length: " + oNCI.Length.ToString() + " " + oNCI.LengthUOM.ToString();
			}
			else
			{
				oLI.Room = "None Assigned";
			}//end if

			// The LineItemID must be set here, before FillLineItemPrice runs, because that method
			// matches old items by this ID.
			if (copyLI == false)
			{
				if (oOldLIM != null)
				{
					if (oOldLIM.LineItems.Count > 0)
					{
						oLI.LineItemID = ((clsLineItem)oOldLIM.LineItems[0]).LineItemID;
					}
					else
					{
						oLI.LineItemID = Guid.NewGuid();
					}//end if
				}
				else
				{
					oLI.LineItemID = Guid.NewGuid();
				}//end if
			}
			else
			{
				oLI.LineItemID = Guid.NewGuid();
			}//end if

			oLI.ConfiguratorID = ConfiguratorID;
			// The product code is trimmed here but not in the earlier item-number checks, so a
			// code of only spaces still gets the description prefix and discounting yet is typed
			// as a user-entered part.
			if (oLI.ProductCode != null && oLI.ProductCode.Trim().Length > 0)
			{
				oLI.ConfiguratorType = ConfiguratorTypes.NonConfigPart;
			}
			else
			{
				oLI.ConfiguratorType = ConfiguratorTypes.UserEnteredPart;
			}//end if

			// decWholesale ends up holding only the undiscounted list price, so the master's Price
			// below is the list price rather than the dealer price.
			decWholesale = 0;
			listPrice = Convert.ToSingle(decListPrice);
			FillLineItemPrice(oLI, listPrice, dealerPrice, oOldLIM, bKeepOverRidePricing, bAddPriceAsModifier);
			decWholesale += Convert.ToDecimal(listPrice);

			oLIM.QuantityCanHaveDecimal = oNCI.QuantityCanHaveDecimal;
			oLI.QuantityCanHaveDecimal = oNCI.QuantityCanHaveDecimal;

			// The entered length becomes the line item quantity; ConvertLIMToNCI treats any
			// positive quantity as a length.
			if (oNCI.CanHaveLength)
			{
				oLI.LineItemQuantity = oNCI.Length;
			}//end if

			oLIM.AddLineItem(oLI);
			oLIM.Price = Convert.ToDouble(decWholesale);

			// The internal-user flag is inherited from the old master's first line item, so
			// editing a part keeps that marker.
			if (oLIM != null && oOldLIM != null && oOldLIM.LineItems.Count > 0 && ((clsLineItem)oOldLIM.LineItems[0]).CreatedByInternalUser)
			{
				oLIM.CreatedByInternalUser = true;
			}//end if

			return oLIM;
		}//end ConvertNCIToLIM

		/// <summary>
		/// Builds a standalone line item with the same pricing steps as ConvertNCIToLIM.
		/// Differences: discounts are applied whether or not there is an item number, the ID is
		/// always new, and the type is always NonConfigPart. The old item is passed straight to the
		/// line-item overload of FillLineItemPrice, with no ID matching.
		/// </summary>
		public clsLineItem ConvertNCIToLI(NonConfigItem oNCI, Guid ConfiguratorID, int BaseNumber, clsNamefValueList alDiscounts, clsLineItem oOldLI, bool bKeepOverRidePricing, bool bAddPriceAsModifier, ClientInfo oClientInfo)
		{
			clsLineItem oLI;
			decimal decListPrice;
			decimal decWholesale;
			float listPrice = 0;
			float dealerPrice = 0;

			oLI = new clsLineItem();
			if (oNCI.ItemNumber != null && oNCI.ItemNumber.Length > 0) //Always add to item number
				oLI.Description = oNCI.ItemNumber.Trim() + "\r\n" + oNCI.Description;
			else //We must have the description if no item number
				oLI.Description = oNCI.Description;
			oLI.LeadTime = oDA.GetLeadTime(oNCI.ItemNumber);
			oLI.Quantity = 1;
			oLI.ProductCode = oNCI.ItemNumber;
			oLI.ExtraFields[0] = oNCI.UOM;
			oLI.PackingCharge = 0.0;
			oLI.SetImage(oNCI.Image);

			if (oNCI.Taxable && oClientInfo != null)
			{
				oLI.Tax3 = (double)oClientInfo.Tax1;
				oLI.Tax4 = (double)oClientInfo.Tax2;
			}

			decListPrice = Convert.ToDecimal(oNCI.Price);

			if (oNCI.CanHaveLength)
			{
				float length = oNCI.Length;
				if (oNCI.CanRoundLength)
				{
					switch (oNCI.RoundingType)
					{
						case RoundingTypes.FeetWhole:
							if (oNCI.LengthUOM == UnitOfMeasurement.Inches)
							{
								length = ZALDETIA.CommonLibrary.GeneralMath.Round(((float)oNCI.Length / 12), 0, GeneralMath.RoundDirection.Up);
							}//end
							break;
					}//end switch
				}//end if

				decListPrice = Convert.ToDecimal(length * oNCI.Price);
			}//end if

			
			// CalculatePrice always assigns the discounted price through its ref argument, so this
			// starting value is replaced.
			dealerPrice = Convert.ToSingle(decListPrice);

			CalculatePrice(Convert.ToSingle(decListPrice), ref dealerPrice, alDiscounts, oLI, oNCI.DiscountID);

			decWholesale = 0;
			listPrice = Convert.ToSingle(decListPrice);
			FillLineItemPrice(oLI, listPrice, dealerPrice, oOldLI, bKeepOverRidePricing, bAddPriceAsModifier);
			decWholesale += Convert.ToDecimal(listPrice);

			oLI.LineItemOrder = 1;
			oLI.Number = m_iNextMinorLineNumber;
			if (oNCI.CanHaveLength == true)
			{
				oLI.Room = "Length: " + oNCI.Length.ToString() + " " + oNCI.LengthUOM.ToString();
			}
			else
			{
				oLI.Room = "None Assigned";
			}//end if 

			oLI.LineItemID = Guid.NewGuid();
			oLI.ConfiguratorID = ConfiguratorID;
			oLI.ConfiguratorType = ConfiguratorTypes.NonConfigPart;
			oLI.QuantityCanHaveDecimal = oNCI.QuantityCanHaveDecimal;

			if (oNCI.CanHaveLength)
			{
				oLI.LineItemQuantity = oNCI.Length;
			}//end if

			oLI.ReasonCode = oNCI.ReasonCodeID;

			return oLI;
		}//end ConvertNCIToLI

		/// <summary>
		/// Writes a nonconfigpart element with Version 1 and a child id element whose Value
		/// attribute is the part's ID. XmlSettingHelper supplies the writer settings, and closing
		/// the writer before reading the builder makes sure all output is flushed into it.
		/// </summary>
		private string CreateSerialization(NonConfigItem oNCI)
		{
			StringBuilder oSB;
			XmlWriter xmlWriter;

			oSB = new StringBuilder();
			xmlWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
			xmlWriter.WriteStartElement("nonconfigpart");
			xmlWriter.WriteAttributeString("Version", "1");
			xmlWriter.WriteStartElement("id");
			xmlWriter.WriteAttributeString("Value", oNCI.ID.ToString());
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();
			xmlWriter.Flush();
			xmlWriter.Close();

			return oSB.ToString();
		}//end create serialization

		/// <summary>
		/// Rebuilds an editable part from the master's first line item, so the master must hold at
		/// least one item. The oDA parameter hides the instance field, so the lookup uses the
		/// object passed in here. Catalog-only settings such as rounding, discount ID, length
		/// limits and ID are filled only when the lookup finds an item with a non-blank item
		/// number.
		/// </summary>
		public NonConfigItem ConvertLIMToNCI(clsLineItemMaster oLIM, IDataAccess oDA, bool bAddPriceAsModifier, bool ResetPriceToDBPrice)
		{
			NonConfigItem oNCI = new NonConfigItem();
			clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];

			NonConfigItem item = null;
			if(oLI.ProductCode != null && oLI.ProductCode.Trim().Length > 0)
			{
				item = oDA.GetItem(oLI.ProductCode);
			}//end if

			// Strips the item-number line added during conversion, e.g. "ABC\r\nWidget" becomes
			// "Widget". Both "\n" and "\r\n" endings are removed.
			string strCleanDescription = oLI.Description;
			if (oLI.ProductCode != null)
			{
				strCleanDescription = strCleanDescription.Replace(oLI.ProductCode.Trim() + "\n", "");
				strCleanDescription = strCleanDescription.Replace(oLI.ProductCode.Trim() + "\r\n", "");
			}//end if
			oNCI.Description = strCleanDescription.Trim();

			// The image from the line item is kept unless a catalog item is found, in which case
			// the catalog image replaces it below.
			oNCI.Price = GetBasePrice(oLI, bAddPriceAsModifier, item, ResetPriceToDBPrice);

			oNCI.ItemNumber = oLI.ProductCode;
			oNCI.Image = oLI.GetImage();
			oNCI.ReasonCodeID = oLI.ReasonCode;

			if(oLI.ExtraFields[0] != null)
			{
				oNCI.UOM = (string)oLI.ExtraFields[0];
			}//end if

			if(oLI.LineItemQuantity > 0)
			{
				oNCI.Length = oLI.LineItemQuantity;
				oNCI.CanHaveLength = true;
			}//end if

			if (item != null && item.ItemNumber != null && item.ItemNumber.Trim().Length > 0)
			{
				oNCI.RoundingType = item.RoundingType;
				oNCI.CanRoundLength = item.CanRoundLength;
				oNCI.DiscountID = item.DiscountID;
				oNCI.Image = item.Image;
				oNCI.LengthUOM = item.LengthUOM;
				oNCI.MaxLength = item.MaxLength;
				oNCI.MinLength = item.MinLength;
				oNCI.ID = item.ID;
			}//end if

			return oNCI;
		}//end ConvertLIMToNCI

		/// <summary>
		/// Picks the unit price to edit from. The catalog price is used only when a catalog item
		/// exists and a reset is asked for; otherwise the stored list price is used. In modifier
		/// mode without reset, a Base Price modifier wins. Its original value is taken if it was
		/// overridden and that value is non-empty; otherwise its current value is used.
		/// </summary>
		private float GetBasePrice(clsLineItem oLI, bool bAddPriceAsModifier, NonConfigItem item, bool ResetPriceToDBPrice)
		{
			double dPrice = 0;

			if (item != null && ResetPriceToDBPrice == true)
			{
				dPrice = item.Price;
			}
			else
			{
				dPrice = oLI.ListPrice;
			}//end if

			if (bAddPriceAsModifier && ResetPriceToDBPrice == false)
			{
				clsNameValueVisible oNVP = FindBasePrice(oLI.PricingModifiers);

				if (oNVP != null)
				{
					if (oNVP.Override && oNVP.OriginalValue != null && oNVP.OriginalValue.Length > 0)
					{
						dPrice = oNVP.OriginalValueD;
					}
					else
					{
						dPrice = oNVP.ValueD;
					}//end if
				}//end if 
			}//end if

			return Convert.ToSingle(dPrice);
		}//end function GetBasePrice

		/// <summary>
		/// Discount values are fractions of the list price, e.g. a list of 100 and a value of 0.2
		/// give a 20 discount and a dealer price of 80. With a DiscountID, only the first list
		/// entry with that ID applies, under its own name. Without one, every entry named
		/// "NonConfigured Part Discount" (in any letter case) applies and is summed, each labelled
		/// "Discount". With no match, the dealer price equals the list price.
		/// </summary>
		private void CalculatePrice(float listPrice, ref float discountedPrice, clsNamefValueList alDiscounts, clsLineItem oLI, Guid DiscountID)
		{
			float discountAmt = 0;
			float totalDiscount = 0;

			if(DiscountID != Guid.Empty)
			{
				foreach(clsNamefValue item in alDiscounts)
				{
					if(item.ID == DiscountID)
					{
						discountAmt = (listPrice * item.Value);
						totalDiscount += discountAmt;
						clsNameValueVisible oDisc = new clsNameValueVisible(item.Name, discountAmt.ToString(), true, false, false, discountAmt.ToString());
						oLI.Discounts.Add(oDisc);
						break;
					}//end inner if
				}//end loop
			}
			else//need to add the discount to all non configured non discounted parts
			{
				foreach(clsNamefValue item in alDiscounts)
				{
					if(item.Name.ToUpper() == "NonConfigured Part Discount".ToUpper())
					{
						discountAmt = (listPrice * item.Value);
						totalDiscount += discountAmt;
						clsNameValueVisible oDisc = new clsNameValueVisible("Discount", discountAmt.ToString(), true, false, false, discountAmt.ToString());
						oLI.Discounts.Add(oDisc);
					}//end if
				}//end loop
			}//end if

			discountedPrice = listPrice - totalDiscount;
		}//end CalculatePrice

		/// <summary>
		/// Looks for the old item with the same LineItemID. If it had a dealer override and
		/// overrides are kept, its dealer price stays while the list price is refreshed. Otherwise
		/// the new discounted price is used. When no old master, no items, or no match exists,
		/// fresh prices are set.
		/// </summary>
		private void FillLineItemPrice(clsLineItem oLI, float listPrice, float discountedPrice, clsLineItemMaster oOldLIM, bool bKeepOverRidePricing, bool bAddPriceAsModifier)
		{
			float newListPrice = 0;
			float newWholesalePrice = 0;
			bool bItemExist = false;

			if (oOldLIM != null && oOldLIM.LineItems.Count > 0)
			{
				for (int i = 0; i < oOldLIM.LineItems.Count; i++)
				{
					clsLineItem oldLI = (clsLineItem)oOldLIM.LineItems[i];
					if (oldLI.LineItemID == oLI.LineItemID)
					{
						bItemExist = true;
						if (oldLI.OverrideDealerPrice && bKeepOverRidePricing)
						{
							newListPrice = listPrice;
							newWholesalePrice = Convert.ToSingle(oldLI.DealerPrice);
							oLI.OverrideDealerPrice = oldLI.OverrideDealerPrice;
							SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
						}
						else
						{
							newListPrice = listPrice;
							newWholesalePrice = discountedPrice;
							SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
						}

						// An overridden discount is rescaled to the new list price by keeping its
						// percentage. Old list 200 with a 50 override is 25%; a new list of 240
						// gives a dealer price of 0.75 × 240 = 180 and a stored discount of 60.
						// This runs only when overrides are not kept and prices are added as
						// modifiers.
						if (bKeepOverRidePricing == false && oldLI.OverrideDealerDiscount && oldLI.Discounts != null && oldLI.Discounts.Count > 0 && bAddPriceAsModifier)
						{
							clsNameValueVisible oNameValue = FindOverriddenDiscount(oldLI.Discounts);
							if (oNameValue != null)
							{
								float overriddenDiscount = float.Parse(oNameValue.Value) / (float)oldLI.ListPrice * 100;
								float newOverridenDiscount = ((1 - overriddenDiscount / 100) * (float)listPrice);
								double discountValue = listPrice - newOverridenDiscount;
								discountValue = (double)Math.Round((decimal)discountValue, 2);

								// The found entry is changed in place in the old item's Discounts
								// list, so the second lookup returns the same updated entry, which
								// is then shared by the new item.
								oNameValue.Value = discountValue.ToString();

								newWholesalePrice = newOverridenDiscount;
								oLI.OverrideDealerDiscount = oldLI.OverrideDealerDiscount;

								oNameValue = FindOverriddenDiscount(oldLI.Discounts);
								if (oNameValue != null)
								{
									oLI.Discounts.Add(oNameValue);
								}//end if
								// Calling SetLineItemPrice again replaces the prices stored a
								// moment earlier with the rescaled dealer price; the Base Price
								// modifier is not added twice because SetLineItemPrice checks for
								// it first.
								SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
							}//end if
						}//end if
						break;
					}//end if
				}//end loop
				if (!bItemExist)
				{
					newListPrice = listPrice;
					newWholesalePrice = discountedPrice;
					SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
					return;
				}//end if
			}
			else
			{
				newListPrice = listPrice;
				newWholesalePrice = discountedPrice;
				SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
			}//end if
		}//end FillLineItemPrice

		/// <summary>
		/// Single-item version used by ConvertNCIToLI: the old item is trusted as the match without
		/// comparing IDs, and overridden discounts are not carried over.
		/// </summary>
		private void FillLineItemPrice(clsLineItem oLI, float listPrice, float discountedPrice, clsLineItem oOldLI, bool bKeepOverRidePricing, bool bAddPriceAsModifier)
		{
			float newListPrice = 0;
			float newWholesalePrice = 0;

			if (oOldLI != null && oOldLI.OverrideDealerPrice && bKeepOverRidePricing)
			{
				newListPrice = listPrice;
				newWholesalePrice = Convert.ToSingle(oOldLI.DealerPrice);
				oLI.OverrideDealerPrice = oOldLI.OverrideDealerPrice;
				SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
			}
			else
			{
				newListPrice = listPrice;
				newWholesalePrice = discountedPrice;
				SetLineItemPrice(oLI, listPrice, newListPrice, newWholesalePrice, bAddPriceAsModifier, listPrice, newListPrice, discountedPrice);
			}
		}//end FillLineItemPrice

		/// <summary>
		/// Returns the first discount whose name starts with the overridden-discount prefix, or
		/// null if there is none or the list is empty.
		/// </summary>
		private clsNameValueVisible FindOverriddenDiscount(clsNameValueVisibleList discounts)
		{
			clsNameValueVisible oFound = null;
			for (int i = 0; i < discounts.Count; i++)
			{
				clsNameValueVisible oNVV = (clsNameValueVisible)discounts[i];
				if (oNVV.Name.StartsWith(OVERRIDDEN_DISCOUNT))
				{
					oFound = oNVV;
					break;
				}//end if
			}//end for

			return oFound;
		}//end function FindOverriddenDiscount

		/// <summary>
		/// Returns the first pricing modifier whose name starts with "Base Price", or null; both
		/// GetBasePrice and SetLineItemPrice depend on this prefix match.
		/// </summary>
		private clsNameValueVisible FindBasePrice(clsNameValueVisibleList pricingModifiers)
		{
			clsNameValueVisible oFound = null;

			for (int i = 0; i < pricingModifiers.Count; i++)
			{
				clsNameValueVisible oNVV = (clsNameValueVisible)pricingModifiers[i];
				if (oNVV.Name.StartsWith(BASE_PRICE))
				{
					oFound = oNVV;
					break;
				}
			}//end for

			return oFound;
		}//end function FindBasePrice

		/// <summary>
		/// In modifier mode a Base Price modifier holding the list price is added once and never
		/// updated if it already exists. Every price is rounded to the nearest 0.01 and then to 2
		/// decimals, so 12.345 becomes 12.35 or 12.34 depending on float representation. Customer
		/// prices always copy the dealer price, and extended prices multiply the unit price by the
		/// item's Quantity, which the converters set to 1.
		/// </summary>
		private void SetLineItemPrice(clsLineItem oLI, float listPrice, float mfrPrice, float dlrPrice, bool bAddPriceAsModifier, float OrigListPrice, float OrigMfrPrice, float OrigDlrPrice)
		{
			if (bAddPriceAsModifier)
			{
				if (FindBasePrice(oLI.PricingModifiers) == null)
				{
					clsNameValueVisible oBasePrice = new clsNameValueVisible();
					oBasePrice.Name = BASE_PRICE;
					oBasePrice.Value = listPrice.ToString();
					oBasePrice.OriginalValue = listPrice.ToString();

                    oLI.PricingModifiers.Add(oBasePrice);
				}//end if
			}//end if

			oLI.ListPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(listPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.ManufacturerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(mfrPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.DealerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dlrPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.CustomerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dlrPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.OriginalDealerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(OrigDlrPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.OriginalListPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(OrigListPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.OriginalManufacturerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(OrigMfrPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.ManufacturerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(mfrPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.DealerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dlrPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.CustomerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dlrPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
		}//end SetLineItemPrice

		/// <summary>
		/// Copies every stored price from the old item unchanged, without rounding again, and
		/// returns its list and dealer prices through the ref arguments.
		/// </summary>
		private void UseOldPrice(clsLineItem oLI, clsLineItem oOldLI, ref float listPrice, ref float dealerPrice)
		{
			oLI.ListPrice = oOldLI.ListPrice;
			oLI.DealerPrice = oOldLI.DealerPrice;
			oLI.ManufacturerPrice = oOldLI.ManufacturerPrice;
			oLI.CustomerPrice = oOldLI.CustomerPrice;
			oLI.CustomerExtendedPrice = oOldLI.CustomerExtendedPrice;
			oLI.ManufacturerExtendedPrice = oOldLI.ManufacturerExtendedPrice;
			oLI.DealerExtendedPrice = oOldLI.DealerExtendedPrice;

			listPrice = Convert.ToSingle(oOldLI.ListPrice);
			dealerPrice = Convert.ToSingle(oOldLI.DealerPrice);
		}//end UseOldPrice

		/// <summary>
		/// Sets fresh rounded prices in which manufacturer, dealer and customer all equal the given
		/// dealer price; unlike SetLineItemPrice it leaves the original prices and modifiers
		/// untouched.
		/// </summary>
		private void UseNewPrice(clsLineItem oLI, float listPrice, float dealerPrice)
		{
			oLI.ListPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(listPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.ManufacturerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.DealerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.CustomerPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.ManufacturerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.DealerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
			oLI.CustomerExtendedPrice = Math.Round(ZALDETIA.CommonLibrary.GeneralMath.RoundDouble(dealerPrice * oLI.Quantity, 0.01, GeneralMath.RoundDirection.Nearest), 2);
		}//end UseNewPrice
	}//end class
}//end namespace
