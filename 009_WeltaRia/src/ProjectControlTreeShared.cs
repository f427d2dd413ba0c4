/*
 * Holds the shared static helpers behind the project tree and grid, plus a hover tooltip for grid
 * cells. The helpers choose a node's image from a quote's child type, status, errors, flags and
 * dirty state. They also decide whether delete and project info are offered, build quote tooltip
 * text from a comma-separated setting, set a tree's tooltip display time through Win32 messages,
 * and map node or column types to menu item types. ToolTipManager hooks an iGrid's cell mouse
 * events and starts a 200 ms one-shot timer. When the timer fires, it finds the cell under the
 * mouse and shows a borderless, non-activating form for the quote status column. All of
 * ToolTipManager's state is static: one form, one timer, one pending grid and one field list,
 * shared by every grid it is attached to.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Text;
using System.Windows.Forms;

using TenTec.Windows.iGridLib;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;

using WeltaRia.ProgrammingPoints;
using Message = System.Windows.Forms.Message;

namespace WeltaRia
{
	/// <summary>
	/// Stateless, so every member is static and can be called from both tree and grid code.
	/// </summary>
	public class ProjectControlTreeShared
	{
		public delegate void ViewProjectInfoHandler(int projectID, string projectName, string opportunityID);

		#region Consts
		/// <summary>
		/// GetImageIndex returns one of these values, so renumbering one changes which image every
		/// caller draws for that state.
		/// </summary>
		public const int IMAGEINDEX_ROOT = 0;
		public const int IMAGEINDEX_FOLDER_COLLAPSED = 1;
		public const int IMAGEINDEX_FOLDER_EXPANDED = 2;
		public const int IMAGEINDEX_ACTIVE = 3;
		public const int IMAGEINDEX_CERTIFIED = 4;
		public const int IMAGEINDEX_ORDERED = 5;
		public const int IMAGEINDEX_PENDINGCERTIFICATION = 6;
		public const int IMAGEINDEX_PENDINGORDER_PROCESSING = 7;
		public const int IMAGEINDEX_ACTIVE_WITHERRORS = 8;
		public const int IMAGEINDEX_CERTIFIED_WITHERRORS = 9;
		public const int IMAGEINDEX_ORDERED_WITHERRORS = 10;
		public const int IMAGEINDEX_DIRTY = 11;
		public const int IMAGEINDEX_DIRTY_WITHERRORS = 12;
		public const int IMAGEINDEX_ACTIVE_WITHFLAG = 13;
		public const int IMAGEINDEX_CERTIFIED_WITHERRORS_WITHFLAG = 14;
		public const int IMAGEINDEX_PENDINGCERTIFICATION_WITHFLAG = 15;
		public const int IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG = 16;
		public const int IMAGEINDEX_DIRTY_WITHFLAG = 17;
		public const int IMAGEINDEX_CERTIFIED_WITHFLAG = 18;
		public const int IMAGEINDEX_DIRTY_WITHERRORS_WITHFLAG = 19;
		public const int IMAGEINDEX_ENGINEERING = 20;
		public const int IMAGEINDEX_CANCELED = 21;
		public const int IMAGEINDEX_PENDINGORDER = 22;
		public const int IMAGEINDEX_ORDERHELD = 23;
		public const int IMAGEINDEX_PENDINGCREDITHOLD = 24;
		public const int IMAGEINDEX_PENDINGPREPAYNUMBER = 25;
		public const int IMAGEINDEX_CONTRACTED = 26;
		public const int IMAGEINDEX_BOOKED = 27;
		public const int IMAGEINDEX_RETURN = 28;
		public const int IMAGEINDEX_CREDIT = 29;
		public const int IMAGEINDEX_PENDINGBOOKED = 30;
		public const int IMAGEINDEX_CONTRACT_ADJUSTMENT = 31;
		public const int IMAGEINDEX_QUOTETEMPLATE = 32;
		public const int IMAGEINDEX_PENDINGVERIFICATION = 33;
		public const int IMAGEINDEX_VERIFIED = 34;
		public const int IMAGEINDEX_SERVICEORDER = 35;
		public const int IMAGEINDEX_ARCHIVED = 36;
		public const int IMAGEINDEX_ARCHIVED_QUOTE = 37;
		public const int IMAGEINDEX_SHIPPED = 38;
		public const int IMAGEINDEX_INVOICED = 39;
		public const int IMAGEINDEX_SERVICEORDER_ORDERED = 40;
		public const int IMAGEINDEX_PENDINGLEADTIME = 41;
		public const int IMAGEINDEX_SERVICEORDERINVOICE = 42;
		#endregion

		#region Shared methods
		/// <summary>
		/// Win32 SendMessage, used by SetTooltipDelay to reach a tree view's own tooltip control.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("user32.dll", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
		private static extern IntPtr SendMessage(IntPtr hWnd, Int32 msg, Int32 wParam, Int32 lParam);

		/// <summary>
		/// Walks the quotes in order and collects the line item masters whose IDs are in limIDs,
		/// stopping after the first quote that has any match. For example, with quotes A (no
		/// match), B (two matches) and C (one match), it returns B's two items, sets quoteWithLIMs
		/// to B, and never reads C. A null or empty quote list gives an empty list and a null
		/// quote. LineItemMasters must be an ArrayList at run time, or the cast throws.
		/// </summary>
		public static List<clsLineItemMaster> GetLineItemMasters(List<clsQuotation> quotes, List<Guid> limIDs, out clsQuotation quoteWithLIMs)
		{
			List<clsLineItemMaster> limList = new List<clsLineItemMaster>();
			quoteWithLIMs = null;
			if (quotes != null && quotes.Count > 0)
			{
				foreach (clsQuotation quote in quotes)
				{
					foreach (clsLineItemMaster lim in (ArrayList)quote.LineItemMasters)
					{
						if (limIDs.Contains(lim.LineItemMasterID))
						{
							quoteWithLIMs = quote;
							limList.Add(lim);
						}
					}

					// Matches in later quotes are ignored once one quote has supplied any.
					if (quoteWithLIMs != null)
						break;
				}
			}

			return limList;
		}

		/// <summary>
		/// Stops at the first contract-adjusted line; an empty list gives false.
		/// </summary>
		public static bool ContractAdjustedLineInList(List<clsLineItemMaster> lineItemMasters)
		{
			bool contractAdjustIncluded = false;
			foreach (clsLineItemMaster lim in lineItemMasters)
			{
				if (lim.ContractAdjustment)
				{
					contractAdjustIncluded = true;
					break;
				}
			}

			return contractAdjustIncluded;
		}

		/// <summary>
		/// Gets the image index for a quote based on its aggregate status (but ONLY if showAggregateQuoteStatuses = true)
		/// </summary>
		/// <param name="IsExternalUser"></param>
		/// <param name="QuoteStatus"></param>
		/// <param name="ChildType"></param>
		/// <param name="QuoteErrors"></param>
		/// <param name="IsDirty"></param>
		/// <param name="HasNoManufacturerLines"></param>
		/// <param name="manufacturingStatus">ONLY inspect and use if showAggregateQuoteStatuses = true</param>
		/// <param name="showAggregateQuoteStatuses"></param>
		/// <returns></returns>
		public static int GetImageIndex(bool IsExternalUser,
			QuoteStatus QuoteStatus,
			ChildQuoteTypes ChildType, QuoteErrors QuoteErrors, QuoteFlags QuoteFlags,
			bool IsDirty, bool HasNoManufacturerLines, ScheduledStatus manufacturingStatus,
			bool showAggregateQuoteStatuses)
		{
			// Child quote types are checked first and override the status entirely; only ordinary
			// quotes fall through to the status switch. Every path below assigns one of the
			// constants, so -1 is never returned.
			int retVal = -1;

			bool isError = !(QuoteErrors == QuoteErrors.None);
			bool isFlagged = !(QuoteFlags == QuoteFlags.None);

			#region Child Types
			bool childImageSelected = true;

			switch (ChildType)
			{
				case ChildQuoteTypes.Return:
					retVal = IMAGEINDEX_RETURN;
					break;
				case ChildQuoteTypes.Credit:
					retVal = IMAGEINDEX_CREDIT;
					break;
				case ChildQuoteTypes.ContractAdjustment:
					retVal = IMAGEINDEX_CONTRACT_ADJUSTMENT;
					break;
				// Service orders read manufacturingStatus here whatever showAggregateQuoteStatuses
				// says: ordered and invoiced gives 42, ordered otherwise gives 40, and any other
				// status gives 35.
				case ChildQuoteTypes.ServiceOrder:
					if (QuoteStatus == QuoteStatus.Ordered)
					{
						if (manufacturingStatus == ScheduledStatus.Invoiced)
						{
							retVal = IMAGEINDEX_SERVICEORDERINVOICE;
						}
						else
						{
							retVal = IMAGEINDEX_SERVICEORDER_ORDERED;
						}
					}
					else
					{
						retVal = IMAGEINDEX_SERVICEORDER;
					}
					break;
				case ChildQuoteTypes.Archived:
					retVal = IMAGEINDEX_ARCHIVED_QUOTE;
					break;
				default:
					childImageSelected = false;
					break;
			}
			#endregion

			if (childImageSelected) return retVal;

			switch (QuoteStatus)
			{
				#region Active (4 combinations)
				// The open status (None), shown as Active, shares its branch with default, so any status
				// not listed below is drawn like an Active quote rather than returning -1.
				case QuoteStatus.None:
				default:
					// Tests run in the order error, flag, then dirty. Error, flagged and dirty
					// gives DIRTY_WITHERRORS_WITHFLAG (19); no error, dirty and unflagged gives
					// DIRTY (11).
					if (isError)
					{
						if (isFlagged)
						{
							if (IsDirty)
								retVal = IMAGEINDEX_DIRTY_WITHERRORS_WITHFLAG;
							else
								retVal = IMAGEINDEX_ACTIVE_WITHERRORS_WITHFLAG;
						}
						else
						{
							if (IsDirty)
								retVal = IMAGEINDEX_DIRTY_WITHERRORS;
							else
								retVal = IMAGEINDEX_ACTIVE_WITHERRORS;
						}
					}
					else
					{
						if (IsDirty)
						{
							if (isFlagged)
								retVal = IMAGEINDEX_DIRTY_WITHFLAG;
							else
								retVal = IMAGEINDEX_DIRTY;
						}
						else
						{
							if (isFlagged)
								retVal = IMAGEINDEX_ACTIVE_WITHFLAG;
							else
								retVal = IMAGEINDEX_ACTIVE;
						}
					}
					break;
				#endregion

				// Certified quotes ignore the dirty state and pick among four images by error and
				// flag.
				case QuoteStatus.Certified:
					if (isError)
					{
						if (isFlagged)
							retVal = IMAGEINDEX_CERTIFIED_WITHERRORS_WITHFLAG;
						else
							retVal = IMAGEINDEX_CERTIFIED_WITHERRORS;
					}
					else
					{
						if (isFlagged)
							retVal = IMAGEINDEX_CERTIFIED_WITHFLAG;
						else
							retVal = IMAGEINDEX_CERTIFIED;
					}
					break;
				case QuoteStatus.Ordered:
					// Errors win over everything else, and flags and dirty state are ignored.
					// Manufacturing states count only when aggregates are shown: Ordered, no
					// error, aggregates on and Shipped gives 38, while aggregates off gives
					// ORDERED (5).
					if (isError)
					{
						retVal = IMAGEINDEX_ORDERED_WITHERRORS;
					}
					else
					{
						if (showAggregateQuoteStatuses && manufacturingStatus == ScheduledStatus.Shipped)
						{
							retVal = IMAGEINDEX_SHIPPED;
						}
						else if (showAggregateQuoteStatuses && manufacturingStatus == ScheduledStatus.Invoiced)
						{
							retVal = IMAGEINDEX_INVOICED;
						}
						else if (showAggregateQuoteStatuses && manufacturingStatus == ScheduledStatus.Cancelled)
						{
							retVal = IMAGEINDEX_CANCELED;
						}
						else
						{
							retVal = IMAGEINDEX_ORDERED;
						}
					}
					break;
				case QuoteStatus.PendingOrder:
					retVal = IMAGEINDEX_PENDINGORDER;
					break;
				case QuoteStatus.OrderHeld:
					retVal = IMAGEINDEX_ORDERHELD;
					break;
				case QuoteStatus.PendingCreditHold:
					retVal = IMAGEINDEX_PENDINGCREDITHOLD;
					break;
				case QuoteStatus.PendingPrePayNumber:
					retVal = IMAGEINDEX_PENDINGPREPAYNUMBER;
					break;
				case QuoteStatus.Canceled:
					retVal = IMAGEINDEX_CANCELED;
					break;
				case QuoteStatus.PendingCertification:
					if (isError)
					{
						// With errors, a pending certification is drawn like a certified one, so a
						// flagged one with errors becomes CERTIFIED_WITHERRORS_WITHFLAG (14).
						goto case QuoteStatus.Certified;
					}
					else
					{
						// always show the withFlag image when a quote is pending certification
						if (isFlagged)
							retVal = IMAGEINDEX_PENDINGCERTIFICATION_WITHFLAG;
						else
							retVal = IMAGEINDEX_PENDINGCERTIFICATION;
					}
					break;
				case QuoteStatus.PendingOrderProcessing:
				case QuoteStatus.OrderProcessing:
				case QuoteStatus.PendingOrderSubmission:
				case QuoteStatus.OrderSubmitted:
				case QuoteStatus.OrderAcknowledged:
				case QuoteStatus.PendingOrderConfirmation:
					if (isError)
					{
						// isError is true on this path, so the Ordered case always lands on
						// ORDERED_WITHERRORS.
						goto case QuoteStatus.Ordered;
					}
					else
					{
						retVal = IMAGEINDEX_PENDINGORDER_PROCESSING;
					}
					break;
				case QuoteStatus.Engineering:
					retVal = IMAGEINDEX_ENGINEERING;
					break;
				case QuoteStatus.Contracted:
					if (isError)
					{
						// Contracted, Booked and PendingBooked quotes with errors reuse the
						// Active images, so dirty and flag state still pick among the four error
						// variants.
						goto case QuoteStatus.None;
					}
					else
					{
						retVal = IMAGEINDEX_CONTRACTED;
					}
					break;
				case QuoteStatus.Booked:
					if (isError)
					{
						goto case QuoteStatus.None;
					}
					else
					{
						// A booked quote with no manufacturer lines is drawn with the Ordered
						// image instead of Booked.
						if (HasNoManufacturerLines)
						{
							retVal = IMAGEINDEX_ORDERED;
						}
						else
						{
							retVal = IMAGEINDEX_BOOKED;
						}
					}
					break;
				case QuoteStatus.PendingBooked:
					if (isError)
					{
						goto case QuoteStatus.None;
					}
					else
					{
						retVal = IMAGEINDEX_PENDINGBOOKED;
					}
					break;
				case QuoteStatus.QuoteTemplate:
					retVal = IMAGEINDEX_QUOTETEMPLATE;
					break;
				// Pending verification and pending reverification share one image.
				case QuoteStatus.PendingVerification:
				case QuoteStatus.PendingReverification:
					retVal = IMAGEINDEX_PENDINGVERIFICATION;
					break;
				case QuoteStatus.Verified:
					retVal = IMAGEINDEX_VERIFIED;
					break;
				case QuoteStatus.PendingLeadTime:
					retVal = IMAGEINDEX_PENDINGLEADTIME;
					break;
			}
			return retVal;
		}

		/// <summary>
		/// Method encapsulates calculations for users to see if they can delete a quote
		/// </summary>
		/// <param name="QuoteStatus"></param>
		/// <param name="User"></param>
		/// <param name="IsReadOnly"></param>
		/// <returns>Whether or not the popup menu item for delete should be visible</returns>
		public static bool DeleteIsAvailableForQuote(QuoteStatus QuoteStatus, clsUser User, bool IsReadOnly)
		{
			// Reads User.Manufacturer before any check, so User must not be null.
			bool isUserManufacturer = User.Manufacturer;

			// Read-only quotes can never be deleted by manufacturer users, except in
			// VerificationRequested status, which then falls to the default branch.
			if (IsReadOnly && isUserManufacturer && QuoteStatus != QuoteStatus.VerificationRequested)
				return false;

			bool retVal = false;
			switch (QuoteStatus)
			{
				case QuoteStatus.Canceled:
				case QuoteStatus.PendingVerification:
					retVal = !isUserManufacturer;
					break;
				case QuoteStatus.Ordered:
					// Ordered quotes need a non-manufacturer user or the
					// AllowInternalUsersToDeleteOrders right, and the CannotDeleteOrders right
					// blocks deletion in every case.
					retVal = (!isUserManufacturer || User.ValidateSecurity("AllowInternalUsersToDeleteOrders")) && !User.ValidateSecurity("CannotDeleteOrders");
					break;
				default:
					retVal = true;
					break;
			}

			// User Security check for specific statuses
			if (!retVal)
				if (User.ValidateSecurity("CanDeleteQuoteStatus" + QuoteStatus.ToString()))
					retVal = true;
			// The deny check runs last, so a "CannotDeleteQuoteStatus" + status right, for example
			// CannotDeleteQuoteStatusOrdered, overrides both the defaults and a
			// "CanDeleteQuoteStatus" grant.
			if (retVal)
			{
				if (User.ValidateSecurity("CannotDeleteQuoteStatus" + QuoteStatus.ToString()))
					retVal = false;
			}

			return retVal;
		}

		public static bool ProjectInfoIsAvailableForThisNode(clsUser user, clsApplicationConfiguration appConfig, ZALDETIAProjectTreeNodeType nodeType)
		{
			// Both the configuration switch and the ShowProjectTab right are needed, and even then
			// only quote-name and project-name nodes qualify.
			bool retVal = (appConfig.UseProjectLevelData && user.ValidateSecurity("ShowProjectTab"));
			// ok lets be selective about which records show it:
			if (nodeType != ZALDETIAProjectTreeNodeType.QuoteName && nodeType != ZALDETIAProjectTreeNodeType.ProjectName)
				retVal = false;

			return retVal;
		}

		public static string GetToolTipForQuoteNode(ProjectControlNodeStruct quoteNodeData,
			clsUser currentUser,
			bool showAggregateQuoteStatuses,
			string projectTreeToolTip,
			clsApplicationObject oAO)
		{
			// A null node gives an empty string. Otherwise each comma-separated setting item
			// becomes one line, chosen by the key it starts with. An optional "|Label" suffix
			// replaces the default label. For example, "QuoteNumber,Status|State" gives "<singular
			// quote name> Number: 123" and "State: Active". An item that matches no key still adds
			// a line break when earlier text exists.
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			if (quoteNodeData != null)
			{
				foreach (string item in System.Text.RegularExpressions.Regex.Split(projectTreeToolTip, ","))
				{
					if (sb.Length > 0)
						sb.AppendLine();

					if (item.StartsWith("QuoteNumber"))
					{
						string displayName = GetTTDisplayNameOverride("Quote Number", item);
						// The configured singular quote name replaces the label whenever it is
						// still "Quote Number", including when the override itself is exactly that
						// text.
						if (displayName == "Quote Number")
							displayName = oAO.AppConfig.SystemNameRetailQuoteSingularCaps + " Number";

						sb.AppendFormat("{0}: {1}", displayName, quoteNodeData.QuoteNumber);
					}
					else if (item.StartsWith("Status"))
					{
						// With aggregates shown, Shipped or Invoiced manufacturing status replaces
						// the quote status; otherwise the None status is shown as "Active".
						if (showAggregateQuoteStatuses &&
							(quoteNodeData.ManufacturingStatus == ScheduledStatus.Shipped
							|| quoteNodeData.ManufacturingStatus == ScheduledStatus.Invoiced))
						{
							sb.AppendFormat("{0}: {1}", GetTTDisplayNameOverride("Status", item),
								quoteNodeData.ManufacturingStatus);
						}
						else
							sb.AppendFormat("{0}: {1}", GetTTDisplayNameOverride("Status", item),
								quoteNodeData.Status == QuoteStatus.None ? "Active" : quoteNodeData.Status.ToString());
					}
					else if (item.StartsWith("CreationDate"))
					{
						// {1:d} is the short date pattern and {1:C} the currency format of the
						// current culture.
						sb.AppendFormat("{0}: {1:d}", GetTTDisplayNameOverride("Created", item),
							quoteNodeData.QuoteLimitedInfo.CreationDate);
					}
					else if (item.StartsWith("TotalDealerPrice"))
					{
						// For TwoStep users on sales orders, the dealer price item shows
						// TotalTwoStepPrice under a "TwoStep Price" label.
						if (currentUser.ValidateSecurity("TwoStep") && quoteNodeData.QuoteLimitedInfo.QuoteType == QuoteTypes.SalesOrder)
							sb.AppendFormat("{0}: {1:C}", GetTTDisplayNameOverride("TwoStep Price", item),
								quoteNodeData.QuoteLimitedInfo.TotalTwoStepPrice);
						else
							sb.AppendFormat("{0}: {1:C}", GetTTDisplayNameOverride("Dealer Price", item),
								quoteNodeData.QuoteLimitedInfo.TotalDealerPrice);
					}
					else if (item.StartsWith("TotalCustomerPrice"))
					{
						// Here the condition is reversed: users without TwoStep see
						// TotalTwoStepPrice on sales orders, and everyone else sees
						// TotalCustomerPrice.
						if (!currentUser.ValidateSecurity("TwoStep") && quoteNodeData.QuoteLimitedInfo.QuoteType == QuoteTypes.SalesOrder)
							sb.AppendFormat("{0}: {1:C}", GetTTDisplayNameOverride("Total Price", item),
								quoteNodeData.QuoteLimitedInfo.TotalTwoStepPrice);
						else
							sb.AppendFormat("{0}: {1:C}", GetTTDisplayNameOverride("Total Price", item),
								quoteNodeData.QuoteLimitedInfo.TotalCustomerPrice);
					}
					else if (item.StartsWith("PONumber"))
						sb.AppendFormat("{0}: {1}", GetTTDisplayNameOverride("PONumber", item), quoteNodeData.QuoteLimitedInfo.PONumber);
				}
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns the text between the first and second pipe, so "Status|State" gives "State" and
		/// "Status|" gives an empty label; text with no pipe keeps the default.
		/// </summary>
		private static string GetTTDisplayNameOverride(string defaultDisplayName, string ttConfigSetting)
		{
			if (ttConfigSetting.Contains("|")) return Regex.Split(ttConfigSetting, "\\|")[1];
			return defaultDisplayName;
		}

		/// <summary>
		/// Converts seconds to milliseconds, so 5 becomes 5000. The int multiply wraps past about
		/// 2,147,483 seconds.
		/// </summary>
		public static void SetTooltipDelay(TreeView treeViewControl, int durationToDisplayInSeconds)
		{
			int numberOfMilliSeconds = durationToDisplayInSeconds * 1000;

			const Int32 TVM_GETTOOLTIPS = 4377;
			const int TTM_SETDELAYTIME = 1027;
			const int TTDT_AUTOPOP = 2;

			// TVM_GETTOOLTIPS asks the tree for its built-in tooltip window. Reading Handle
			// creates the tree's window if it does not exist yet, and a zero result means the tree
			// has no tooltip control.
			IntPtr toolTipWindowHandle = SendMessage(treeViewControl.Handle, TVM_GETTOOLTIPS, 0, 0);
			if (toolTipWindowHandle != IntPtr.Zero)
			{
				// Sets the tooltip "Auto Pop" or "delay to display tooltip" timeout to the requested number of milliseconds
				SendMessage(toolTipWindowHandle, TTM_SETDELAYTIME, TTDT_AUTOPOP, numberOfMilliSeconds);
			}
		}

		/// <summary>
		/// Only quote-name nodes get the Quote menu type; every other node type gets the tree-level
		/// menu.
		/// </summary>
		public static CustomProjectControlMenuItemType ConvertContextMenuItemType(ZALDETIAProjectTreeNodeType inputType)
		{
			CustomProjectControlMenuItemType retVal = CustomProjectControlMenuItemType.ProjectControlTree;

			switch (inputType)
			{
				case ZALDETIAProjectTreeNodeType.QuoteName:
					retVal = CustomProjectControlMenuItemType.Quote;
					break;
			}

			return retVal;
		}

		/// <summary>
		/// The grid counterpart: only the quote-number column maps to Quote.
		/// </summary>
		public static CustomProjectControlMenuItemType ConvertContextMenuItemType(CenterpointProjectGridFields inputType)
		{
			CustomProjectControlMenuItemType retVal = CustomProjectControlMenuItemType.ProjectControlTree;

			switch (inputType)
			{
				case CenterpointProjectGridFields.QuoteNumber:
					retVal = CustomProjectControlMenuItemType.Quote;
					break;
			}

			return retVal;
		}
		#endregion
	}

	/// <summary>
	/// Every field is static, so only one tooltip and one pending timer exist across all attached
	/// grids.
	/// </summary>
	internal class ToolTipManager
	{
		/// <summary>
		/// Created once when the class is first used, then repositioned and reused for every
		/// tooltip.
		/// </summary>
		private static ToolTipForm fToolTipForm = new ToolTipForm();
		private static bool fToolTipIsActive = false;
		/// <summary>
		/// Replaced by each AttachToolTip call, so the last grid attached decides the columns for
		/// all grids. It must be non-null before the timer fires.
		/// </summary>
		private static List<CenterpointProjectGridFields> m_alFieldsThatNeedSpecialToolTips;
		
		#region Event handlers for the grid
		/// <summary>
		/// Attaches the event handlers for a given grid.
		/// Set fieldsThatNeedSpecialToolTip to the list of fields that should have tooltips
		/// if the text is being cut-off.
		/// </summary>
		public static void AttachToolTip(iGrid grid, List<CenterpointProjectGridFields> fieldsThatNeedSpecialToolTips)
		{
			m_alFieldsThatNeedSpecialToolTips = fieldsThatNeedSpecialToolTips;
			grid.CellMouseEnter += new iGCellMouseEnterLeaveEventHandler(fGrid_CellMouseEnter);
			grid.CellMouseMove += new iGCellMouseMoveEventHandler(fGrid_CellMouseMove);
			grid.CellMouseLeave += new iGCellMouseEnterLeaveEventHandler(fGrid_CellMouseLeave);
		}

		/// <summary>
		/// Removes the event handlers for a given grid.
		/// </summary>
		/// <param name="grid"></param>
		public static void RemoveToolTip(iGrid grid)
		{
			// Removal with new delegate instances works because delegates to the same static
			// method compare equal.
			grid.CellMouseEnter -= new iGCellMouseEnterLeaveEventHandler(fGrid_CellMouseEnter);
			grid.CellMouseMove -= new iGCellMouseMoveEventHandler(fGrid_CellMouseMove);
			grid.CellMouseLeave -= new iGCellMouseEnterLeaveEventHandler(fGrid_CellMouseLeave);
		}

		public static List<CenterpointProjectGridFields> FieldListForToolTips
		{
			get { return m_alFieldsThatNeedSpecialToolTips; }
			set { m_alFieldsThatNeedSpecialToolTips = value; }
		}

		private static void fGrid_CellMouseEnter(object sender, iGCellMouseEnterLeaveEventArgs e)
		{
			// Does nothing if a timer is already pending.
			StartToolTipTimer(sender as iGrid);
		}

		private static void fGrid_CellMouseMove(object sender, iGCellMouseMoveEventArgs e)
		{
			// Moving restarts the full 200 ms wait, so the tooltip appears only after the mouse
			// rests. Once the timer has fired, moves do nothing until the next cell enter.
			if (!fToolTipIsActive)
			{
				ResetToolTipTimer();
			}
		}

		private static void fGrid_CellMouseLeave(object sender, iGCellMouseEnterLeaveEventArgs e)
		{
			// Cancels any pending show as well as hiding a visible tooltip.
			StopToolTipTimer();
			HideToolTip();
		}
		#endregion

		private static void ShowToolTipIfNeeded(iGrid grid, iGCell cell)
		{
			// The cell currently being edited is skipped so the tooltip does not cover the editor.
			if (!(grid.CurCell != null && grid.IsEditing &&
					grid.CurCell.RowIndex == cell.RowIndex &&
					grid.CurCell.ColIndex == cell.ColIndex)
				)
			{
				// Obtain graphics and bounds of the cell
				Graphics gr = ((Control)grid).CreateGraphics();
				try
				{
					// If the column is in the list of cols that requires special tooltip handling
					if (m_alFieldsThatNeedSpecialToolTips.Contains((CenterpointProjectGridFields)Convert.ToInt32(cell.Col.Key)))
					{
						// We don't want to do anything for 99% of the fields (there isn't enough room to realistically worry about it)

						// Message to display - we always want to show part of the message, though. formatted by column:
						//  Status column: status description of quote/project, image contains additional descriptors, too
						string text = null;
						// Column keys must be integers matching CenterpointProjectGridFields, and
						// only the quote status column produces text; any other listed column ends
						// in HideToolTip.
						if ((CenterpointProjectGridFields)Convert.ToInt32(cell.Col.Key) == CenterpointProjectGridFields.QuoteStatus)
							text = ProjectControlGridHelpers.ConvertImageIndexToQuoteStatus(cell.ImageIndex, iGDragDropManager.ProgrammingPoints);
						if (text != null)
						{
							// Calculate the location of the tooltip - just at the top-left corner of the cell, don't go beyond the screen
							System.Drawing.Rectangle loc = cell.Bounds;
							// Offsets one pixel up and left, then converts to screen coordinates,
							// because the tooltip is a top-level window.
							System.Drawing.Point pt = new System.Drawing.Point(loc.X - 1, loc.Y - 1);
							pt = ((Control)grid).PointToScreen(pt);
							fToolTipIsActive = true;
							fToolTipForm.ShowAsToolTip(pt, text);
							// Returning here skips the HideToolTip call below.
							return;
						}
					}
				}
				finally
				{
					gr.Dispose(); ;
				}
			}

			HideToolTip();
		}

		private static void HideToolTip()
		{
			fToolTipIsActive = false;
			fToolTipForm.HideAsToolTip();
		}

		/// <summary>
		/// A Windows Forms timer, so Tick runs on the UI thread and can touch the grid and form
		/// directly.
		/// </summary>
		private static Timer fToolTipTimer = null;

		/// <summary>
		/// The grid that the pending timer will query; it is set and cleared together with the
		/// timer.
		/// </summary>
		private static iGrid fToolTipTimerGrid = null;

		private static void StopToolTipTimer()
		{
			if (fToolTipTimer != null)
			{
				fToolTipTimer.Dispose();
				fToolTipTimer = null;
				fToolTipTimerGrid = null;
			}
		}

		private static void ResetToolTipTimer()
		{
			// A null grid means no timer is pending, so nothing restarts.
			if (fToolTipTimerGrid != null)
			{
				iGrid grid = fToolTipTimerGrid;
				StopToolTipTimer();
				StartToolTipTimer(grid);
			}
		}

		private static void StartToolTipTimer(iGrid grid)
		{
			if (fToolTipTimer == null)
			{
				fToolTipTimerGrid = grid;
				fToolTipTimer = new Timer();
				// Milliseconds the mouse must rest before the tooltip check runs.
				fToolTipTimer.Interval = 200;
				fToolTipTimer.Tick += new EventHandler(ToolTipTimer_Tick);
				fToolTipTimer.Start();
			}
		}

		private static void ToolTipTimer_Tick(object sender, EventArgs e)
		{
			// The timer is one-shot: it checks once, then stops itself.
			if (fToolTipTimer != null)
			{
				// Find cell from the mouse position, skipping MouseOver test, that may not
				// complete because of the tooltip activation.
				System.Drawing.Point pt = Control.MousePosition;
				pt = ((Control)fToolTipTimerGrid).PointToClient(pt);
				iGCell cell = fToolTipTimerGrid.Cells.FromPoint(pt.X, pt.Y);
				if (cell != null)
					ShowToolTipIfNeeded(fToolTipTimerGrid, cell);

				StopToolTipTimer();
			}
		}

		#region ToolTipForm
		/// <summary>
		/// Borderless top-level form drawn by hand, used as a tooltip that never takes focus.
		/// </summary>
		private class ToolTipForm : Form
		{
			#region Win32

			private const int CS_VREDRAW = 0x1;
			private const int CS_HREDRAW = 0x2;
			private const int WS_EX_NOACTIVATE = 0x08000000;
			private const int WS_EX_TOPMOST = 0x8;

			private const int WM_NCHITTEST = 0x84;
			private const int HTTRANSPARENT = -1;

			private const int SW_SHOWNOACTIVATE = 4;
			private const int SW_HIDE = 0;

			private const int CS_DROPSHADOW = 0x00020000;

			[System.Runtime.InteropServices.DllImport("user32")]
			private static extern int ShowWindow(IntPtr hWnd, int nCmdShow);
			#endregion

			public ToolTipForm()
				: base()
			{
				BackColor = System.Drawing.SystemColors.Info;
				StartPosition = System.Windows.Forms.FormStartPosition.Manual;
				FormBorderStyle = FormBorderStyle.None;
			}

			protected override CreateParams CreateParams
			{
				get
				{
					// Style 0 gives no caption or border. WS_EX_NOACTIVATE keeps focus in the
					// grid, and WS_EX_TOPMOST keeps the form above other windows. The drop shadow
					// is requested only on OS version 5.1 or later.
					CreateParams retVal = base.CreateParams;
					retVal.Style = 0;
					retVal.ExStyle = WS_EX_NOACTIVATE | WS_EX_TOPMOST;
					if (Environment.OSVersion.Version.CompareTo(new Version(5, 1)) >= 0)
						retVal.ClassStyle = CS_DROPSHADOW | CS_VREDRAW | CS_HREDRAW;
					else
						retVal.ClassStyle = CS_VREDRAW | CS_HREDRAW;
					retVal.Parent = IntPtr.Zero;
					return retVal;
				}
			}

			protected override void WndProc(ref Message m)
			{
				// Answer HTTRANSPARENT to WM_NCHITTEST so mouse hits pass through the tooltip
				if (m.Msg == WM_NCHITTEST)
				{
					// Lets the grid keep getting mouse moves and leaves while the pointer is over
					// the tooltip.
					m.Result = (IntPtr)HTTRANSPARENT;
					return;
				}
				base.WndProc(ref m);
			}

			protected override void OnPaint(PaintEventArgs e)
			{
				// Text is drawn at (1,1), inside the one-pixel border; that border is why
				// ShowAsToolTip adds 2 to each dimension.
				if (Text.Length > 0)
				{
					Brush fr = new SolidBrush(ForeColor);
					e.Graphics.DrawString(this.Text, this.Font, fr, new PointF(1, 1));
					fr.Dispose();
				}
				e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, 0, 0, this.ClientRectangle.Width - 1, this.ClientRectangle.Height - 1);
			}

			public void ShowAsToolTip(System.Drawing.Point location, string text)
			{
				Size TextSize = new Size(0, 0);
				Graphics gr = this.CreateGraphics();
				try
				{
					// Size.Ceiling rounds the measured text up, so the last glyph is never
					// clipped.
					TextSize = Size.Ceiling(gr.MeasureString(text, this.Font));
					TextSize.Width += 2;
					TextSize.Height += 2;
					this.Size = TextSize;
				}
				finally
				{
					gr.Dispose();
				}

				// Make sure the tooltip is completelly visible onscreen
				System.Drawing.Rectangle workingArea = System.Windows.Forms.Screen.GetWorkingArea(location);
				// Clamps the tooltip into the working area of the screen containing the point. For
				// example, with an area from 0 to 1920, X 1850 and width 100, X becomes 1820. The
				// top edge is checked after the bottom, so it wins when the tooltip is taller than
				// the area.
				if (location.X + TextSize.Width > workingArea.X + workingArea.Width)
					location.X = workingArea.X + workingArea.Width - TextSize.Width;
				else if (location.X < workingArea.X)
					location.X = workingArea.X;
				if (location.Y + TextSize.Height > workingArea.Y + workingArea.Height)
					location.Y = workingArea.Y + workingArea.Height - TextSize.Height;
				if (location.Y < workingArea.Y)
					location.Y = workingArea.Y;

				// Place the tooltip and set its text
				this.Location = location;
				// Text drives OnPaint, so it is set before the window is shown.
				this.Text = text;

				// Ensure Handle is created
				if (!this.IsHandleCreated)
					this.CreateControl();
				// Display tooltip window
				ShowWindow(Handle, SW_SHOWNOACTIVATE);
			}

			/// <summary>
			/// Reading Handle creates the window if needed, so hiding works even before the first
			/// show.
			/// </summary>
			public void HideAsToolTip()
			{
				ShowWindow(Handle, SW_HIDE);
			}
		}
		#endregion
	}
}
