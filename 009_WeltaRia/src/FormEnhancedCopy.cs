/*
 * A Windows Forms dialog that lets the user review and edit a list of line item masters before
 * they are copied from a source quote into a target quote. The constructor first clears
 * copy-related state on every nested line item, then fills one grid row per master and shapes the
 * columns from application config and the two quotes' markup settings. Copy runs in a fixed order:
 * it validates every row, then writes the grid values back into the same master objects, then
 * closes with OK. Grid row i always pairs with list entry i, so both passes depend on the rows and
 * the list staying aligned. Masters given a quantity of zero are removed from the caller's list
 * only after a successful write-back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Security.Policy;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
	/// <summary>
	/// The dialog result is OK only after both validation and write-back succeed; the Cancel button
	/// closes with Cancel.
	/// </summary>
	public class FormEnhancedCopy : System.Windows.Forms.Form
	{
		private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Copying_Line_Items_to_Another_Quote.htm";
		
		/// <summary>
		/// This is the caller's list, so masters are edited in place and removals are visible to
		/// the caller.
		/// </summary>
		private List<ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster>m_oLIMList;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oSourceQuote;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oTargetQuote;
		/// <summary>
		/// True when exactly one of the two quotes counts as markup-type; in that case the Discount
		/// cells start at 0 instead of carrying over the source percentages.
		/// </summary>
		private bool m_bSourceAndTargetUseDifferentDiscountMarkup;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		//For datagridview underscore coversion for charactor & < " 
		List<KeyValuePair<string, string>> oReplacementDict;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.DataGridView dgvLines;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button btnCopy;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.DataGridViewTextBoxColumn OriginalLineNumber;
		private System.Windows.Forms.DataGridViewTextBoxColumn Description;
		private System.Windows.Forms.DataGridViewTextBoxColumn NewLineNumber;
		private System.Windows.Forms.DataGridViewTextBoxColumn CommentRoom;
		private System.Windows.Forms.DataGridViewTextBoxColumn Quantity;
		private System.Windows.Forms.DataGridViewTextBoxColumn Discount;
		private System.Windows.Forms.Label lblInstructions;

		public FormEnhancedCopy(Icon oIcon, clsApplicationObject oAppObject, List<clsLineItemMaster> oLIMs, clsQuotation oSourceQuote, clsQuotation oTargetQuote, AProgrammingPoints oProgrammingPoints)
		{
			// Must run first, because the steps below look up grid columns by name.
			InitializeComponent();
			
			// Pressing F1 or the caption help button opens the copy topic in the compiled help
			// file.
			hpHelpProvider = new HelpProvider();

			HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);


			this.Icon = oIcon;
			m_oAppObject = oAppObject;
			m_oLIMList = oLIMs;
			m_oSourceQuote = oSourceQuote;
			m_oTargetQuote = oTargetQuote;
			m_oProgrammingPoints = oProgrammingPoints;

			if(m_oLIMList == null || m_oAppObject == null || m_oTargetQuote == null)
			{
				this.Close();
			}

			// When this column is hidden, its cells report Visible as false, and write-back then
			// assigns line numbers itself instead of reading them from the grid.
			if(!m_oAppObject.AppConfig.AllowLineRenumbering) 
			{
				dgvLines.Columns["NewLineNumber"].Visible = false;
			}

			// && binds tighter than ||, so Discount is locked when both clients use customer list
			// price codes, or whenever the target started as a PO.
			if(m_oAppObject.UseCustomerListPriceCodes(m_oSourceQuote.ClientID) && m_oAppObject.UseCustomerListPriceCodes(m_oTargetQuote.ClientID) || m_oTargetQuote.StartedAsPO)
            {
                dgvLines.Columns["Discount"].ReadOnly = true;
            }

			// A hidden Discount column is still filled and validated, so its default value must
			// pass validation.
			if (!m_oAppObject.AppConfig.EditDiscountOnEnhancedCopyLineItem)
			{
				dgvLines.Columns["Discount"].Visible = false;
			}

			if(m_oAppObject.AppConfig.CommentRoomFieldTitle != null && !(string.IsNullOrEmpty(m_oAppObject.AppConfig.CommentRoomFieldTitle)))
				dgvLines.Columns["CommentRoom"].HeaderText = m_oAppObject.AppConfig.CommentRoomFieldTitle;
			if(m_oAppObject.AppConfig.CommentRoomFieldLength != 0)
				((DataGridViewTextBoxColumn)dgvLines.Columns["CommentRoom"]).MaxInputLength = m_oAppObject.AppConfig.CommentRoomFieldLength;

			// The security checks below use only the first master's vendor, and the list must not
			// be empty.
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster sampleLine = m_oLIMList[0];

			// Parsed as TotalMarkup OR (two-step quote or either two-step right) AND (not a
			// Discount markup type, or discount type not allowed for two-step quotes). Example: a
			// target with TotalMarkup is always true; a two-step target with Discount markup,
			// where discount type is allowed for two-step quotes, is false.
			bool bTargetQuoteDiscountTypeAllowed = m_oTargetQuote.MarkupType == MarkupTypes.TotalMarkup ||
				(m_oTargetQuote.QuoteType == QuoteTypes.TwoStep ||
				m_oAppObject.User.ValidateSecurity("TwoStepUser", sampleLine.DealerVendor.VendorID) ||
				m_oAppObject.User.ValidateSecurity("TwoStep", sampleLine.DealerVendor.VendorID)) &&
				(m_oTargetQuote.MarkupType != MarkupTypes.Discount ||
				!ZALDETIA.CommonLibrary.Pricing.AllowDiscountTypeForTwoStepQuotes);

			bool bSourceQuoteDiscountTypeAllowed = m_oSourceQuote.MarkupType == MarkupTypes.TotalMarkup ||
				(m_oSourceQuote.QuoteType == QuoteTypes.TwoStep ||
				m_oAppObject.User.ValidateSecurity("TwoStepUser", sampleLine.DealerVendor.VendorID) ||
				m_oAppObject.User.ValidateSecurity("TwoStep", sampleLine.DealerVendor.VendorID)) &&
				(m_oSourceQuote.MarkupType != MarkupTypes.Discount ||
				!ZALDETIA.CommonLibrary.Pricing.AllowDiscountTypeForTwoStepQuotes);

			if(bTargetQuoteDiscountTypeAllowed)
			{
				dgvLines.Columns["Discount"].HeaderText = "Markup";
			}
			// Exclusive or: for example, source false and target true gives true, while both true
			// or both false give false.
			m_bSourceAndTargetUseDifferentDiscountMarkup = bTargetQuoteDiscountTypeAllowed ^ bSourceQuoteDiscountTypeAllowed;

			if(m_oAppObject.AppConfig.InstructionsForEnhancedDragAndDropForm != null && m_oAppObject.AppConfig.InstructionsForEnhancedDragAndDropForm.Length > 0)
			{
				lblInstructions.Visible = true;
				lblInstructions.Text = m_oAppObject.AppConfig.InstructionsForEnhancedDragAndDropForm;
			}

			// A failed fill only shows a message; the form stays open and the cleanup below still
			// runs.
			if(!PopulateGridWithLineItemMasters())
			{
				System.Windows.Forms.MessageBox.Show(WeltaRia.CenterpointResources.Strings.EnhancedCopyFormInitializeError);
			}

			CleanLineItemsForCopying();
		}
		
		/// <summary>
		/// Walks every master and every nested line item depth-first with an explicit stack. It
		/// clears the deleted and canceled flags, the PO error, status and related-order fields,
		/// and the revision and order dates, so the copies start without the source's order
		/// history.
		/// </summary>
		private void CleanLineItemsForCopying()
		{
			bool bAllowVendorIndependenPricingChanges = m_oAppObject.AppConfig.AllowVendorIndependentPricingChanges != AllowVendorIndependentPricingChanges.Never;

			foreach(clsLineItemMaster oLIM in m_oLIMList)
			{
				oLIM.Deleted = false;

				Stack<clsLineItem>ToBeProcessedLineItems = new Stack<clsLineItem>();

				foreach(clsLineItem oLineItem in oLIM.LineItems)
				{
					ToBeProcessedLineItems.Push(oLineItem);
				}

				while(ToBeProcessedLineItems.Count > 0)
				{
					clsLineItem oNextLineItem = ToBeProcessedLineItems.Pop();
					oNextLineItem.Deleted = false;
					oNextLineItem.Canceled = CanceledStatus.False;
					oNextLineItem.POLineItem.ErrorMessage1 = "";
					oNextLineItem.POLineItem.ErrorMessage2 = "";
					oNextLineItem.POLineItem.RelatedOrderNumber = "";
					oNextLineItem.POLineItem.RelatedLineNumber = "";
					oNextLineItem.POLineItem.StatusCode1 = 0;
					oNextLineItem.POLineItem.StatusCode2 = 0;
					oNextLineItem.POLineItem.IntegrationStatus2 = false;
					oNextLineItem.LastRevisionDate = DateTime.MinValue;
					oNextLineItem.OrderDate = DateTime.MinValue;

					// Children are pushed after their parent is reset, so every level of the tree
					// is visited without recursion.
					foreach(clsLineItem oChildLIRWalk in oNextLineItem.LineItems)
					{
						ToBeProcessedLineItems.Push(oChildLIRWalk);
					}
				}
			}
		}

		/// <summary>
		/// Adds one row per master in list order, which ties row index to list index. It returns
		/// false on any exception, and rows added before the exception stay in the grid.
		/// </summary>
		private bool PopulateGridWithLineItemMasters()
		{
			try
			{
				int iTargetNumber;
				// -1 marks "no row yet". The first row asks the target for its next number, and
				// each later row asks for the number after the one proposed for the row before it.
				int iPreviousNumber = -1;

				foreach(clsLineItemMaster oLIM in m_oLIMList)
				{
					int rowIndex = dgvLines.Rows.Add();
					dgvLines.Rows[rowIndex].Cells["OriginalLineNumber"].Value = oLIM.NumberForDisplay;

					// A master's own description is shown only when it has several line items and
					// the first-line-only setting is off.
					if(oLIM.LineItems.Count == 1 || m_oAppObject.AppConfig.ShowFirstLIOnlyOnLIControl == true)
					{
						dgvLines.Rows[rowIndex].Cells["Description"].Value = ((clsLineItem)oLIM.LineItems[0]).Description;
					}
					else
					{
						dgvLines.Rows[rowIndex].Cells["Description"].Value = oLIM.Description;
					}

					if(iPreviousNumber == -1)
					{
						iTargetNumber = m_oTargetQuote.NextLineItemMasterNumber;
					}
					else 
					{
						iTargetNumber = m_oTargetQuote.NextLineItemMasterNumberFromInput(iPreviousNumber);
					}
					dgvLines.Rows[rowIndex].Cells["NewLineNumber"].Value = iTargetNumber; 
					iPreviousNumber = iTargetNumber;
					

					// Comments can be edited only when the row maps to a single line item, or the
					// first-line-only setting is on. Otherwise the cell is locked and shows an
					// explanatory message.
					if(oLIM.LineItems.Count == 1 || m_oAppObject.AppConfig.ShowFirstLIOnlyOnLIControl == true)
					{
						dgvLines.Rows[rowIndex].Cells["CommentRoom"].Value = ((clsLineItem)oLIM.LineItems[0]).Room;
					}
					else 
					{
						//cannot enter comments here if more than 1 LI Involved.
						dgvLines.Rows[rowIndex].Cells["CommentRoom"].ReadOnly = true;
						dgvLines.Rows[rowIndex].Cells["CommentRoom"].Value = WeltaRia.CenterpointResources.Strings.EnhancedCopyFormCannotEditCommentsForThisLine;
					}

					// With keep-quantity off, every row starts at 1. A source that started as a PO
					// supplies its first line item's PO order quantity; otherwise the master's
					// quantity is used.
					if(!m_oAppObject.AppConfig.KeepQtyOnDragDropLICopy)
					{
						dgvLines.Rows[rowIndex].Cells["Quantity"].Value = 1;
					}
					else if(m_oSourceQuote.StartedAsPO)
					{
						dgvLines.Rows[rowIndex].Cells["Quantity"].Value = ((clsLineItem)oLIM.LineItems[0]).POLineItem.OrderQty;
					}
					else
					{
						dgvLines.Rows[rowIndex].Cells["Quantity"].Value = oLIM.Quantity;
					}

					if(!m_oTargetQuote.StartedAsPO)
					{
						double dDiscount = 0.0;
                        string strDiscount = "";
                        
                        // The common MarkupPct carries over only when all line items agree as
                        // strings. Example: 0.1 and 0.1 show 0.1, displayed as 10% by the column
                        // format; 0.1 and 0.2 show "Differ".
                        if(m_bSourceAndTargetUseDifferentDiscountMarkup == false)
                        {
                            foreach(clsLineItem oLI in oLIM)
                            {
                                // The empty string means no line item has been seen yet.
                                if(strDiscount == "")
                                {
                                    dDiscount = oLI.MarkupPct;
                                    strDiscount = oLI.MarkupPct.ToString();
                                }
                                else if(strDiscount != oLI.MarkupPct.ToString())
                                {
                                    dDiscount = 0.0;
                                    strDiscount = "Differ";
                                    break;
                                }
                            }
                        }

                        if(strDiscount == "Differ")
                        {
                            dgvLines.Rows[rowIndex].Cells["Discount"].Value = strDiscount;
                        }
                        else
                        {

                            dgvLines.Rows[rowIndex].Cells["Discount"].Value = dDiscount;
                        }

					}
					else
					{
						dgvLines.Rows[rowIndex].Cells["Discount"].Value = 0;
					}

					// With no discountable line item in the master, an edited discount would
					// change nothing, so the cell is locked.
					bool bFoundDiscountableLI = false;
					foreach(clsLineItem oLI in oLIM)
					{
						if(oLI.Discountable == true)
						{
							bFoundDiscountableLI = true;
							break;
						}
					}
					if(bFoundDiscountableLI == false)
					{
						dgvLines.Rows[rowIndex].Cells["Discount"].ReadOnly = true;
					}
				}
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Writes each row back into the master at the same index. Masters with quantity 0 are
		/// collected for removal rather than updated. It returns false on any exception, and the
		/// masters changed before the exception keep their changes.
		/// </summary>
		private bool PopulateLineItemMastersWithGrid()
		{
			List<clsLineItemMaster> LIMsForDeletion = new List<clsLineItemMaster>();
			bool bSucceeded = false;

			try
			{
				int iTargetNumber;
				int iPreviousNumber = -1;

				for(int iWalk = 0 ; iWalk < m_oLIMList.Count ; iWalk++)
				{
					clsLineItemMaster oLIM = m_oLIMList[iWalk];
					// Validation has already required a whole number of zero or more, so the parse
					// is expected to succeed.
					float fQty = float.Parse(dgvLines.Rows[iWalk].Cells["Quantity"].Value.ToString());
					if(fQty == 0)
					{
						LIMsForDeletion.Add(oLIM);
					}
					else
					{

						// In the hidden-column branch numbers are chained only across kept rows,
						// because zero-quantity rows never advance iPreviousNumber.
						if(dgvLines.Rows[iWalk].Cells["NewLineNumber"].Visible == true)
						{
							oLIM.Number = int.Parse(dgvLines.Rows[iWalk].Cells["NewLineNumber"].Value.ToString());
						}
						else
						{
							if(iPreviousNumber == -1)
							{
								iTargetNumber = m_oTargetQuote.NextLineItemMasterNumber;
							}
							else 
							{
								iTargetNumber = m_oTargetQuote.NextLineItemMasterNumberFromInput(iPreviousNumber);
							}

							oLIM.Number = iTargetNumber;
							iPreviousNumber = iTargetNumber;
						}

						// A first line item numbered 0 (see HasDummyLine) gets the room applied
						// through SetAllRoom. Multi-line masters without one keep their rooms
						// unless the first-line-only setting is on.
						if(HasDummyLine(oLIM))
						{
							((clsLineItem)oLIM.LineItems[0]).SetAllRoom(dgvLines.Rows[iWalk].Cells["CommentRoom"].FormattedValue.ToString());
						}
						else if(oLIM.LineItems.Count == 1 || m_oAppObject.AppConfig.ShowFirstLIOnlyOnLIControl == true)
						{
							((clsLineItem)oLIM.LineItems[0]).Room = dgvLines.Rows[iWalk].Cells["CommentRoom"].FormattedValue.ToString();
						}

						// The old quantity is captured before it is overwritten, for the
						// programming point hooks. For a target that started as a PO, both
						// quantities become 0 and the copied amount goes to each line item's PO
						// order quantity instead.
						float fOldValue = oLIM.Quantity;
						if(m_oTargetQuote.StartedAsPO)
						{
							oLIM.Quantity = 0;
							fOldValue = 0;
						}
						else 
						{
							oLIM.Quantity = fQty;
						}

						Stack<clsLineItem>ToBeProcessedLineItems = new Stack<clsLineItem>();

						foreach(clsLineItem oLineItem in oLIM.LineItems)
						{
							ToBeProcessedLineItems.Push(oLineItem);
						}

						while(ToBeProcessedLineItems.Count > 0)
						{
							clsLineItem oNextLineItem = ToBeProcessedLineItems.Pop();

							// Comment line items keep their own quantity, but their children are
							// still walked.
							if(oNextLineItem.ConfiguratorType != ConfiguratorTypes.Comment)
							{
								if(m_oTargetQuote.StartedAsPO)
								{
									oNextLineItem.Quantity = 0;
									oNextLineItem.POLineItem.OrderQty = fQty;
								}
								else
								{
									oNextLineItem.Quantity = fQty;
								}
							}
							
							foreach(clsLineItem oChildLIRWalk in oNextLineItem.LineItems)
							{
								ToBeProcessedLineItems.Push(oChildLIRWalk);
							}
						}

						// After-change hooks fire for the single-line or the multi-line variant
						// and receive the old quantity. Example: old 2 and new 5 fire them; old 3
						// and new 3 between two non-PO quotes do not.
						if(ShouldRunQuantityChangedProgrammingPoints(fQty, fOldValue))
						{
							if (oLIM.LineItems.Count==1)
							{
								m_oProgrammingPoints.AfterLIQuantityChange(m_oTargetQuote, oLIM, 
									m_oAppObject,  fOldValue);
							}
							else
							{
								m_oProgrammingPoints.AfterLIMQuantityChange(m_oTargetQuote, oLIM,
									m_oAppObject, fOldValue);
							}
						
						}

						// A "Differ" cell fails the parse, so the existing markups stay untouched.
						// A typed value is already a fraction (see dgvLines_CellParsing), such as
						// 0.125 for 12.5%.
						string strValue = dgvLines.Rows[iWalk].Cells["Discount"].Value.ToString();
						double dValue = 0.0;
						if (double.TryParse(strValue, out dValue))
						{

							// Reuses the stack, which is empty after the quantity walk, and sets
							// MarkupPct only on discountable line items at every level.
							foreach (clsLineItem oLineItem in oLIM.LineItems)
							{

								ToBeProcessedLineItems.Push(oLineItem);
							}

							//set the Discount and then consider the changes downstream
							while (ToBeProcessedLineItems.Count > 0)
							{
								clsLineItem oNextLineItem = ToBeProcessedLineItems.Pop();

								if (oNextLineItem.Discountable)
								{
									oNextLineItem.MarkupPct = dValue;
								}

								if (oNextLineItem.LineItems != null && oNextLineItem.LineItems.Count > 0)
								{
									oNextLineItem.LineItems.ForEach(t => ToBeProcessedLineItems.Push(t));
								}
							}
						}
					}
				}

				// Set only after every row is processed, so the finally block removes dropped
				// masters only on full success.
				bSucceeded = true;
				return true;
			}
			catch
			{
				return false;
			}
			finally
			{
				// Dropped lines leave the list only on success, so grid rows keep matching list
				// entries when false is returned.
				if(bSucceeded)
				{
					foreach(clsLineItemMaster deletedLIM in LIMsForDeletion)
					{
						m_oLIMList.Remove(deletedLIM);
					}
				}
			}
		}

		/// <summary>
		/// Returns true only when the master has line items and the first one has Number 0. An
		/// empty master gives false.
		/// </summary>
		private bool HasDummyLine(clsLineItemMaster oLIM)
		{
			bool bRetVal = false;
			if(oLIM.LineItems.Count > 0)
			{
				if(((clsLineItem)oLIM.LineItems[0]).Number == 0)
				{
					bRetVal = true;
				}
			}
			return bRetVal;
		}

		/// <summary>
		/// Checks every row and collects all messages instead of stopping at the first one. Each
		/// message starts on a new line and names the column and the 1-based row.
		/// </summary>
		private bool ValidateGridData(out string Errors)
		{
			bool bRetVal = true;
			Errors = String.Empty;

			try
			{
				List<int> NewItemNumbers = new List<int>();

				for(int iWalk = 0 ; iWalk < m_oLIMList.Count; iWalk++)
				{
					clsLineItemMaster oLIM = m_oLIMList[iWalk];

					if(dgvLines.Rows[iWalk].Cells["NewLineNumber"].Visible == true)
					{
						int iNewNumber = -1;
						bool bEarlyExit = false;

						// An empty, non-integer or below-1 number fails, and the conflict checks
						// for that row are skipped.
						if (dgvLines.Rows[iWalk].Cells["NewLineNumber"].Value == null || !int.TryParse(dgvLines.Rows[iWalk].Cells["NewLineNumber"].Value.ToString(), out iNewNumber) || iNewNumber < 1)
						{
							Errors += String.Format("\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormCellValidationError, dgvLines.Columns["NewLineNumber"].HeaderText, iWalk + 1);
							bRetVal = false;
							bEarlyExit = true;
						}
						
						if(!bEarlyExit)
						{
							// A number already used by a master in the target quote is rejected.
							foreach(clsLineItemMaster oLIMWalk in m_oTargetQuote)
							{
								if(oLIMWalk.Number == iNewNumber)
								{
									Errors += String.Format("\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormConflictingNewLineNumbersOnTargetQuoteError, dgvLines.Columns["NewLineNumber"].HeaderText, iWalk + 1);
									bRetVal = false;
									bEarlyExit = true;
									break;
								}
							}
						}

						if(!bEarlyExit)
						{
							// Checks against numbers accepted from earlier rows, so duplicates
							// within the form are rejected too.
							foreach(int iWalkNewNumber in NewItemNumbers)
							{
								if(iWalkNewNumber == iNewNumber)
								{
									Errors += String.Format("\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormConflictingNewLineNumbersInFormError, dgvLines.Columns["NewLineNumber"].HeaderText, iWalk + 1);
									bRetVal = false;
									bEarlyExit = true;
									break;
								}
							}
							NewItemNumbers.Add(iNewNumber);
						}
					}

					int iQty = -1;
					bool bEarlyExit2 = false;

					// Quantity must be a whole number of zero or more; for example "2.5" fails
					// int.TryParse.
					if (dgvLines.Rows[iWalk].Cells["Quantity"].Value == null || !int.TryParse(dgvLines.Rows[iWalk].Cells["Quantity"].Value.ToString(), out iQty) || iQty < 0)
					{
						Errors += String.Format("\r\n" + CenterpointResources.Strings.EnhancedCopyFormCellValidationError, dgvLines.Columns["Quantity"].HeaderText, iWalk + 1);
						bRetVal = false;
						bEarlyExit2 = true;
					}

					if(!bEarlyExit2)
					{
						// The old quantity is read the same way the grid was filled, so an
						// unchanged cell compares equal.
						float fOldValue = oLIM.Quantity;
						if(m_oSourceQuote.StartedAsPO)
						{
							fOldValue = ((clsLineItem)oLIM.LineItems[0]).POLineItem.OrderQty;
						}

						// Before-change hooks can veto the copy. Only the single-line variant
						// receives the new quantity, and a veto adds no message.
						if(ShouldRunQuantityChangedProgrammingPoints(iQty, fOldValue))
						{
							bool bIsLIM = (oLIM.LineItems.Count==1);
							bool bResult = true;

							if(bIsLIM)
							{
								bResult = m_oProgrammingPoints.BeforeLIQuantityChange(m_oTargetQuote, oLIM, m_oAppObject, 
									Convert.ToSingle(iQty));
							}
							else
							{
								bResult = m_oProgrammingPoints.BeforeLIMQuantityChange(m_oTargetQuote, oLIM,
									m_oAppObject);
							}

							if(bResult == false)
							{
								bRetVal = false;
								bEarlyExit2 = true;
							}
						}
						// The maximum is checked on the first line item only. Example: a maximum
						// of 10 with a quantity of 12 adds an error.
						clsLineItem firstLI = (clsLineItem)m_oLIMList[iWalk].LineItems[0];
						if(firstLI.MaximumQtyEnabled)
						{
							float maximumQty = 1;
							maximumQty = 	firstLI.MaximumQty;

							if(iQty > maximumQty)
							{
								Errors += String.Format("\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormQuantityExceedsMaxError, dgvLines.Columns["Quantity"].HeaderText, iWalk + 1, maximumQty);
								bRetVal = false;
								bEarlyExit2 = true;
							}
						}
					}

					double dDiscount = 0.0;
					// && binds before ||, so a null value fails, and otherwise a value fails only
					// when it is neither a number nor "Differ" in any letter case.
					if (dgvLines.Rows[iWalk].Cells["Discount"].Value == null ||
						!double.TryParse(dgvLines.Rows[iWalk].Cells["Discount"].Value.ToString(), out dDiscount) &&
						dgvLines.Rows[iWalk].Cells["Discount"].Value.ToString().ToUpper() != "DIFFER")
					{
						Errors += String.Format("\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormCellValidationError, dgvLines.Columns["Discount"].HeaderText, iWalk + 1);
						bRetVal = false;
					}
				}
			}
			catch
			{
				// Any exception adds one generic message, and no further rows are checked.
				Errors += "\r\n" + WeltaRia.CenterpointResources.Strings.EnhancedCopyFormUnknownValidationError;
				bRetVal = false;
			}

			return bRetVal;
		}

		/// <summary>
		/// True when the quantity changed, or when exactly one of the two quotes started as a PO.
		/// In that case the hooks fire even when the quantity is the same.
		/// </summary>
		private bool ShouldRunQuantityChangedProgrammingPoints(float NewValue, float OldValue)
		{
			return NewValue != OldValue || m_oSourceQuote.StartedAsPO != m_oTargetQuote.StartedAsPO;
		}

		/// <summary>
		/// The order matters: validation must pass before any master is modified.
		/// </summary>
		private void btnCopy_Click(object sender, System.EventArgs e)
		{
			string strErrors = String.Empty;
			if(!ValidateGridData(out strErrors))
			{
				// A hook veto can fail validation with no text, and then the form stays open
				// without a message.
				if(strErrors.Length > 0)
				{
					System.Windows.Forms.MessageBox.Show(WeltaRia.CenterpointResources.Strings.EnhancedCopyFormValidationErrorHeader + strErrors);
				}
				return;
			}
			if(!PopulateLineItemMastersWithGrid())
			{
				return;
			}

			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}

		/// <summary>
		/// Read-only cells are painted gray, matching the gray default style of the two fixed
		/// columns.
		/// </summary>
		private void dgvLines_CellFormatting(object sender, System.Windows.Forms.DataGridViewCellFormattingEventArgs e)
		{
			String ColumeName = dgvLines.Columns[e.ColumnIndex].Name;
			
			if (dgvLines.Rows[e.RowIndex].Cells[ColumeName].ReadOnly==true)
				e.CellStyle.BackColor=Color.Gray;
		}

		/// <summary>
		/// A typed Discount has "%" removed, is rounded to 4 decimals and divided by 100, giving
		/// the fraction that the "0.####%" format displays. Example: "12.5%" becomes 0.125 and is
		/// shown as 12.5%. Text that does not parse, such as "Differ", is left to the default
		/// parsing.
		/// </summary>
		private void dgvLines_CellParsing(object sender, System.Windows.Forms.DataGridViewCellParsingEventArgs e)
		{
			String ColumeName = dgvLines.Columns[e.ColumnIndex].Name;
			
			if (ColumeName=="Discount")
			{
				double value = 0.00;
				if (double.TryParse(e.Value.ToString().Replace("%", ""),out value))
				{
                    
                    value=Math.Round(value,4);
						value = value/100;
						e.Value =value;
						e.ParsingApplied = true;
				}
			}
			else if (ColumeName=="CommentRoom")
			{
				String value=e.Value.ToString();

				// The replacement list is built on the first CommentRoom edit and then reused.
				if (oReplacementDict == null)
				{
					oReplacementDict = StringHelper.CharactersToReplaceInCopyPastedText();
				}

				// implement character replacements
				foreach (var replacement in oReplacementDict)
				{
					value = value.Replace(replacement.Key, replacement.Value);
				}

				// Get matches
				var oRegex = new System.Text.RegularExpressions.Regex(m_oAppObject.AppConfig.AllowedCharactersRegEx);

				// Only the parts of the text matched by the configured pattern are kept, joined in
				// order. Text with no match becomes empty.
				var matches = oRegex.Matches(value);

				if (matches.Count == 0)
				{
					value = string.Empty;
				}
				else
				{
					string sFinalClean = string.Empty;

					foreach (Match ResultString in matches)
					{
						sFinalClean += ResultString.Value;
					}

					value = sFinalClean;
				}

				e.Value = value;
				e.ParsingApplied=true;
			}
		}

		/// <summary>
		/// Frees the designer-created components before the base form disposes.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.FormEnhancedCopy));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dgvLines = new System.Windows.Forms.DataGridView();
            this.OriginalLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NewLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.CommentRoom = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Quantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Discount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnCopy = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLines)).BeginInit();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvLines
            // 
            this.dgvLines.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            this.dgvLines.AllowUserToAddRows = false;
            this.dgvLines.AllowUserToDeleteRows = false;
            this.dgvLines.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvLines.BackgroundColor = System.Drawing.SystemColors.ControlLightLight;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvLines.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvLines.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLines.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.OriginalLineNumber,
            this.Description,
            this.NewLineNumber,
            this.CommentRoom,
            this.Quantity,
            this.Discount});
            resources.ApplyResources(this.dgvLines, "dgvLines");
            this.dgvLines.Name = "dgvLines";
            this.dgvLines.RowHeadersVisible = false;
            this.dgvLines.CellParsing += new System.Windows.Forms.DataGridViewCellParsingEventHandler(this.dgvLines_CellParsing);
            this.dgvLines.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvLines_CellFormatting);
            // 
            // OriginalLineNumber
            // 
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.Gray;
            this.OriginalLineNumber.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources(this.OriginalLineNumber, "OriginalLineNumber");
            this.OriginalLineNumber.Name = "OriginalLineNumber";
            this.OriginalLineNumber.ReadOnly = true;
            // 
            // Description
            // 
            dataGridViewCellStyle4.BackColor = System.Drawing.Color.Gray;
            this.Description.DefaultCellStyle = dataGridViewCellStyle4;
            resources.ApplyResources(this.Description, "Description");
            this.Description.Name = "Description";
            this.Description.ReadOnly = true;
            // 
            // NewLineNumber
            // 
            resources.ApplyResources(this.NewLineNumber, "NewLineNumber");
            this.NewLineNumber.Name = "NewLineNumber";
            // 
            // CommentRoom
            // 
            resources.ApplyResources(this.CommentRoom, "CommentRoom");
            this.CommentRoom.Name = "CommentRoom";
            // 
            // Quantity
            // 
            resources.ApplyResources(this.Quantity, "Quantity");
            this.Quantity.Name = "Quantity";
            // 
            // Discount
            // 
            dataGridViewCellStyle5.Format = "0.####%";
            dataGridViewCellStyle5.NullValue = "0";
            this.Discount.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.Discount, "Discount");
            this.Discount.Name = "Discount";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnCopy);
            this.panel1.Controls.Add(this.lblInstructions);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.AutoEllipsis = true;
            this.lblInstructions.Name = "lblInstructions";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnCopy
            // 
            resources.ApplyResources(this.btnCopy, "btnCopy");
            this.btnCopy.Name = "btnCopy";
            this.btnCopy.UseVisualStyleBackColor = true;
            this.btnCopy.Click += new System.EventHandler(this.btnCopy_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.dgvLines);
            this.panel2.Controls.Add(this.panel1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // FormEnhancedCopy
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Name = "FormEnhancedCopy";
            ((System.ComponentModel.ISupportInitialize)(this.dgvLines)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion
	}
}
