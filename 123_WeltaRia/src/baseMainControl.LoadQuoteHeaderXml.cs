using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.ProgrammingPoints;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.BaseQuoteHeaderCustomControl;

namespace WeltaRia
{
    public partial class baseMainControl : UserControl
    {
		/// <summary>
		/// Rebuilds the shipping-method list with a blank entry first (Guid.Empty), so index 0
		/// always means no method. The earlier selection is restored by name, not ID. Passing null
		/// for oShippingMethods reloads the methods from the data layer for gClientShipID.
		/// </summary>
		private void LoadShippingMethods(bool ShippingChanged, ShippingMethodList oShippingMethods, Guid? DefaultShippingMethodForShippingAddress)
		{
            BaseQuoteHeaderFieldWriteable oWrit;
			ShippingMethods oMethod = null;
			if (comShippingMethod.SelectedItem != null)
			{
				oMethod = (ShippingMethods)comShippingMethod.SelectedItem;
			}
			comShippingMethod.BeginUpdate();
			comShippingMethod.Items.Clear();
            ShippingMethods BlankMethod = new ShippingMethods();
            BlankMethod.ID = Guid.Empty;
            BlankMethod.Name = "";
            BlankMethod.UseCalender = false;
            comShippingMethod.Items.Add(BlankMethod);

			if (oShippingMethods == null)
			{
				oShippingMethods = appObject.DataAccess.GetShippingMethods(gClientShipID, !clsUserObject.Manufacturer);
			}
			foreach (ShippingMethod tmpMethod in oShippingMethods)
			{
				ShippingMethods value = new ShippingMethods();
				value.ID = tmpMethod.ShippingMethodID;
				value.Name = tmpMethod.Name;
				value.UseCalender = tmpMethod.UseCalender;
				if (tmpMethod.ShippingAddressDefaultFOB != null)
				{
					value.fob = (FOB)tmpMethod.ShippingAddressDefaultFOB;
				}
				else
				{
					value.fob = tmpMethod.DefaultFOB;
				}
				comShippingMethod.Items.Add(value);
			}

			// A method with the same name in the new list keeps the user's choice. A change of ID
			// is pushed to oQuote and raises BrireLorpingMethodChanged only when a zone is
			// already set.
			if (oMethod != null)
			{
				foreach (ShippingMethods s in comShippingMethod.Items)
				{
					if (s.Name == oMethod.Name)
					{
						if (!SetBlankAnswer(this.comShippingMethod))
						{
							comShippingMethod.SelectedItem = s;
						}

						if ((s.ID != Guid.Empty) && (s.ID != oQuote.ShippingMethodID))
						{
							oQuote.ShippingMethodID = s.ID;
							if ((oQuote.ShippingZoneID != Guid.Empty) && (this.m_oProgrammingPoints != null))
							{
								BrireLorpingZoneOrMethodChanged oAfterChanged = new BrireLorpingZoneOrMethodChanged(this.oQuote.ShippingZoneID, this.oQuote.ShippingMethodID, this.oQuote, this.appObject, this.RefreshSetupCharges, s.Name);
								this.m_oProgrammingPoints.BrireLorpingMethodChanged(oAfterChanged);
							}
						}
						break;
					}
				}
			}
			// The default method is applied when the shipping address changed, when nothing was
			// chosen before, or when the old choice is gone. An explicit
			// DefaultShippingMethodForShippingAddress takes priority over the client default.
			if (ShippingChanged || oMethod == null || comShippingMethod.SelectedItem == null)
			{
				Guid newDefaultShippingMethodID = (DefaultShippingMethodForShippingAddress == null) ? appObject.DataAccess.GetDefaultShippingMethod(gClientShipID) : ((Guid)DefaultShippingMethodForShippingAddress);
				foreach (ShippingMethods s in comShippingMethod.Items)
				{
					if ((s.ID == newDefaultShippingMethodID) && (s.ID != Guid.Empty))
					{
						// The default is only shown in the combo when the field is configured and
						// not DefaultUnanswered. oQuote is updated with the default either way.
						ConfigValues.TryGetValue(ControlNameToKey(comShippingMethod.Name), out oWrit);
						if (oWrit != null && !oWrit.DefaultUnanswered)
						{
							comShippingMethod.SelectedItem = s;
						}
						if ((s.ID != Guid.Empty) && (s.ID != oQuote.ShippingMethodID))
						{
							oQuote.ShippingMethodID = s.ID;
							if ((oQuote.ShippingZoneID != Guid.Empty) && (this.m_oProgrammingPoints != null))
							{
								BrireLorpingZoneOrMethodChanged oAfterChanged = new BrireLorpingZoneOrMethodChanged(this.oQuote.ShippingZoneID, this.oQuote.ShippingMethodID, this.oQuote, this.appObject, this.RefreshSetupCharges, s.Name);
								this.m_oProgrammingPoints.BrireLorpingMethodChanged(oAfterChanged);
							}
						}
						break;
					}
				}
			}
			// When nothing matched and the field may be answered, index 0 is chosen, which is the
			// blank method.
			if ((!SetBlankAnswer(this.comShippingMethod)) && (comShippingMethod.Items.Count > 0) && (comShippingMethod.SelectedItem == null))
			{
				comShippingMethod.SelectedIndex = 0;
			}
			if (this.comShippingMethod.SelectedItem != null)
			{
				ShippingMethods s = (ShippingMethods)this.comShippingMethod.SelectedItem;
				if (s.UseCalender)
				{
					LoadShippingDatesIntoCalender();
				}
				else
				{
					ClearShippingDates();
				}
				// FOB follows the selected method. Each item carries the address-level FOB when
				// one exists, otherwise the method's own default.
				if (!SetBlankAnswer(this.comboFOB))
				{
					this.comboFOB.SelectedItem = s.fob;
				}
			}
			comShippingMethod.EndUpdate();
			AfterFieldValueChange(comShippingMethod);
		}

		/// <summary>
		/// The order of the items here sets their indices in the combo.
		/// </summary>
		private void LoadPricingTypes()
		{
			comboPricingType.BeginUpdate();
			comboPricingType.Items.Clear();
			comboPricingType.Items.Add(MarkupTypes.Markup);
			comboPricingType.Items.Add(MarkupTypes.PriceMatrix);
			comboPricingType.EndUpdate();
		}

		/// <summary>
		/// The date overload has no new-quote check. A DefaultUnanswered field always clears to
		/// DateTime.MinValue.
		/// </summary>
		private bool SetBlankAnswer(DorroTo.ZALDETIACalendarControl.DatePicker ctrl)
		{
            BaseQuoteHeaderFieldWriteable oWrit = null;
            ConfigValues.TryGetValue(ControlNameToKey(ctrl.Name), out oWrit);
            if (oWrit != null && oWrit.DefaultUnanswered)
            {
                ctrl.Value = DateTime.MinValue;
                return true;

            }
			return false;
		}

		/// <summary>
		/// Blanks the combo and returns true only for an existing quote whose field is configured
		/// as DefaultUnanswered. New quotes always return false, so callers fall through to their
		/// normal default. The first key found among the control's keys decides.
		/// </summary>
		private bool SetBlankAnswer(ComboBox ctrl)
		{
           if (this.oQuote != null && !this.oQuote.IsNewQuote)
           {
				BaseQuoteHeaderFieldWriteable oWrit = null;

				foreach (var key in this.ControlNameToKeys(ctrl.Name))
				{
					if (ConfigValues.TryGetValue(key, out oWrit))
					{
						break;
					}
				}

                if (oWrit != null && oWrit.DefaultUnanswered)
                {
                    ctrl.SelectedIndex = -1;
                    return true;
                }
            }
            return false;
           
		}

		/// <summary>
		/// Restores the header from the first element child of QuoteHeaderDataNode. Each section
		/// runs only when its node is present, so a missing node leaves the control as it was.
		/// bLoading is held true for the whole load and put back to its earlier value at the end,
		/// so a nested call leaves it as the caller had it.
		/// </summary>
		private void LoadQuoteHeaderXML(XmlNode QuoteHeaderDataNode,bool forCopy)
		{
			XmlNode parentNode = null;
			IFormatProvider provider;
			bool orig_bLoading;
			bool found;
			XmlNode subNode;
			IFormatProvider cInfo;
			int i;
			string key;

			foreach (XmlNode subNode1 in QuoteHeaderDataNode.ChildNodes)
			{
				if (subNode1.NodeType == XmlNodeType.Element)
				{
					parentNode = subNode1;
					break;
				}
			}
			
			orig_bLoading = bLoading;
			bLoading = true;
			found = false;
			cInfo = CultureInfo.InvariantCulture;
			if (parentNode.Attributes != null && parentNode.Attributes.Count > 0)
			{
				XmlNode childNode = parentNode.Attributes.GetNamedItem("CultureInfo");
				if (childNode != null) { cInfo = new CultureInfo(childNode.Value, true); }
			}
			provider = new CultureInfo(CultureInfo.CreateSpecificCulture("en-US").Name, true);// us format culture used to localize any us date sent to language used
			IFormatProvider Canculture = new System.Globalization.CultureInfo(System.Globalization.CultureInfo.CreateSpecificCulture("en-CA").Name, true);  // Canada culture used to localize any Canadian date sent to language used
			subNode = parentNode.SelectSingleNode("shippingmethod");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Name")
					{
						found=false;
						foreach (ShippingMethods oMethod in comShippingMethod.Items)
						{
							if (oMethod.Name == childNode.Value)
							{
								//#2931
								//SetBlankAnswer should fire during new quote only otherwise we break Recall Recent Order
								//and the DefaultUnanswered setting causes shipping method to blank out during RecentOrder
								BaseQuoteHeaderFieldWriteable oWrit = null;
								ConfigValues.TryGetValue(ControlNameToKey(comShippingMethod.Name), out oWrit);
								if (!this.oQuote.IsNewQuote || oWrit == null || !oWrit.DefaultUnanswered)
									comShippingMethod.SelectedItem = oMethod;
								// The programming point fires only when the method ID really
								// changes and a zone is already set. Re-selecting the same method
								// raises no event and does not refresh setup charges.
								if ((oMethod.ID != Guid.Empty) && (oMethod.ID != oQuote.ShippingMethodID))
								{
									oQuote.ShippingMethodID = oMethod.ID;
									if ((oQuote.ShippingZoneID != Guid.Empty) && (this.m_oProgrammingPoints != null))
									{
										BrireLorpingZoneOrMethodChanged oAfterChanged = new BrireLorpingZoneOrMethodChanged(this.oQuote.ShippingZoneID, this.oQuote.ShippingMethodID, this.oQuote, this.appObject, this.RefreshSetupCharges, oMethod.Name);
										this.m_oProgrammingPoints.BrireLorpingMethodChanged(oAfterChanged);
									}
								}
								AfterFieldValueChange(this.comShippingMethod);
								if (oMethod.UseCalender)
								{
									LoadShippingDatesIntoCalender();
								}
								else
								{
									ClearShippingDates();
								}
								found = true;
								break;
							}
						}
						if (!found)
						{
							if (comShippingMethod.Items.Count > 0)
							{
								if (!SetBlankAnswer(this.comShippingMethod))
								{
									comShippingMethod.SelectedIndex = 0;
								}
								// Index 0 is the blank method, which has UseCalender false, so an
								// unknown name normally clears the date restrictions. After
								// SetBlankAnswer, SelectedItem is null.
								if (comShippingMethod.SelectedItem != null && ((ShippingMethods)comShippingMethod.SelectedItem).UseCalender)
								{
									LoadShippingDatesIntoCalender();
								}
								else
								{
									ClearShippingDates();
								}
							}
						}
					}
				}
			}
			subNode = parentNode.SelectSingleNode("ponumber");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						this.txtPurchaseOrder.Text = childNode.Value;
						m_sPrevPO = childNode.Value;
					}
				}
			}
			subNode = parentNode.SelectSingleNode("tax1");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value" && childNode.Value.Length > 0)
					{
						tax1 = Convert.ToDouble(childNode.Value, cInfo);
					}
				}
			}
			subNode = parentNode.SelectSingleNode("tax2");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value" && childNode.Value.Length > 0)
					{
						tax2 = Convert.ToDouble(childNode.Value, cInfo);
					}
				}
			}
			subNode = parentNode.SelectSingleNode("tax3");
			if (subNode != null)
			{
				if (this.oQuote != null)
				{
					XmlNode childNode = subNode.Attributes.GetNamedItem("Value");
					this.oQuote.Tax3 = Convert.ToDouble(childNode.Value, cInfo);
				}
			}
			subNode = parentNode.SelectSingleNode("tax4");
			if (subNode != null)
			{
				if (this.oQuote != null)
				{
					XmlNode childNode = subNode.Attributes.GetNamedItem("Value");
					this.oQuote.Tax4 = Convert.ToDouble(childNode.Value, cInfo);
				}
			}
			subNode = parentNode.SelectSingleNode("dateneeded");
			if (subNode != null)
			{
				// On a copy or alternate, the requested date is kept only when the configuration
				// does not ask to reset it. Quotes made from a template never take the saved date.
				if (!forCopy || !appConfig.ResetDateRequestedOnCopyOrAlternate)
				{
					if (!oQuote.WasCreatedFromTemplate)
					{
						foreach (XmlNode childNode in subNode.Attributes)
						{
							if (childNode.Name == "Value")
							{
								//Paradigm places dates into XML in the language set by CultureInfo or if not the US format-culture
								try
								{
									dtNeededBy.Value = DateTime.Parse(childNode.Value, cInfo);
									m_dtOldEffectiveDate = dtNeededBy.Value;
								}
								catch
								{
									try //In case they altered datenedded then tries to save the quote
									{
										dtNeededBy.Value = DateTime.Parse(childNode.Value, provider);
										m_dtOldEffectiveDate = dtNeededBy.Value;
									}
									catch
									{
										try
										{
											dtNeededBy.Value = DateTime.Parse(childNode.Value, Canculture);
											m_dtOldEffectiveDate = dtNeededBy.Value;
										}
										catch
										{
										}
									}
								}
							}
						}
					}
				}
			}
			subNode = parentNode.SelectSingleNode("shippingzone");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						foreach (ShippingZone zone in comboShippingZone.Items)
						{
							if (zone.Name == childNode.Value)
							{
								comboShippingZone.SelectedItem = zone;
								if (zone.ShippingZoneID != oQuote.ShippingZoneID)
								{
									oQuote.ShippingZoneID = zone.ShippingZoneID;
									if ((oQuote.ShippingMethodID != Guid.Empty) && (this.m_oProgrammingPoints != null))
									{
										BrireLorpingZoneOrMethodChanged oAfterChanged = new BrireLorpingZoneOrMethodChanged(this.oQuote.ShippingZoneID, this.oQuote.ShippingMethodID, this.oQuote, this.appObject, this.RefreshSetupCharges, string.Empty);
										this.m_oProgrammingPoints.BrireLorpingZoneChanged(oAfterChanged);
									}
								}
								AfterFieldValueChange(this.comboShippingZone);
								break;
							}
						}
					}
				}
			}

			string soldTo = string.Empty;
			SalesRep oSalesRep = null;
			subNode = parentNode.SelectSingleNode("salesperson");
			string salesRepToCompare = "";
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						soldTo = childNode.Value;
						if (IsValidGuid(childNode.Value))
						{
							oSalesRep = SelectSalesRepID(new Guid(childNode.Value));
						}
						else
						{
							oSalesRep = SelectSalesRep(childNode.Value);
							salesRepToCompare = childNode.Value;
						}
					}
				}

                // A name in "salesperson" that finds no rep, or finds a rep under a different
                // name, falls back to the GUID in "salespersonID". When the "salesperson" value
                // was itself a GUID, salesRepToCompare stays empty, so any named match also takes
                // this fallback.
                if (oSalesRep == null || oSalesRep.RepName.ToUpper() != salesRepToCompare.ToUpper())
                {
                    subNode = parentNode.SelectSingleNode("salespersonID");
                    if (subNode != null)
                    {
                        foreach (XmlNode childNode in subNode.Attributes)
                        {
                            if (childNode.Name == "Value")
                            {
                                if (IsValidGuid(childNode.Value))
                                {
                                    oSalesRep = SelectSalesRepID(new Guid(childNode.Value));
                                }
                            }
                        }
                    }
                }
			}

			/*if salesperson cannot be found by what is listed in the "salesperson" node
			       check salespersonID node for a GUID to find the salesperson*/
			XmlNodeList commissionElements = parentNode.SelectNodes("commission");
			if (commissionElements != null)
			{
				m_oCommissionsSalesList = new List<SalesRep>();
			}

			// Each commission entry is matched to an existing rep by ID, then by name. An entry
			// that matches neither and is not part of a copy is added to comboSalesPerson as a new
			// rep. Only reps with a name and a commission above zero go into
			// m_oCommissionsSalesList.
			foreach (XmlNode commissionElement in commissionElements)
			{
				SalesRep oCurrSR = new SalesRep();

				if (commissionElement != null)
				{
					Guid currentRepID = Guid.Empty;
					string currentRepName = string.Empty;

					string currentRepCode = string.Empty;

					XmlNode attr = commissionElement.Attributes["SalesRepCode"];

					if (attr != null && !string.IsNullOrEmpty(attr.Value))
                    {

                        currentRepCode = attr.Value;
                    }

                    attr = commissionElement.Attributes["ID"];
					if (attr != null && !string.IsNullOrEmpty(attr.Value))
					{
						currentRepID = new Guid(attr.Value);
						//
						// Get this sales person from the list.
						//
						foreach (SalesRep oSR in this.comboSalesPerson.Items)
						{
							if (oSR.SalesRepID == currentRepID)
							{
								oCurrSR = oSR;
								break;
							}
						}
					}
					if (string.IsNullOrEmpty(oCurrSR.RepName))
					{
						attr = commissionElement.Attributes["SalesRep"];
						if (attr != null)
                        {
							// Fix for #2826 
	                        // if there are two reps where the text field "SalesRep" is the same but the IDs are different,
	                        // and the first one matches we will find that and attempt to add the second one to the salesrep
	                        // list again.  So, try to find the sales rep first by name in the sales rep list.  If we find it,
	                        // use that object so it is not added again.

	                        // This fix treats the symptom but not the cause of the issue, but in order to get a better fix
	                        // would take significant changes to how the code below works.
							int index = this.comboSalesPerson.Items.Cast<SalesRep>().ToList().FindIndex(r => r.RepName == attr.Value); 
		                    if (index > -1)
		                    {
			                    oCurrSR = (SalesRep)this.comboSalesPerson.Items[index];
		                    }
							currentRepName = attr.Value;
                        }
					}

					//To support both the front-end security field, $rep_code, guid must also be stored in that text field to 
					//check if the old guid requirement is also being used.
					if (string.IsNullOrEmpty(oCurrSR.RepName) && !forCopy)
					{
						oCurrSR.RepName = currentRepName;
						oCurrSR.SalesRepID = currentRepID;
                        oCurrSR.SalesRepCode = currentRepCode;
                        comboSalesPerson.Items.Add(oCurrSR);
						//only select new rep if a different rep isn't already selected
						if (oSalesRep == null && !string.IsNullOrEmpty(soldTo))
						{
							if (IsValidGuid(soldTo))
							{
								//compare current rep to rep name for correct selection of Rep
								Guid soldToID = Guid.Empty;
								try
								{
									soldToID = new Guid(soldTo);
									if (oCurrSR.SalesRepID == soldToID)
									{
										comboSalesPerson.SelectedIndex = comboSalesPerson.Items.IndexOf(oCurrSR);
									}
								}
								catch
								{ }
							}
							else
							{
								if (oCurrSR.RepName == soldTo)
								{
									comboSalesPerson.SelectedIndex = comboSalesPerson.Items.IndexOf(oCurrSR);
								}
							}
						}
					}

					attr = commissionElement.Attributes["Value"];
					if (attr != null && !string.IsNullOrEmpty(attr.Value))
					{
						oCurrSR.Commission = float.Parse(attr.Value, cInfo);
					}

					if (!string.IsNullOrEmpty(oCurrSR.RepName) && oCurrSR.Commission > 0)
					{
						m_oCommissionsSalesList.Add(oCurrSR);
					}
				}
			}

			// When no commission entry qualifies, the rep from "salesperson" is used alone, so a
			// rep that was found is never left without a commission entry.
			if (m_oCommissionsSalesList.Count == 0 && oSalesRep != null)
			{
				m_oCommissionsSalesList.Add(oSalesRep);
			}

			subNode = parentNode.SelectSingleNode("installation");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						if (childNode.Value != string.Empty)
						{
							// "True" maps to index 1 and "False" to index 0, so the combo's item
							// order must stay No, Yes.
							comboInstallation.SelectedIndex = Convert.ToInt32(Convert.ToBoolean(childNode.Value));
						}
						else
						{
							// fix for TFS #2683 - default to bogus "No" answer as a last resort
							if (!SetBlankAnswer(comboInstallation))
							{
								comboInstallation.SelectedIndex = 0;
							}
						}
					}
				}
			}
			subNode = parentNode.SelectSingleNode("salesterms");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						foreach (PayTerms term in comboSalesTerms.Items)
						{
							if (term.PayTermsCode == childNode.Value)
							{
								comboSalesTerms.SelectedItem = term;
								break;
							}
						}
						//check to see if term was in list. if not, retrieve it from the db and add it to the select term dropdwon
						if (comboSalesTerms.SelectedItem == null || ((PayTerms)comboSalesTerms.SelectedItem).PayTermsCode != childNode.Value)
						{
							//we have a term that isn't on the list
							//this should return our term
							PayTerms terms = this.appObject.DataAccess.GetPayTermByCode(childNode.Value);
							if (terms != null)
							{
								//add and select the term to the combo
								this.comboSalesTerms.Items.Add(terms);
								this.comboSalesTerms.SelectedItem = terms;
							}
						}
					} 
				}
			}
			subNode = parentNode.SelectSingleNode(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD);
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						if (childNode.Value != string.Empty)
						{
							this.cmbHeldItemDeliveryMethod.SelectedItem = (HeldItemDeliveryMethods)System.Enum.Parse(typeof(HeldItemDeliveryMethods), childNode.Value);
						}
						else
						{
							this.cmbHeldItemDeliveryMethod.SelectedItem = HeldItemDeliveryMethods.None;
						}
					}
				}
			}
			// For a new quote a DefaultUnanswered delivery method blanks out even after a value
			// was loaded, but SetBlankAnswer does nothing on new quotes.
			if (this.oQuote.IsNewQuote)
			{
				SetBlankAnswer(this.cmbHeldItemDeliveryMethod);
			}

			subNode = parentNode.SelectSingleNode("shippingbranch");
			// When the quote already has a branch that differs from the saved one, the quote's
			// branch wins and is applied through SelectShippingBranch. Otherwise the saved branch
			// is matched by name, and an unknown name falls to the first item unless the field is
			// DefaultUnanswered.
			bool changeBranch = false;//#2871 Do not innocently load the quote's branch, as these should be reversable by the programming branch control.  It is not - If a different branch is set in the quote header, load that branch into the quote and a programming table will swap the branch out from the door
			if (subNode != null)
			{
				if (!this.oQuote.ShippingBranchID.Equals(System.Guid.Empty)) //Quote already has a branch applied check if it is different and running client code to set the branch again otherwise run the client code to set the dropdown
				{
					foreach (XmlNode childNode in subNode.Attributes)
					{
						if (childNode.Name == "Value")
						{
							if (!this.oQuote.ShippingBranchID.Equals(new Guid(childNode.Value)))
							{
								changeBranch = true;
							}
						}
					}
				}

				if (changeBranch)
				{
					SelectShippingBranch(this.oQuote.ShippingBranchID);
				}
				else{
					foreach (XmlNode childNode in subNode.Attributes)
					{
						if (childNode.Name == "Name")
						{
							found = false;
							foreach (ShippingBranch oBranch in comboBranch.Items)
							{
								if (oBranch.Name == childNode.Value)
								{
									comboBranch.SelectedItem = oBranch;
									found = true;
									break;
								}
							}
							if (!found)
							{
								if (!SetBlankAnswer(this.comboBranch))
								{
									if (comboBranch.Items.Count > 0)
									{
										comboBranch.SelectedIndex = 0;
									}
								}
							}
						}
					}
				}
			}
			subNode = parentNode.SelectSingleNode("dropnumber");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						this.textDropNumber.Text = childNode.Value;
					}
				}
			}
			subNode = parentNode.SelectSingleNode("comment");
			if (subNode != null)
			{
				// A comment with exactly one attribute takes the attribute value. Otherwise the
				// element text is used.
				if (subNode.Attributes.Count == 1)
				{
					this.textComment.Text = subNode.Attributes[0].Value;
				}
				else
				{
					this.textComment.Text = subNode.InnerText;
				}
			}
			subNode = parentNode.SelectSingleNode("discount");
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					if (childNode.Name == "Value")
					{
						foreach (object item in comboDiscount.Items)
						{
							if (item.GetType() == typeof(PriceCode))
							{
								PriceCode priceCode = (PriceCode)item;
								if (priceCode.sPriceCode == childNode.Value)
								{
									comboDiscount.SelectedItem = priceCode;
									// A custom discount code also restores the custom text, and
									// that text is only editable when the discount combo is.
									if (priceCode.bCustom)
									{
										XmlNode customNode = parentNode.SelectSingleNode("customdiscount");
										if (customNode != null)
										{
											textCustomDiscount.Text = GetAttrValue(customNode, 0);
											textCustomDiscount.Enabled = comboDiscount.Enabled;
										}

									}
									break;
								}
							}
						}
					}
				}
			}
			// ClientTaxCodeSource takes precedence. The older boolean OverrideClientTaxCode maps
			// true to Address and false to Client.
			subNode = parentNode.SelectSingleNode("ClientTaxCodeSource");
			if (subNode != null)
			{
				m_TaxCodeSource = (ClientTaxCodeSource)Int32.Parse(subNode.InnerText);
			}
			else
			{
				subNode = parentNode.SelectSingleNode("OverrideClientTaxCode");
				if (subNode != null)
				{
					bool overrideClientCode = bool.Parse(subNode.InnerText);
					m_TaxCodeSource = overrideClientCode ? ClientTaxCodeSource.Address : ClientTaxCodeSource.Client;
				}
			}

			subNode = parentNode.SelectSingleNode("TaxExempt");
			if (subNode != null)
			{
				m_TaxExempt = bool.Parse(subNode.InnerText);
			}

			if (null != this.quoteHeaderCustomInterface)
			{
				//
				//#2833 - The client code also need to know the quote status if changing between
				// the top portion of the order process to the shipping progam
				//
				subNode = parentNode.SelectSingleNode("customcontrol");
				IBaseQuoteHeaderCustomControlParams custParams = new IBaseQuoteHeaderCustomControlParams();
				custParams.CustomXML = subNode == null ? null : subNode.InnerXml;
				custParams.ClientID = oQuote.ClientID;
				custParams.QuoteStatus = oQuote.Status;

				this.quoteHeaderCustomInterface.UpdateQuoteHeader(custParams);
			}

			for (i = 1; i <= m_icMaximumNumberOfConfigurableControls; i++)
			{
				// Keys are zero-padded to two digits: 5 gives "Configurable05" and 12 gives
				// "Configurable12".
				key = "Configurable" + (i <= 9 ? "0" : "") + i.ToString();
				if (this.ConfigValues.ContainsKey(key))
				{
					subNode = parentNode.SelectSingleNode(key);
					if (subNode != null)
					{
						XmlAttributeCollection attrs = subNode.Attributes;
						string val = string.Empty;
						// The "Value" attribute must come before "Name" in the XML, because the
						// value is applied when the name is reached and is only used if it matches
						// the configured field name.
						foreach (XmlNode childNode in attrs)
						{
							BaseQuoteHeaderFieldWriteable bqhfw = ConfigValues[key];
							switch (childNode.Name)
							{
								case "Value":
									{
										val = childNode.Value;
										continue;
									}
								case "Name":
									{
										if (bqhfw.Name == childNode.Value)
										{
											switch (bqhfw.ControlType)
											{
												case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Label:
													{
														break;
													}
												case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Checkbox:
													{
														bool cbVal;
														if (bool.TryParse(val, out cbVal))
														{
															((CheckBox)this.m_dctConfigurableFieldControls[key]).Checked = cbVal;
														}
														continue;
													}
												case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.ComboBox:
													{
														/*set combo value only if value is valid, otherwise leave it "Selected" which is hard coded to the first item*/
														//fix for #929
														foreach (object valueInComboList in ((ComboBox)this.m_dctConfigurableFieldControls[key]).Items)
														{
															if (((string)valueInComboList).Equals(val))
															{
																((ComboBox)this.m_dctConfigurableFieldControls[key]).SelectedItem = val;
																break;
															}
														}
														continue;
													}
												case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.DatePicker:
													{
														DateTime dtVal;
														if (DateTime.TryParse(val, cInfo,
															System.Globalization.DateTimeStyles.None, out dtVal))
														{
															((DatePicker)this.m_dctConfigurableFieldControls[key]).Value = dtVal;
														}
														continue;
													}
												// A text box keeps the value in Tag as well as in
												// Text. The break leaves the switch, so only text
												// boxes reach the Text assignment below.
												case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Text:
													{
														((TextBox)this.m_dctConfigurableFieldControls[key]).Tag = val;
														break;
													}
												default:
													{
														continue;
													}
											}
											((TextBox)this.m_dctConfigurableFieldControls[key]).Text = val;
										}
										continue;
									}
							}
						}
					}
				}
			}
			subNode = parentNode.SelectSingleNode(REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE);
			if (subNode != null)
			{
				foreach (XmlNode childNode in subNode.Attributes)
				{
					
						if (childNode.Name == "Value")
						{
							//this handles the situation where the effective daet wasn't set and the quote defaulted back to the quote input date when other header info was modified
							if (!string.IsNullOrEmpty(childNode.Value))
							{
								//Paradigm places dates into XML in the language set by CultureInfo or if not the US format-culture
								dpQuoteEffectiveDate.IsDateEnabled = true;
								dpQuoteEffectiveDate.SelectedDate = DateTime.Parse(childNode.Value, cInfo);

								// Past effective dates stay selectable only when the configuration
								// allows them.
								if (appObject != null && appObject.AppConfig != null && appObject.AppConfig.EnablePastEffectiveQuoteDate)
								{
									dpQuoteEffectiveDate.MinDate = DateTime.MinValue;
								}
								oQuote.IsEffectiveDateOverridden = true;
								oQuote.EffectiveDate = dpQuoteEffectiveDate.SelectedDate;
								oQuote.SetSpecialHeaderDataDate("EffectiveDate", dpQuoteEffectiveDate.SelectedDate.Value);
							}
							else
							{
								dpQuoteEffectiveDate.IsDateEnabled = false;
								dpQuoteEffectiveDate.SelectedDate = null;		// need to reset effective date,				
								oQuote.IsEffectiveDateOverridden = false;
								oQuote.EffectiveDate = null;
								oQuote.SetSpecialHeaderDataDate("EffectiveDate", DateTime.MinValue);
							}
						}
					
				}
			}
			bLoading = orig_bLoading;
		}


		/// <summary>
		/// Find next acceptable shipment date.
		/// </summary>
		private void FindNextValidDay()
		{
			// Users without the OverRideShipDate right are moved to the next available date. Users
			// with it keep the date they chose.
			if (!clsUserObject.ValidateSecurity("OverRideShipDate"))
			{
				dtNeededBy.Value = dtNeededBy.GetAvailDate();
			}

		}



		/// <summary>
		/// Clear All excluded Dates and Excluded Day of the WEek and make the Datepicker available for all Dates and days
		/// </summary>
		private void ClearShippingDates()
		{
			// excluded dates-New defination
			DorroTo.ZALDETIACalendarControl.ExcludedDates dates = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
			// Excluded Day of the week
			ArrayList days = new ArrayList();
			dtNeededBy.ExcludedDays = dates;
			dtNeededBy.ExcludedDays.ExcludedDaysoftheWeek = days;
			this.bDateError = false;
		}


		/// <summary>
		/// Determines whether [in excluded dates] [the specified o date time].
		/// </summary>
		/// <param name="oDateTime">The o date time.</param>
		/// <returns>
		/// 	<c>true</c> if [in excluded dates] [the specified o date time]; otherwise, <c>false</c>.
		/// </returns>
		private bool InExcludedDates(DateTime oDateTime)
		{
			// The excluded dates are loaded once and then cached in mExcludedDayList. Comparison
			// uses year, month and day only, so the time of day is ignored.
			if (mExcludedDayList == null)
			{
				mExcludedDayList = GetExcludedDates();
			}
			bool bInList = false;
			foreach (DateTime oDate in mExcludedDayList)
			{
				if (oDate.Year == oDateTime.Year && oDate.Month == oDateTime.Month && oDate.Day == oDateTime.Day)
				{
					bInList = true;
					break;
				}
			}
			return bInList;
		}

        /// <summary>
		/// Gets all excluded dates
		/// </summary>
		/// <returns>A list of dates</returns>
		private ArrayList GetExcludedDates()
		{
			// Copies only the ExcludedDay value of each entry into a plain list.
			ExcludedDatesList ExcludeList = this.appObject.DataAccess.GetAllExcludedDates();
			ArrayList oExcludedDatesList = new ArrayList();

			foreach (ZALDETIA.CommonLibrary.ExcludedDates ExclDate in ExcludeList)
			{
				oExcludedDatesList.Add(ExclDate.ExcludedDay);
			}

            return oExcludedDatesList;
		}
		
    }
}
