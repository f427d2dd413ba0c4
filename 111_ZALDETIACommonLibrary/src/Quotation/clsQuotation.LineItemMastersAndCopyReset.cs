/*
 * Manages the quote's ordered list of line item masters: looking them up by ID, inserting,
 * replacing, removing, renumbering and flipping markup signs on them. Deletion paths mark masters
 * and their nested line items Deleted and queue the masters on LineItemMasterListToDelete; the
 * Remove… helpers only drop entries from LineItemMasters. ResetFieldsForCopy clears the
 * quote-level state and renumbers the lines so a copied quote starts fresh. The part also compares
 * new and old XML snapshots into history detail entries and derives the quote discount percent
 * from line pricing. Most of the rest are header properties marked with DealerXMLExport.
 */
using System;
using ZALDETIA.CommonLibrary;
using System.Collections.Generic;
using System.Collections;
using System.Xml.Linq;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Data.SqlClient;
using System.Reflection;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsQuotation : WELLERIABinarySerialization
	{
		/// <summary>
		/// Linear scan in enumeration order that returns the zero-based position of the first
		/// master whose ID equals gID, or -1 when none does; e.g. IDs [A, B, C] searched for C
		/// returns 2.
		/// </summary>
		public int FindLineItemMasterIndex(Guid gID)
		{
			int nCount = 0;
			foreach(clsLineItemMaster oLIM in this.LineItemMasters)
			{
				if(oLIM.LineItemMasterID.Equals(gID))
					return nCount;
				nCount++;
			}
			return -1;
		}

		/// <summary>
		/// The list is created on first use with this quote passed to it. index goes straight to
		/// Insert, so it must lie between 0 and the current count.
		/// </summary>
		public void InsertLineItemMaster(clsLineItemMaster cLIM, int index)
		{
			if(oLineItemMasterList == null)
			{
				oLineItemMasterList = new LineItemMasterList(this);
			}//end if
			oLineItemMasterList.Insert(index, cLIM);
		}//end InsertLineItemMaster()

		/// <summary>
		/// Keeps the quote's own order and drops any master that LinesToExclude.Contains reports as
		/// present.
		/// </summary>
		public List<clsLineItemMaster> GetLineItemMastersNotInList(List<clsLineItemMaster> LinesToExclude)
		{
			List<clsLineItemMaster> ReturnValue = new List<clsLineItemMaster>();
			for (int i = 0; i < this.LineItemMasters.Count; i++)
			{
				if (!LinesToExclude.Contains(this.LineItemMasters[i]))
				{
					ReturnValue.Add(this.LineItemMasters[i]);
				}
			}
			return ReturnValue;
		}

		public void RemoveDealerVendorLinesWithNoMatchingQuote()
		{
			// Matches are gathered first and removed in a second loop, because removing from
			// LineItemMasters while enumerating it would disturb the enumeration.
			List<clsLineItemMaster> linesToRemove = new List<clsLineItemMaster>();
			foreach (clsLineItemMaster lim in LineItemMasters)
			{
				// Contract adjustment lines are kept even when their dealer vendor quote is gone.
				// Removed lines are not flagged Deleted or queued for deletion.
				if (lim.IsDealerVendorLine && !lim.ContractAdjustment && !DealerVendors.HasQuote(lim.DealerVendor.QuoteID))
				{
					linesToRemove.Add(lim);
				}
			}

			foreach(clsLineItemMaster toRemove in linesToRemove)
			{
				LineItemMasters.Remove(toRemove);
			}

		}

		/// <summary>
		/// A line matches only when both VendorID and QuoteID agree with dv. Lines without a
		/// DealerVendor are skipped.
		/// </summary>
		public List<clsLineItemMaster> GetVendorLinesForQuote(DealerVendorBase dv)
		{
			List<clsLineItemMaster> lines = new List<clsLineItemMaster>();
			foreach (clsLineItemMaster lim in LineItemMasters)
			{
				if (lim.DealerVendor != null && lim.DealerVendor.VendorID == dv.VendorID && lim.DealerVendor.QuoteID == dv.QuoteID)
				{
					lines.Add(lim);
				}
			}
			return lines;
		}

		[DealerXMLExport(false, true, true, "")]
		public LineItemMasterList LineItemMasterListToDelete
		{
			// Masters queued here by the deletion methods, awaiting deletion. The field can be
			// null, which LineItemMasterToDeleteCount allows for.
			get{return alLineItemMasterListToDelete;}
			set{alLineItemMasterListToDelete = value;}
		}

		/// <summary>
		/// Replaces the stored master that has the same ID with cLIM, keeping its position. The ID
		/// must already be present.
		/// </summary>
		public void EditLineItemMaster(clsLineItemMaster cLIM)
		{
			int nIndex = this.FindLineItemMasterIndex(cLIM.LineItemMasterID);
			// Inserting at nIndex pushes the old entry to nIndex+1, which is then removed; e.g.
			// old at 2 → new at 2, old at 3 → RemoveAt(3).
			this.oLineItemMasterList.Insert(nIndex, cLIM);
			this.oLineItemMasterList.RemoveAt(nIndex+1);
		}//end EditLineItemMaster()

		[DealerXMLExport(true, true, true, "Customer Job Information")]
		public ClientsStruct clientinfo
		{
			get{return client;}
			set{client = value;}
		}

		[DealerXMLExport(true, true, true, "EDI Lineitems")]
		public EDILineItemsStruct edilineitems
		{
			get{return lineitems;}
			set{lineitems = value;}
		}

        [DealerXMLExport(true, true, true, "Project Owner")]
        public ClientsStruct ProjectOwner
        {
            get { return m_oProjOwner; }
            set { m_oProjOwner = value; }
        }

        [DealerXMLExport(true, true, true, "Notes")]
        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

		[DealerXMLExport(false, true, true, "Opportunity")]
		public Opportunity Opportunity
		{
			get { return m_oOpportunity; }
			set { m_oOpportunity = value; }
		}

		[DealerXMLExport(false, true, true, "ManagedAccessories")]
		public List<ManagedAccessory> ManagedAccessories
		{
			get { return m_ManagedAccessories; }
			set { m_ManagedAccessories = value; }
		}

        public FENMEROWebViewPhotoList ViewPhotos { get; set; }

		[DealerXMLExport(false, true, true, "ManagedAccessoriesDirty")]
		public bool ManagedAccessoriesDirty
		{
			get { return m_bManagedAccessoriesDirty; }
			set { m_bManagedAccessoriesDirty = value; }
		}

		[DealerXMLExport(true, true, true, "WindowStore")]
		public int WindowStore
		{
			get { return m_iWindowStore; }
			set { m_iWindowStore = value; }
		}

		[DealerXMLExport(true, true, true, "PrefinishSelected")]
		public bool PrefinishSelected
		{
			get { return m_bPrefinishSelected; }
			set { m_bPrefinishSelected = value; }
		}

		[DealerXMLExport(true, true, true, "PrefinishDefaulted")]
		public bool PrefinishDefaulted
		{
			get { return m_bPrefinishDefaulted; }
			set { m_bPrefinishDefaulted = value; }
		}

		[DealerXMLExport(true, true, true, "ClientIntegrationID")]
		public string ClientIntegrationID
		{
			get { return m_sClientIntegrationID; }
			set { m_sClientIntegrationID = value; }
		}

		[DealerXMLExport(true, true, true, "ClientIntegrationID2")]
		public string ClientIntegrationID2
		{
			get { return m_sClientIntegrationID2; }
			set { m_sClientIntegrationID2 = value; }
		}

		[DealerXMLExport(true, true, true, "Lot")]
		public string Lot
		{
			get { return m_sLot; }
			set { m_sLot = value; }
		}

		[DealerXMLExport(true, true, true, "Block")]
		public string Block
		{
			get { return m_sBlock; }
			set { m_sBlock = value; }
		}

		[DealerXMLExport(true, true, true, "Model")]
		public string Model
		{
			get { return m_sModel; }
			set { m_sModel = value; }
		}

		[DealerXMLExport(true, true, true, "ConstructionType")]
		public QuoteConstructionType ConstructionType
		{
			get { return m_eConstructionType; }
			set { m_eConstructionType = value; }
		}

		[DealerXMLExport(true, true, true, "ConstructionSubType")]
		public QuoteConstructionSubType ConstructionSubType
		{
			get { return m_eConstructionSubType; }
			set { m_eConstructionSubType = value; }
		}

		[DealerXMLExport(true, true, true, "BusinessSegment")]
		public int BusinessSegment
		{
			get { return m_iBusinessSegmentID; }
			set { m_iBusinessSegmentID = value; }
		}

		[DealerXMLExport(true, true, true, "OrderType")]
		public int OrderType
		{
			get { return m_iOrderType; }
			set { m_iOrderType = value; }
		}

		public bool IsNewQuote{get;set;}

		public Guid OrderBy{get;set;}

		/// <summary>
		/// Always takes element 0 and removes it, so the loop runs until the list is empty. Each
		/// master is flagged Deleted and queued, and every line item it enumerates is flagged
		/// recursively.
		/// </summary>
		public void DeleteAllLineItemMasters()
		{
			while(oLineItemMasterList.Count > 0)
			{
				clsLineItemMaster cLIM = oLineItemMasterList[0];
				cLIM.Deleted = true;
				AddLineItemMasterToDeleteList(cLIM);
				oLineItemMasterList.Remove(cLIM);
				foreach(clsLineItem CLI in cLIM)
				{
					DeleteAllLineItems(CLI);
				}
			}
		}//end DeleteAllLineItemMasters()

		/// <summary>
		/// Unlike RemoveZeroQuantityLineItemMasters, this leaves the masters in the list and only
		/// flags them Deleted and queues them for deletion.
		/// </summary>
		public void ClearZeroQuantityLineItemMasters()
		{
			foreach(clsLineItemMaster cLIM in oLineItemMasterList)
			{
				if(cLIM.Quantity == 0 )
				{
					cLIM.Deleted = true;
					AddLineItemMasterToDeleteList(cLIM);
				}
			}
		}//end ClearZeroQuantityLineItemMasters()

		/// <summary>
		/// Removes zero-quantity masters outright without flagging or queueing them. It collects
		/// first so removal doesn't happen during enumeration.
		/// </summary>
		public void RemoveZeroQuantityLineItemMasters()
		{
			List<clsLineItemMaster> LinesToRemove = new List<clsLineItemMaster>();
			foreach (clsLineItemMaster LIM in LineItemMasters)
			{
				if (LIM.Quantity == 0)
				{
					LinesToRemove.Add(LIM);
				}
			}
			foreach (clsLineItemMaster LIM in LinesToRemove)
			{
				LineItemMasters.Remove(LIM);
			}
		}//end RemoveZeroQuantityLineItemMasters()




		/// <summary>
		/// Same collect-then-remove pattern, for masters whose LineItems collection is empty.
		/// Nothing is queued for deletion.
		/// </summary>
		public void RemoveLineItemMastersWithNoLineItems()
		{
			List<clsLineItemMaster> LinesToRemove = new List<clsLineItemMaster>();
			foreach (clsLineItemMaster LIM in LineItemMasters)
			{
				if (LIM.LineItems.Count == 0)
				{
					LinesToRemove.Add(LIM);
				}
			}
			foreach (clsLineItemMaster LIM in LinesToRemove)
			{
				LineItemMasters.Remove(LIM);
			}
		}//end RemoveLineItemMastersWithNoLineItems()

		public void DeleteLineItemMaster(clsLineItemMaster cLIM)
		{
			// The passed object is flagged, but the list entry is located by ID, so it may be a
			// different instance with the same ID.
			cLIM.Deleted = true;
			foreach (clsLineItemMaster oLIM in oLineItemMasterList)
			{
				Guid gID = oLIM.LineItemMasterID;
				if(gID.Equals(cLIM.LineItemMasterID))
				{
					AddLineItemMasterToDeleteList(oLIM);
					// Removing from the list being enumerated is only tolerable because the loop
					// breaks right after. Only the first ID match is handled.
					oLineItemMasterList.Remove(oLIM);
					foreach(clsLineItem CLI in oLIM)
					{
						DeleteAllLineItems(CLI);
					}//end foreach(clsLineItem CLI in oLineItemMaster)
					break;
				}//end if
			}//end foreach(clsLineItemMaster oLIM)
		}//end DeleteLineItemMaster()

		/// <summary>
		/// Sets PreFinished on every line item of every master, descending through nested children
		/// via the private overload.
		/// </summary>
		public void SetPrefinishFlag(bool flag)
		{
			foreach(clsLineItemMaster oLIM in this.LineItemMasters)
			{
				foreach(clsLineItem oLI in oLIM.LineItems)
				{
					SetPrefinishFlag(oLI, flag);
				}
			}
		}//end SetPrefinishFlag(bool flag)

		private void SetPrefinishFlag(clsLineItem oLI, bool flag)
		{
			oLI.PreFinished = flag;
			foreach(clsLineItem oChild in oLI.LineItems)
			{
				SetPrefinishFlag(oChild, flag);
			}
		}

		/// <summary>
		/// Does nothing when the type is unchanged or the new type is Neither. Otherwise it stores
		/// the type and negates the markup values on all line items and setup charges, so the same
		/// markup reads with the opposite sign; e.g. a DealerMarkupPct of 0.15 becomes -0.15.
		/// </summary>
		public void SetMarkupType(MarkupTypes eNewMarkupType)
		{
			MarkupTypes oOriginalMarkupType = this.markupType;

			if (oOriginalMarkupType != eNewMarkupType && eNewMarkupType != MarkupTypes.Neither)
			{
				this.markupType = eNewMarkupType;

				foreach (clsLineItemMaster oLIM in this.LineItemMasters)
				{
					foreach (clsLineItem oLI in oLIM.LineItems)
					{
						UpdateLIOnMarkupTypeChange(oLI);
					}
				}

				foreach (SetupCharge oSetupCharge in this.alSetupCharges)
				{
					// Setup charges are negated unconditionally, including zero values, unlike
					// line items.
					oSetupCharge.DealerMarkupAmt = oSetupCharge.DealerMarkupAmt * -1.0;
					oSetupCharge.DealerMarkupPct = oSetupCharge.DealerMarkupPct * -1.0;
					oSetupCharge.MarkupAmt = oSetupCharge.MarkupAmt * -1.0;
					oSetupCharge.MarkupPct = oSetupCharge.MarkupPct * -1.0;
				}
			}
		}//end public void SetMarkupType(MarkupTypes eNewMarkupType)


		/// <summary>
		/// Negates each non-zero markup field so zeros stay positive zero rather than becoming
		/// -0.0. Children are visited even when the parent's four values are all zero.
		/// </summary>
		private void UpdateLIOnMarkupTypeChange(clsLineItem oLI)
		{
			if (oLI.DealerMarkupAmt == 0.0 && oLI.DealerMarkupPct == 0.0 && oLI.MarkupPct == 0.0 && oLI.MarkupAmt == 0.0)
			{
				//nothing to do
			}
			else
			{
				if (oLI.DealerMarkupAmt != 0.0)
					oLI.DealerMarkupAmt *= -1.0;
				if (oLI.DealerMarkupPct != 0.0)
					oLI.DealerMarkupPct *= -1.0;

				if (oLI.MarkupPct != 0.0)
					oLI.MarkupPct *= -1.0;
				if (oLI.MarkupAmt != 0.0)
					oLI.MarkupAmt *= -1.0;
			}


			foreach (clsLineItem oChild in oLI.LineItems)
			{
				UpdateLIOnMarkupTypeChange(oChild);
			}
		}


		/// <summary>
		/// Same as the three-argument overload with deleteAllLines false, so nested line items are
		/// not flagged.
		/// </summary>
		public void DeleteLineItemMaster(clsLineItemMaster lineItemMaster, int index)
		{
			DeleteLineItemMaster(lineItemMaster,index,false);
		}//end DeleteLineItemMaster(clsLineItemMaster lineItemMaster, int index)

		/// <summary>
		/// Queues cLIM but removes by position nIndex, not by identity, so the caller must pass the
		/// index that cLIM occupies. The master itself is not flagged Deleted here.
		/// </summary>
		public void DeleteLineItemMaster(clsLineItemMaster cLIM, int nIndex, bool deleteAllLines)
		{	
			AddLineItemMasterToDeleteList(cLIM);
			// deleteAllLines if you're just re-using this lineitemmaster
			if(deleteAllLines)
			{
				foreach(clsLineItem CLI in cLIM.LineItems)
				{
					DeleteAllLineItems(CLI);
				}//end foreach(clsLineItem CLI in oLineItemMaster)
			}
			oLineItemMasterList.RemoveAt(nIndex);

		}//end DeleteLineItemMaster()

		public int LineItemMasterCount()
		{
			return oLineItemMasterList.Count;
		}//end LineItemMasterCount()

		/// <summary>
		/// With no masters it returns the configured start number. Otherwise it takes the highest
		/// Number (never below 0) and rounds it up to the next seed step.
		/// </summary>
		[DealerXMLExport(false, true, true, "")]
		public int NextLineItemMasterNumber
		{
			get
			{
				if (this.LineItemMasterCount() == 0)
				{
					return m_iLineNumberStart;
				}
				else
				{
					int max = 0;
					foreach (clsLineItemMaster oEnum in this)
					{
						if (oEnum.Number > max)
						{
							max = oEnum.Number;
						}
					}
					return NextLineItemMasterNumberFromInput(max);
				}
			}
		}

		public int NextLineItemMasterNumberFromInput(int iFromThisNumber)
		{
            // Drops the remainder and adds one seed step; e.g. seed 10: 23 → 23-3+10 = 30, and 30
            // → 30-0+10 = 40. m_iLineNumberSeed must be non-zero, because the modulo would
            // otherwise throw DivideByZeroException.
            return iFromThisNumber - (iFromThisNumber % m_iLineNumberSeed) + m_iLineNumberSeed;
		}


		[DealerXMLExport(false, true, true, "")]
		public int NextLineItemNumber
		{
			// With unique minor numbering it returns one past the greatest minor number across all
			// masters (1 if none). Otherwise numbering restarts per master, so it is always 1.
			get
			{
				if (m_bUniqueMinorLineNumber)
				{
					int iMinorNumber; int iGreatestMinorNumber = 0;
					foreach (clsLineItemMaster oLIM in this)
					{
						iMinorNumber = oLIM.GreatestMinorNumber;
						if (iMinorNumber > iGreatestMinorNumber)
						{
							iGreatestMinorNumber = iMinorNumber;
						}
					}
					return (iGreatestMinorNumber + 1);
				}
				else
				{
					return 1;
				}
			}
		}//end NextLineItemNumber

		/// <summary>
		/// Uses the configured start and seed and does not force renumbering when manual
		/// renumbering is allowed.
		/// </summary>
		public void ResetLineItemMasterNumber()
		{
			this.ResetLineItemMasterNumber(m_iLineNumberStart, m_iLineNumberSeed, false);
		}

		/// <summary>
		/// Assigns master numbers in list order starting at newStartNumber and stepping by
		/// newSeedNumber. Hidden lines keep their number and do not consume a step; e.g. start 10,
		/// seed 10, [visible, hidden, visible] → 10, unchanged, 20.
		/// </summary>
		public void ResetLineItemMasterNumber(int newStartNumber, int newSeedNumber, bool forceRenumber)
		{
			int iNumber = newStartNumber;
			int iMinorNumber = 1;

			// With manual renumbering the list is sorted first, and numbers are only rewritten
			// when forceRenumber is true.
			if (AllowManualLineRenumbering)
			{
				this.LineItemMasters.Sort();
			}

			foreach(clsLineItemMaster oLIM in this)
			{
				if ((AllowManualLineRenumbering == false || forceRenumber == true) && oLIM.HiddenLine == false)
				{
					oLIM.Number = (iNumber);

					iNumber = iNumber + newSeedNumber;
				}

				// Minor line numbers are rewritten only while the quote has never been booked and
				// has no first order date.
				if (!this.WasBooked && this.FirstOrderDate == DateTime.MinValue)
				{
					// SetLineItemNumber advances the counter by ref. iMinorNumber carries across
					// all masters, while iLocalMinorNumber restarts at 1 for each master.
					int iLocalMinorNumber = 1;
					foreach(clsLineItem oLI in oLIM.LineItems)
					{
						if (m_bUniqueMinorLineNumber)
						{
							//each lim in the quote has a unique minor number sequence
							this.SetLineItemNumber(ref iMinorNumber, oLI);
						}
						else
						{
							//each lim in a quote has duplicate line numbers for minor lines
							//reset the local number for each lim
							this.SetLineItemNumber(ref iLocalMinorNumber, oLI);
						}
					}
				}
			}//end foreach(clsLineItemMaster oLIM in this)
		}//end ResetLineItemMasterNumber()


		/// <summary>
		/// Returns 0 when the delete list was never created.
		/// </summary>
		public int LineItemMasterToDeleteCount()
		{
			if (this.LineItemMasterListToDelete == null)
			{
				return 0;
			}
			return this.LineItemMasterListToDelete.Count;
		}//end LineItemMasterToDeleteCount()

		public bool LineItemMasterIsPresent(clsLineItemMaster cLIM)
		{
			return oLineItemMasterList.Contains(cLIM);
		}//end LineItemMasterIsPresent()

		/// <summary>
		/// Each master appends its own IDs to the two lists passed in. The lists are not cleared
		/// here, so results accumulate.
		/// </summary>
		public void RetrieveLineIDs(List<Guid> LineItemMasterIDs, List<Guid> LineItemIDs)
		{
			foreach(clsLineItemMaster LIM in LineItemMasters)
			{
				LIM.RetrieveLineIDs(LineItemMasterIDs,LineItemIDs);
			}

		}//end RetrieveLineIDs()

		/// <summary>
		/// Makes foreach over the quote itself walk oLineItemMasterList, as
		/// NextLineItemMasterNumber, ResetLineItemMasterNumber and CalculateDiscountPercent do.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return oLineItemMasterList.GetEnumerator();
		}//end GetEnumerator()

		[DealerXMLExport(true, false, true, "Quote Status")]
		public QuoteStatus Status
		{
			get{return status;}
			// Keeps ReadOnly in step with the status. Entering ReadOnly sets it, and leaving
			// ReadOnly clears it. Other transitions leave ReadOnly alone. The old status is
			// checked before it is overwritten.
			set
			{
				if(value == QuoteStatus.ReadOnly)
				{
					ReadOnly = true;
				}//end if
				else if(status == QuoteStatus.ReadOnly && value != QuoteStatus.ReadOnly)
				{
					ReadOnly = false;
				}//end else if
				status = value;
			}
		}

		[DealerXMLExport(true, false, true, "Manufacturing Status")]
		public ScheduledStatus ManufacturingStatus
		{
			get{return m_eManufacturingStatus;}
			set{m_eManufacturingStatus = value;}
		}

		[DealerXMLExport(false, false, true, "")]
		public QuoteLocations Location
		{
			get{return location;}
			set{location = value;}
		}

		[DealerXMLExport(true, false, true, "Site Measurement Status")]
		public SiteMeasurementStatuses SiteMeasurementStatus
		{
			get{return m_iSiteMeasurementStatus;}
			set
			{
				// Values not defined in SiteMeasurementStatuses are ignored silently, and the
				// previous status is kept.
				if (System.Enum.IsDefined(typeof(SiteMeasurementStatuses), value))
				{
					m_iSiteMeasurementStatus = value;
				}
			}
		}

		[DealerXMLExport(true, false, true, "Site Measurement Date")]
		public DateTime SiteMeasurementDate
		{
			get{return m_dtSiteMeasurementDate;}
			set { m_dtSiteMeasurementDate = value; }
		}

		[DealerXMLExport(true, false, true, "Dealer Tax 1")]
		public double Tax3
		{
			get{return m_dTax1Manufacturer;}
			// Rounded to m_iPercentRoundingPrecision digits with midpoints away from zero; -1
			// disables rounding. E.g. precision 2 turns 0.125 into 0.13.
			set
			{
				if (m_iPercentRoundingPrecision != -1)
				{
					m_dTax1Manufacturer = Math.Round(value, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
				}
				else
				{
					m_dTax1Manufacturer = value;
				}
			}
		}

		[DealerXMLExport(true, false, true, "Dealer Tax 2")]
		public double Tax4
		{
			get{return m_dTax2Manufacturer;}
			// Same rounding rule as Tax3.
			set
			{
				if (m_iPercentRoundingPrecision != -1)
				{
					m_dTax2Manufacturer = Math.Round(value, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
				}
				else
				{
					m_dTax2Manufacturer = value;
				}
			}
		}

		[DealerXMLExport(true, false, true, "Sales Rep")]
		public string SalesRepCode
		{
			get{return sSalesRepCode;}
			set{sSalesRepCode = value;}
		}

		[DealerXMLExport(true, false, true, "Payment Terms")]
		public string PayTermsCode
		{
			get{return sPayTermsCode;}
			set{sPayTermsCode = value;}
		}

		/// <summary>
		/// Depth-first: flags this line item Deleted, sets StatusCode1 to 13 on its PO line item if
		/// there is one, then recurses into every child.
		/// </summary>
		private void DeleteAllLineItems(clsLineItem lineItem)
		{
			lineItem.Deleted = true;
			
			if (lineItem.POLineItem != null)
			{
				lineItem.POLineItem.StatusCode1 = 13;
			}
			foreach(clsLineItem oLI in lineItem.LineItems)
			{
				DeleteAllLineItems(oLI);
			}
		}

		/// <summary>
		/// Nothing is recorded unless both snapshots are non-empty. A root with no children is
		/// compared as a single node; otherwise its children are handed to ProcessChildren.
		/// Malformed XML makes LoadXml throw XmlException.
		/// </summary>
		private static void ProcessXMLForHistory(HistoryEntryDetailHeaderList list, string sNewXML, string sOldXML)
		{
			if (sNewXML.Length > 0)
			{

				XmlDocument newDoc = new XmlDocument();
				newDoc.LoadXml(sNewXML);
				if (sOldXML.Length > 0)
				{
					XmlDocument oldDoc = new XmlDocument();
					oldDoc.LoadXml(sOldXML);
					XmlNode root = newDoc.DocumentElement;
					if (!root.HasChildNodes)
					{
						ProcessNode(root, oldDoc, list);
					}
					else
					{
						ProcessChildren(root, oldDoc, list);
					}
				}
			}//end if

		}//end ProcessXMLForHistory()

		/// <summary>
		/// Compares one node of the new document with its counterpart in the old one and adds a
		/// "Required Data" history detail when the value differs or the node is new.
		/// </summary>
		private static void ProcessNode(XmlNode node, XmlDocument oldXML, HistoryEntryDetailHeaderList list)
		{
			bool process = false;
			string nodeName = node.Name;
			
			// Text nodes are labelled with their parent element's name. Other names containing '#'
			// (comments, CDATA, whitespace) are skipped, and ponumber is never recorded.
			if (node.Name == "#text")// attribute case
			{
				process = true;
				if (node.ParentNode != null)
				{
					nodeName = node.ParentNode.Name;
				}
			}
			else if (node.Name.IndexOf('#') < 0)  // normal case
				process = true;

			if (process && nodeName != "ponumber" )
			{
				string nodeXPath = BuildXPathExpression(node);
				XmlNode oldNode = oldXML.SelectSingleNode(nodeXPath);
				if (oldNode != null)//has old node, compare
				{
					// When both nodes have attributes, only the first attribute's value is
					// compared. Otherwise InnerText is compared, which is the path text nodes take
					// since they have no attributes.
					if (node.Attributes != null && node.Attributes.Count > 0 && oldNode.Attributes != null && oldNode.Attributes.Count > 0 )//attribute
					{
						if (node.Attributes[0].Value != oldNode.Attributes[0].Value)
							list.AddHistoryEntryDetail("Required Data", HistoryDetailHandling.None, nodeName, oldNode.Attributes[0].Value, node.Attributes[0].Value);	
					}
					else if (node.InnerText != oldNode.InnerText)
					{
						list.AddHistoryEntryDetail("Required Data", HistoryDetailHandling.None, nodeName, oldNode.InnerText, node.InnerText);	
					}
				}
				else //new node, add it
				{
					// A node with no counterpart in the old document is recorded with an empty old
					// value.
					if (node.Attributes != null && node.Attributes.Count > 0)//attribute
					{
						list.AddHistoryEntryDetail("Required Data", HistoryDetailHandling.None, nodeName, "", node.Attributes[0].Value);	
					}
					else
					{
						list.AddHistoryEntryDetail("Required Data", HistoryDetailHandling.None, nodeName, "", node.InnerText);	
					}
				}
			}


		}//end ProcessNode()

		/// <summary>
		/// Removes and queues for deletion every master having a direct line item marked
		/// IsInstallaLine. Nested line items are not inspected.
		/// </summary>
		public void RemoveInstallLIM()
		{
			List<clsLineItemMaster> RemoveLines = new List<clsLineItemMaster>();
			foreach (clsLineItemMaster LIM in this.LineItemMasters)
			{
				foreach (clsLineItem Line in LIM.LineItems)
				{
					if (Line.Installable == Installable.IsInstallaLine)
					{
						RemoveLines.Add(LIM);
						// The break stops after the first installable line, so each master is
						// added to RemoveLines only once.
						break;
					}
				}
			}
			if (RemoveLines.Count > 0)
			{
				foreach (clsLineItemMaster LIM in RemoveLines)
				{
					this.LineItemMasters.Remove(LIM);
					this.AddLineItemMasterToDeleteList(LIM);
				}
			}
			
		}

		/// <summary>
		/// Delegates to each master without any ID filter.
		/// </summary>
		public void ResetLIMFieldsForChildQuote(bool KeepVendorIndependentPricing)
		{
			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				oLIM.ResetFieldsForChildQuote(KeepVendorIndependentPricing);
			}
		}

		/// <summary>
		/// Resets all masters, since a null ID set means no filtering.
		/// </summary>
		public void ResetLIMFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool KeepVendorIndependentPricing, bool ResetSpecialOrderBOM)
		{
			ResetLIMFieldsForCopy(RemoveSpecialOrderApproval, KeepSpecialOrderPricing, KeepVendorIndependentPricing, ResetSpecialOrderBOM, null);
		}

		public void ResetLIMFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool KeepVendorIndependentPricing, bool ResetSpecialOrderBOM, HashSet<Guid> lineItemMasterIDsToReset)
		{
			ResetLIMFieldsForCopy(RemoveSpecialOrderApproval, KeepSpecialOrderPricing, KeepVendorIndependentPricing, ResetSpecialOrderBOM, lineItemMasterIDsToReset, false);
		}

		/// <summary>
		/// Packs the flags into an options object so every overload ends in the same
		/// implementation.
		/// </summary>
		public void ResetLIMFieldsForCopy(bool RemoveSpecialOrderApproval, bool KeepSpecialOrderPricing, bool KeepVendorIndependentPricing, bool ResetSpecialOrderBOM, HashSet<Guid> lineItemMasterIDsToReset, bool ClearInstallationCharges)
		{
			// backward compatible
			ResetLIMFieldsForCopy(new QuoteResetFieldsForCopyOptions()
			{
				RemoveSpecialOrderApproval = RemoveSpecialOrderApproval,
				KeepSpecialOrderPricing = KeepSpecialOrderPricing,
				KeepVendorIndependentPricing = KeepVendorIndependentPricing,
				ResetSpecialOrderBOM = ResetSpecialOrderBOM,
				ClearInstallationCharges = ClearInstallationCharges,
				LineItemMasterIDsToReset = lineItemMasterIDsToReset
			});
		}

		/// <summary>
		/// A null options object is replaced by a default one. Masters are reset only when
		/// LineItemMasterIDsToReset is null or contains their ID.
		/// </summary>
		public void ResetLIMFieldsForCopy(QuoteResetFieldsForCopyOptions resetOptions)
		{
			if (resetOptions == null)
				resetOptions = new QuoteResetFieldsForCopyOptions();

			if (resetOptions.RemoveSpecialOrderApproval)
			{
				this.SpecialOrderAssignedToUserID = Guid.Empty;
				this.SpecialOrderOwnerUserID = Guid.Empty;
			}

			foreach (clsLineItemMaster oLIM in LineItemMasters)
			{
				if (resetOptions.LineItemMasterIDsToReset == null
					|| resetOptions.LineItemMasterIDsToReset.Contains(oLIM.LineItemMasterID))
				{
					oLIM.ResetFieldsForCopy(resetOptions);
				}
			}
		}


		/// <summary>
		/// Defaults: reset the price adjustment factor, keep the ship date (but move it up to today
		/// if it is past), clear no extra fields, keep DateRequested, and renumber item IDs.
		/// </summary>
		public void ResetFieldsForCopy()
		{
			this.ResetFieldsForCopy(true, false, String.Empty, false, true);
		}

		/// <summary>
		/// Clears the quote's identity, dates, status, linkages, integration IDs, verification,
		/// payments, price totals and errors so the quote can be saved as a new one. Several later
		/// steps rely on earlier ones: the touch quote mappings feed the masters, and renumbering
		/// runs after FirstOrderDate is cleared.
		/// </summary>
		public void ResetFieldsForCopy(bool ResetPriceAdjustmentFactor, bool resetShipDate, 
			string quoteFieldsToResetOnCopy, bool resetDateRequestedOnCopy, bool ResetItemIDNumbers, 
			bool RemoveQuoteDiscounts = false)
		{
			this.UserQuoteNumber = "";
			XMLAcknowledgement = EMPTY_XML;
			XMLCertificate = EMPTY_XML;
			ClientDisclaimerID = -1;
			CreationDate = DateTime.Today;
			ExpirationDate = DateTime.Today;
			LastServerUpdate = DateTime.MinValue;
			this.Location = QuoteLocations.Normal;
			OrderDate = DateTime.Today;
			IsAlternateQuote = false;
            if (resetDateRequestedOnCopy)
            {
                DateRequested = System.DateTime.MinValue;
            }
            if (resetShipDate)
			{
				ShipDate = DateTime.MinValue;
			}
			else if (ShipDate < DateTime.Today)
			{
				ShipDate = DateTime.Today;
			}


			OrderVerificationFields = new CustomOrderVerificationFields();
			// Set through the property, not the field, so leaving ReadOnly clears the ReadOnly
			// flag; ReadOnly is also cleared explicitly below.
			this.Status = QuoteStatus.None;
			this.ManufacturingStatus = ScheduledStatus.NotScheduled;

			TrackingNumber = "";
			this.FirstOrderDate = DateTime.MinValue;
            this.MyBuildTokenId = Guid.Empty;
            // ViewPhotos must be non-null here, since its reset is called without a check.
            this.ViewPhotos.ResetFieldsForCopy();
			Rush = false;
			LoadDate = DateTime.MinValue;
			if(ResetPriceAdjustmentFactor)
			{
				m_fPriceAdjustmentFactor = 1;
			}//end if
			ReadOnly = false;
			Hold = false;
			RemoveOrderHolds = false;
			this.ChildQuotes.Clear();
			this.ParentQuotes.Clear();
			this.Cancled = CanceledStatus.False;
			this.CustomerDeliveryDate = DateTime.MinValue;
			this.OrderDateTime = DateTime.MinValue;
			this.RevisionNumber = -1;
			this.ChangeOrderNumber = 0;
			this.POStatusCode = 0;
			this.m_iSiteMeasurementStatus = SiteMeasurementStatuses.None;
			this.m_dtSiteMeasurementDate = SQLHelper.GetMinSmallDateTime();
            // By default discounts are kept but reset; with RemoveQuoteDiscounts they are dropped
            // entirely.
            if (!RemoveQuoteDiscounts)
            {
                QuoteDiscounts.ResetFieldsForCopy();
            }
            else
            {
                QuoteDiscounts.Clear();
            }
            
			QuoteDiscountTotal.ResetFieldsForCopy();

			Dictionary<Guid, Guid> lineGroupIdMappings;
			// The touch quote reset hands back old-to-new line group IDs, which must then be
			// applied to each master. Masters whose group ID is not in the map keep their ID.
			this.TouchQuote.ResetFieldsForCopy(out lineGroupIdMappings);
			// need to map back onto LIMs
			foreach (clsLineItemMaster lim in this.LineItemMasters)
			{
				if (lineGroupIdMappings.ContainsKey(lim.TouchQuote.TabletInformation.QuoteLineGroupID))
				{
					lim.TouchQuote.TabletInformation.QuoteLineGroupID = lineGroupIdMappings[lim.TouchQuote.TabletInformation.QuoteLineGroupID];
				}
			}


			// Item IDs are assigned 1..n in list order, and the counter is left at n+1; e.g. three
			// masters get 1, 2, 3 and m_iNextItemID ends at 4.
			if (ResetItemIDNumbers)
			{
				this.m_iNextItemID = 1;
				foreach (clsLineItemMaster lim in this.LineItemMasters)
				{
					lim.ItemID = this.m_iNextItemID;
					m_iNextItemID++;
				}
			}

			this.IntegrationID = "";
			this.IntegrationID2 = "";
			this.IntegrationIDINT = 0;
			this.IntegrationIDINT2 = 0;

			foreach(SetupCharge sc in this.SetupCharges)
			{
				// Each setup charge gets a fresh ID so the copy does not share IDs with its
				// source.
				sc.SetupChargeID = Guid.NewGuid();
			}

			// quoteFieldsToResetOnCopy is a comma-separated list of 1-based extra field numbers.
			// Non-numeric entries, numbers outside 1..10 and numbers past ExtraFields.Count are
			// skipped; e.g. "2,x,12" with five extra fields clears only ExtraFields[1].
			if(!string.IsNullOrEmpty(quoteFieldsToResetOnCopy) && ExtraFields != null)
			{
				// attempt to split out the numbers (1-10)
				string[] fieldListToClear = quoteFieldsToResetOnCopy.Split(new char[1] {','});
				if(fieldListToClear != null)
				{
					foreach(string strNumber in fieldListToClear)
					{
						int iNumber;
						if(int.TryParse(strNumber, out iNumber))
						{
							// in range and build out extra fields if needed
							if(iNumber > 0 && iNumber <= 10 && ExtraFields.Count > (iNumber - 1))
							{
								ExtraFields[iNumber - 1] = string.Empty;
							}
						}
					}
				}
			}

			// WasBooked is not reset here, so minor line numbers are rewritten only if the source
			// quote was never booked.
			this.ResetLineItemMasterNumber();

			m_gQuoteVerificationCompletedUserID = Guid.Empty;
			m_gQuoteVerificationStatusModifiedUserID = Guid.Empty;
			m_eQuoteVerificationStatus = QuoteVerificationStatuses.None;
			m_bForceQuoteVerification = false;
			m_lQuotePayments = new QuotePaymentList();
			m_dtRetentionBillDate = DateTime.MinValue;

			// Product Protect info
            this.m_ShippingBranchID = Guid.Empty;
            this.PriceProtectionStatus = PriceProtectionStatuses.None;
            this.m_dTotalDealerPrice = 0;
            this.m_dTotalTwoStepPrice = 0;
            this.m_dTotalCustomerPrice = 0;
            this.m_dbOriginalTotalCustomerPrice = -1;
            this.TotalCustomerPriceWithoutDiscount = 0;
            this.TotalDealerPriceWithoutDiscount = 0;

            // Attachments
            if (this.QuoteAttachments != null && this.QuoteAttachments.Count > 0)
            {
                // Prep the dictionaries for mapping between old and new ids
                Dictionary<Guid, Guid> oChildLineToParentIdMap = new Dictionary<Guid, Guid>();

                foreach (clsLineItemMaster LIM in this.LineItemMasters)
                {
                    QuoteAttachmentHelper.GetOriginalIdToIdMappingForLIM(LIM, oChildLineToParentIdMap);
                }

                this.QuoteAttachments.ResetFieldsForCopy(this.QuotationID, oChildLineToParentIdMap);
            }

            QuoteError = QuoteErrors.None;
            QuoteErrorMessage = String.Empty;

            ResetTestCodesForCopy();
		}

		[DealerXMLExport(true, false, true, "Was Certified")]
		public int WasCertified
		{
			get { return m_iWasCertified; }
			set { m_iWasCertified = value; }
		}

		[DealerXMLExport(true, false, true, "Authorization Number")]
		public string AuthorizationNumber
		{
			get { return m_sAuthorizationNumber; }
			set 
			{ 
				// Values longer than 20 characters keep only their first 20.
				if (value.Length > 20)
				{
					m_sAuthorizationNumber = value.Substring(0, 20);
				}
				else
				{
					m_sAuthorizationNumber = value;
				}
			}
		}

		[DealerXMLExport(true, false, true, "QuoteHeaderExpandableField")]
		public int QuoteHeaderExpandableField
		{
			get { return m_iQuoteHeaderExpandableField; }
			set { m_iQuoteHeaderExpandableField = value; }
		}

		public DateTime QuoteHeaderExpandableDateField
		{
			get { return m_dtQuoteHeaderExpandableDateField; }
			set { m_dtQuoteHeaderExpandableDateField = value; }
		}

		public bool QuoteHeaderExpandableBitField
		{
			get { return m_bQuoteHeaderExpandableBitField; }
			set { m_bQuoteHeaderExpandableBitField = value; }
		}

		[DealerXMLExport(true, false, true, "PriceBook")]
		public int PriceBook
		{
			get{return m_iPriceBookID;}
			set{m_iPriceBookID = value;}
		}

		[DealerXMLExport(true, false, true, "PriceBookBackendName")]
		public string PriceBookBackendName
		{
			get { return m_sPriceBookBackendName; }
			set { m_sPriceBookBackendName = value; }
		}

		[DealerXMLExport(true, false, true, "QuoteTemplateID")]
		public int QuoteTemplateID
		{
			get{return m_iQuoteTemplateID;}
			set{m_iQuoteTemplateID = value;}
		}

		[DealerXMLExport(true, false, true, "Forecast")]
		public bool Forecast
		{
			get{return m_bForecast;}
			set{m_bForecast = value;}
		}

		[DealerXMLExport(true, false, true, "ContractDate")]
		public DateTime ContractDate
		{
			get{return m_dtContractDate;}
			set{m_dtContractDate = value;}
		}

		[DealerXMLExport(true, false, true, "BookDate")]
		public DateTime BookDate
		{
			get{return m_dtBookDate;}
			set{m_dtBookDate = value;}
		}

		[DealerXMLExport(true, false, true, "Was Booked")]
		public bool WasBooked
		{
			get{return m_bWasBooked;}
			set{m_bWasBooked = value;}
		}

		[DealerXMLExport(true, false, true, "Event ID")]
		public int EventID
		{
			get { return m_iEventID; }
			set{m_iEventID = value;}
		}

		/// <summary>
		/// Read-only; holds whatever CalculateDiscountPercent last computed, and 0 until it runs.
		/// </summary>
		[DealerXMLExport(true, false, true, "Discount Percent")]
		public double DiscountPercent
		{
			get {return m_dDiscountPercent; }
		}

		/// <summary>
		/// Sums unmarked-up and extended prices over every line item of every master through ref
		/// accumulators. dUnused takes the two outputs not needed here. The two-step flag follows
		/// QuoteType.
		/// </summary>
		public double CalculateDiscountPercent()
		{
			double dUnmarkedup = 0.0;
			double dExtPrice = 0.0;
			double dUnused = 0.0;

			m_dDiscountPercent = 0.0;

			// calculate
			foreach (clsLineItemMaster lim in this)
			{
				foreach (clsLineItem li in lim)
				{
					Pricing.GetExtPricingForNetTarget(li, 
						(this.QuoteType == QuoteTypes.TwoStep),
						ref dUnmarkedup, ref dExtPrice, ref dUnused, ref dUnused);

				}
			}

			// Percent = 1 - ext/unmarked; e.g. unmarked 1000 and ext 900 give 0.10, or -0.10 when
			// MarkupType casts to 0. With an unmarked total of zero, the result stays 0.
			if (dUnmarkedup != 0)
			{
				m_dDiscountPercent = (1.0 - (dExtPrice/dUnmarkedup));

				if (((int)this.MarkupType) == 0)  // dealer based, so negate
				{
					m_dDiscountPercent = -m_dDiscountPercent;
				}

				// Same rounding rule as the tax properties, applied after the sign change.
				if (m_iPercentRoundingPrecision != -1)
				{
					m_dDiscountPercent = Math.Round(this.m_dDiscountPercent, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
				}
			}
			return m_dDiscountPercent;
		}

		[DealerXMLExport(true, false, true, "Discount Amount")]
		public double DiscountAmount
		{
			get {return m_dDiscountAmount;}
		}
	}//end class clsQuotation
}//end namespace ZALDETIA.CommonLibrary.Quotation
