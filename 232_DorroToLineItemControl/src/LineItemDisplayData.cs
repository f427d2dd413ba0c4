using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Collections;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.DealerVendor;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using static DorroTo.RenderControl.Primes.DrawRegion;
using WeltaRia.ProgrammingPoints;
using Image = System.Windows.Controls.Image;

namespace DorroTo.LineItemControl
{
	/// <summary>
	/// Data Class that holds the display data for a particular LineItem or LineItemMaster
	/// </summary>
	public class LineItemDisplayData
	{
		#region Public Fields

		/// <summary>
		///     Parent user control
		/// </summary>
		public UserControl Parent { get; set; }

		/// <summary>
		///     LineItem being displayed
		/// </summary>
		public clsLineItem LineItem { get; private set; }

		/// <summary>
		///     LineItemMaster being displayed
		/// </summary>
		public clsLineItemMaster LineItemMaster { get; private set; }

		/// <summary>
		///     A flag that tells the control if the current data is fully selected via code.  false = clicked on by the user
		/// </summary>
		public bool SelectedViaCode { get; set; }

        /// <summary>
        /// A flag that determines whether to use the two step price or not
        /// </summary>
        public bool UseTwoStepPrice { get; private set; }

        /// <summary>
        /// A flag that determines whether the line item is allowed to be dropped on
        /// </summary>
        public bool AllowDrop { get; private set; }

        /// <summary>
        /// A flag that determines if the current user is a two step user
        /// </summary>
        public bool TwoStepUser { get; private set; }

		/// <summary>
		///     Reference to the colors the line item is to be displayed as
		/// </summary>
		public LineItemStyle LineStyle { get; private set; }

		/// <summary>
		///     Any status that needs to be displayed in place of the control
		/// </summary>
		public LineItemDisplayStatus DisplayStatus { get; set; }

		/// <summary>
		///     Shared resources between all line items 
		/// </summary>
		public LineItemControlSharedResources SharedResources { get; set; }

		/// <summary>
		///     Reference to the classic listview item parent class.  Created by the WPFDisplayItemCell class
		/// </summary>
		public WPFLineItemControlListViewItem ParentListViewItem
		{
			get
			{
				return m_oParentListViewItem;
			}
		}

		/// <summary>
		///     Long description of the line
		/// </summary>
		public string LongDescription
		{
			get
			{
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null && LineItem.ExtraDataClass != null)
							return LineItem.ExtraDataClass.LongDescription;
						else
							return string.Empty;

					case LineItemDisplayType.LineItemMaster:
						return string.Empty;

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return LineItem.Description;

						if (LineItemMaster != null)
							return LineItemMaster.Description;

						return string.Empty;

					default:
						return string.Empty;
				}
			}
		}

		/// <summary>
		/// Helper function that sets up dependency properties when updating controls
		/// </summary>
		/// <param name="item"></param>
		public void SetupDependencyProperties(WPFLineItemControlListViewItem item)
		{
			// Here so that whenever we make a new Listview item, we either copy the information from the old 
			// class, or place it the the new one
			if (item != null)
				m_oParentListViewItem = item;

			// Flags are pushed onto the current or previously kept list view item, so a recycled
			// item shows this row's tree shape.
			if (m_oParentListViewItem != null)
			{
				m_oParentListViewItem.IsLineItem = IsLineItem;
				m_oParentListViewItem.IsLineItemMaster = IsLineItemMaster;
				m_oParentListViewItem.IsLineItemWithSiblings = IsLineItemWithSiblings;
				m_oParentListViewItem.IsLineItemMasterWithMultipleChildren = IsLineItemMasterWithMultipleChildren;
				m_oParentListViewItem.IsLineItemMasterWithMultipleVisibleChildren = IsLineItemMasterWithMultipleVisibleChildren;
				m_oParentListViewItem.IsLineItemLastVisualChild = IsLineItemLastVisualChild;
			}
		}

		/// <summary>
		///     If this line item master has multiple visible children
		/// </summary>
		public bool IsLineItemMasterWithMultipleVisibleChildren
		{
			get
			{
				// ShowFirstLIOnly collapses masters, so none count as having several children,
				// whether visible or not.
				if (LineItemMaster != null && !SharedResources.Settings.ShowFirstLIOnly)
				{
					if (LineItemMaster.LineItemCount() > 1 && LineItemMaster.ChildLineVisibleCount > 0)
					{
						return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		///     If this line item master has multiple children
		/// </summary>
		public bool IsLineItemMasterWithMultipleChildren
		{
			get
			{
				if (LineItemMaster != null && !SharedResources.Settings.ShowFirstLIOnly)
					if (LineItemMaster.LineItemCount() > 1)
						return true;

				return false;
			}
		}

		/// <summary>
		///     If this item is the last visual child of a parent line item master
		/// </summary>
		public bool IsLineItemLastVisualChild
		{
			get
			{
				if (IsLineItem && LineItemMaster != null)
				{
					return LineItemMaster.IsHighestVisibleLineNumber(LineItem.Number, true);
				}
				return false;
			}
		}

		/// <summary>
		///     If this line item has sibling line items
		/// </summary>
		public bool IsLineItemWithSiblings
		{
			get
			{
				if (IsLineItem && LineItemMaster != null)
				{
					if (LineItemMaster.LineItemCount() > 1)
						return true;
				}
				return false;
			}
		}

		/// <summary>
		///     If this is a line item master
		/// </summary>
		public bool IsLineItemMaster
		{
			get
			{
				if (DisplayType == LineItemDisplayType.LineItemMaster)
					return true;
				return false;
			}
		}

		/// <summary>
		///     If this is a line item
		/// </summary>
		public bool IsLineItem
		{
			get
			{
				if (DisplayType == LineItemDisplayType.LineItem)
					return true;
				return false;
			}
		}

		/// <summary>
		///     If this is a setup charge item
		/// </summary>
		public bool IsSetupCharge
		{
			get { return DisplayType == LineItemDisplayType.SetupCharge; }
		}

		#endregion

		#region Constructor and Destructor

		/// <summary>
		/// Constructor that generates the neccessary information in order to display the line item
		/// </summary>
		/// <param name="lineItemMaster"></param>
		/// <param name="lineItem"></param>
		/// <param name="displayType"></param>
		/// <param name="useTwoStepPrice"></param>
		/// <param name="twoStepUser"></param>
		/// <param name="itemStyle"></param>
		/// <param name="sharedResources"></param>
		/// <param name="allowDrop"></param>
		public LineItemDisplayData(clsLineItemMaster lineItemMaster, clsLineItem lineItem, LineItemDisplayType displayType, bool useTwoStepPrice, bool twoStepUser, LineItemStyle itemStyle, LineItemControlSharedResources sharedResources, bool allowDrop)
		{
			LineItem = lineItem;
			LineItemMaster = lineItemMaster;

			//// Get the display type from the given parameters
			DisplayType = displayType;

			UseTwoStepPrice = useTwoStepPrice;
			TwoStepUser = twoStepUser;

			// Get the style of which we are using to make the line
			LineStyle = itemStyle;

			// Get the shared info
			SharedResources = sharedResources;

			// Rows of CIM dealer masters never accept drops, whatever the caller asks for. Rows
			// without a master throw here.
			if (LineItemMaster.LineItemSourceType == LineItemSourceType.CIMDealer)
				AllowDrop = false;
			else
				AllowDrop = allowDrop;

			// Not used, but could be in the future
			DisplayStatus = LineItemDisplayStatus.OK;

			// Load the pricing class so we can display pricing
			m_oLineItemPricing = new LineItemPricing(LineItem, LineItemMaster, SharedResources.Settings);

			// Calculate the prices
			CalculatePrices();

			// Assume we don't have a blank image
			HasBlankImage = false;
		}

		/// <summary>
		/// Dispose of event handlers
		/// </summary>
		public void Dispose()
		{
			// The references are cleared first and the image stream is closed afterwards. The
			// parent control is disposed last, so it must not depend on these fields during its
			// own Dispose.
			LineItem = null;
			LineItemMaster = null;
			SharedResources = null;
			LineStyle = null;

			m_oParentListViewItem = null;

			if (m_oDisplayImage != null)
			{
				if (m_oDisplayImage.StreamSource != null)
				{
					m_oDisplayImage.StreamSource.Dispose();
				}
			}
			m_oDisplayImage = null;

			if (m_oLineItemPricing != null)
			{
				m_oLineItemPricing.Dispose();
				m_oLineItemPricing = null;
			}

			if (Parent != null)
			{
				((WPFLineItemDisplayControl)Parent).Dispose();
			}
		}

		/// <summary>
		/// Does virtual cleanup in the virtualized version
		/// </summary>
		public void VirtualizedItemCleanUp()
		{
		}

		#endregion

		#region Events

		/// <summary>
		///     When a button has been clicked and needs to pass the event to the person using the control
		/// </summary>
		public event LineItemButtonClickEventHandler LineItemButtonClick;

		/// <summary>
		///     When a icon has been clicked and needs to pass the event to the person using the control
		/// </summary>
		public event LineItemIconClickEventHandler LineItemIconClick;

		/// <summary>
		///     When the Line item wants to refresh itself on a line with no line item master
		/// </summary>
		public event RefreshLineEventHandler RefreshLine;

		/// <summary>
		///     When the Line item wants to refresh itself with line item master information
		/// </summary>
		public event RefreshChildLinesEventHandler RefreshParentLine;

		/// <summary>
		///     When the Line item wants to refresh itself and its child lines
		/// </summary>
		public event RefreshChildLinesEventHandler RefreshChildLines;

		/// <summary>
		///     When the control has been double clicked and needs to pass the event to the person using the control
		/// </summary>
		public event LineItemSelectedEventHandler LineItemDoubleClick;

		/// <summary>
		///     When the control has been single clicked and needs to pass the event to the person using the control
		/// </summary>
		public event LineItemUserSelectedEventHandler LineItemSingleClick;


		/// <summary>
		///     When the control has been right clicked and needs to pass the event to the person using the control
		/// </summary>
		public event LineItemSelectedEventHandler LineItemRightClick;

		/// <summary>
		///     When an edits takes place that results in a dirty condition being set on this line item
		/// </summary>
		public event LineItemSelectedEventHandler LineItemDirty;

		/// <summary>
		/// When the user is editing the text of a line item control and an event triggers
		/// </summary>
		public event LineItemEditEventHandler LineItemDataEdited;

		/// <summary>
		///     When the Parent data needs to set the allow drop event for all childs
		/// </summary>
		public event LineItemSetDragAndDropAllowedEventHandler DragAndDropAllowed;

		/// <summary>
		///     If something has been draggged over this control
		/// </summary>
		public event LineItemControlEnterEventHandler LineItemControlEnter;

		/// <summary>
		/// Handler that the user sets to turn off Drag Drop while editing.
		/// </summary>
		public event LineItemControlUserEditEventHandler LineItemControlDataEditEventInProgress;

		/// <summary>
		/// Handler that the user sets to turn off drag drop while editing.
		/// </summary>
		public event LineItemControlUserEditEventHandler LineItemControlDataEdit;

		/// <summary>
		///     When a foldout button has been clicked and needs to update the visible flag on the child line
		/// </summary>
		public event ChangeChildLineVisiblePropertyEventHandler ChangeChildLineVisibleProperty;

		#endregion

		#region Public Functions

		// Classic Versions that return values in a classic way
		#region Classic Versions

		/// <summary>
		/// Raises the dirty event once for this line
		/// </summary>
		public void SetDirty()
		{
			// Dirty is raised once per data object. Nothing resets the flag, so later edits raise
			// nothing new.
			if (LineItemDirty != null && !AlreadySetDirty)
			{
				LineItemDirty.Invoke(LineItemMaster, LineItem);
				AlreadySetDirty = true;
			}
		}

		/// <summary>
		/// Lets the user of the control know that a data edit has started or stopped
		/// </summary>
		/// <param name="editInProgress"></param>
		public void SetLineItemControlDataEdit(bool editInProgress)
		{
			if (LineItemControlDataEdit != null)
				LineItemControlDataEdit.Invoke(this, editInProgress);
		}

		/// <summary>
		/// Lets the user of the control know that an edit event is in progress
		/// </summary>
		/// <param name="eventInProgress"></param>
		public void SetLineItemControlDataEventInProgress(bool eventInProgress)
		{
			if (LineItemControlDataEditEventInProgress != null)
				LineItemControlDataEditEventInProgress.Invoke(this, eventInProgress);
		}

		/// <summary>
		/// Passes a button click on to the user of the control and refreshes after custom price forms
		/// </summary>
		/// <param name="buttonInformation"></param>
		public void ActivateButtonClick(CellInformationButtons buttonInformation)
		{
			if (LineItemButtonClick != null)
				LineItemButtonClick.Invoke(buttonInformation);

			// The custom price forms change prices, so prices are recalculated and the row is
			// refreshed without clearing its cells.
			switch (buttonInformation.ButtonType)
			{
				case ButtonTypes.DealerCustomPriceForm:
				case ButtonTypes.CustomerCustomPriceForm:
					RefreshAllInformation(false);
					break;
			}
		}

		/// <summary>
		/// Passes an edit of the line data on to the user of the control
		/// </summary>
		/// <param name="editType"></param>
		/// <param name="newData"></param>
		public void LineItemEdited(LineItemEditType editType, LineItemEditedData newData)
		{
			if (LineItemDataEdited != null)
				LineItemDataEdited.Invoke(LineItemMaster, LineItem, editType, newData);
		}

		/// <summary>
		/// Passes a double click on to the user of the control and refreshes the line
		/// </summary>
		public void ActivateMouseDoubleClick()
		{
			if (LineItemDoubleClick != null)
				LineItemDoubleClick.Invoke(LineItemMaster, LineItem);

			RefreshAllInformation(true);
		}

		/// <summary>
		/// Passes a right click on to the user of the control
		/// </summary>
		public void ActivateMouseRightClick()
		{
			if (LineItemRightClick != null)
				LineItemRightClick.Invoke(LineItemMaster, LineItem);
		}

		/// <summary>
		/// Passes an icon click on to the user of the control and refreshes the line
		/// </summary>
		/// <param name="iconInformation"></param>
		public void ActivateIconClick(IconInformation iconInformation)
		{
			if (LineItemIconClick != null)
				LineItemIconClick.Invoke(iconInformation);

			RefreshAllInformation(true);
		}

		/// <summary>
		/// Passes a drag enter on to the user of the control
		/// </summary>
		/// <param name="source"></param>
		/// <param name="e"></param>
		public void ControlDragEnter(object source, DragEventArgs e)
		{
			if (LineItemControlEnter != null)
				LineItemControlEnter.Invoke(source, e);
		}

		/// <summary>
		/// Turns drag and drop on
		/// </summary>
		public void EnableDragAndDrop()
		{
			if (DragAndDropAllowed != null)
				DragAndDropAllowed.Invoke(this, true);
		}

		/// <summary>
		/// Turns drag and drop off
		/// </summary>
		public void DisableDragAndDrop()
		{
			if (DragAndDropAllowed != null)
				DragAndDropAllowed.Invoke(this, false);
		}

		/// <summary>
		/// Changes the child lines visisble dep prop on the line item master, and invokes an event to let the control know to refresh the line item data
		/// </summary>
		public void ChangeChildLineVisibilty()
		{
			if (LineItemMaster == null)
				return;

			// Invoke the change visible event only if we have registered with it.  This should never be null
			if (ChangeChildLineVisibleProperty != null)
				ChangeChildLineVisibleProperty.Invoke(LineItemMaster);

			if (RefreshLine != null)
				RefreshLine.Invoke(false);
		}

		/// <summary>
		/// Refreshes all its own child lines with updated data
		/// </summary>
		/// <param name="clearExistingControls">if we should clear any current DisplayItemCells it has</param>
		public void RefreshAllChildLines(bool clearExistingControls)
		{
			if (LineItemMaster == null)
				return;

            // The event is invoked without a null check, so at least one handler must be attached
            // before this is called.
            RefreshChildLines(this, clearExistingControls);
		}

		/// <summary>
		/// Refreshes litself and the child lines
		/// </summary>
		/// <param name="clearExistingControls"></param>
		public void RefreshAllInformation(bool clearExistingControls)
		{
			// Rows without a master skip both the recalculation and the refresh.
			if (LineItemMaster == null)
				return;

			CalculatePrices();

            if (RefreshLine != null)
                RefreshLine.Invoke(clearExistingControls);
		}

		/// <summary>
		/// Refreshes the updated parent line
		/// </summary>
		/// <param name="clearExistingControls">if we should clear any current DisplayItemCells it has</param>
		public void RefreshThisParentLine(bool clearExistingControls)
		{
			if (LineItemMaster == null)
				return;

            if (RefreshParentLine != null)
				RefreshParentLine.Invoke(this, clearExistingControls);
		}

		/// <summary>
		/// Checks to see if allowing editing of the pricing screen is allowed
		/// </summary>
		/// <param name="type"> type of pricing screen to check for (Customer, Dealer, Manufacturer)</param>
		/// <returns></returns>
		public bool EditPriceScreenAllowed(LineItemPriceType type)
		{
			// Price screens need a line. A master-only row always returns false.
			if (LineItem == null && LineItemMaster == null)
				return false;

			clsLineItem relevantLineItem = LineItem;
			if (relevantLineItem == null)
				return false;

			if (LineItemMaster.LineItemSourceType == LineItemSourceType.CIMDealer)
				return false;

			if (relevantLineItem.LineItemSourceType == LineItemSourceType.CIMDealer)
				return false;

			if (LineTypeIsNotEditable(relevantLineItem, SharedResources.Settings.AppObject))
				return false;

			var priceType = LineItemDisplayPriceTypes.Unknown;

			bool allowEditing = false;

			switch (type)
			{
				case LineItemPriceType.Customer:
					// The customer price form is allowed for manufacturers, for users who may see
					// dealer pricing, or for quotes that show the customer price. In every case it
					// also needs CtrCustomPriceVisible and no contract adjustment.
					if (SharedResources.Settings.AppObject.User.Manufacturer ||
						!SharedResources.Settings.AppObject.User.ValidateSecurity("HideDealerPricing") ||
						SharedResources.Settings.Quote.MarkupType == MarkupTypes.DisplayCustomerPrice)
					{
						if (SharedResources.Settings.CtrCustomPriceVisible && LineItemMaster.ContractAdjustment == false)
							allowEditing = true;
					}

					priceType = LineItemDisplayPriceTypes.Customer;
					break;

				case LineItemPriceType.Dealer:
					if (SharedResources.Settings.DlrCustomPriceVisible && LineItemMaster.IsDealerVendorLine == false && LineItemMaster.ContractAdjustment == false)
						allowEditing = true;
					priceType = LineItemDisplayPriceTypes.Dealer;
					break;

				case LineItemPriceType.Manufacturer:
					// Allowing editing of pricing will never be set on the manufactuer priceing screen
					allowEditing = false;
					priceType = LineItemDisplayPriceTypes.Manufacturer;
					break;
			}

			// Check the programming point here
			LineItemControlAllowEditInfo param = new LineItemControlAllowEditInfo(
				SharedResources.Settings.AppObject,
				SharedResources.Settings.Quote,
				LineItemMaster,
				LineItem,
				LineItemDisplayColumns.LineItemControl,
				priceType,
				allowEditing);

			// The programming point may override the default computed here, just as it can in
			// AllowEdit. The Manufacturer "never editable" default can therefore still become
			// editable.
			allowEditing = SharedResources.Settings.ProgrammingPoints.LineItemControlAllowEdit(param);

			return allowEditing;
		}

		/// <summary>
		/// returns the pricing locatin of the given price type
		/// </summary>
		/// <param name="type"> the price type whose row location is requested</param>
		public int GetPriceRowLocation(LineItemPriceType type)
		{
			// Rows stack in the order manufacturer, dealer, customer, and hidden rows above take
			// no slot. For example, with the manufacturer row hidden and the dealer row shown, the
			// customer row is at index 1. The manufacturer row is always 0, even when it is
			// hidden.
			switch (type)
			{
				case LineItemPriceType.Manufacturer:
					return 0;

				case LineItemPriceType.Dealer:
					if (PriceRowIsVisible(LineItemPriceType.Manufacturer))
						return 1;
                    else
                        return 0;

				case LineItemPriceType.Customer:
					if (PriceRowIsVisible(LineItemPriceType.Manufacturer) && PriceRowIsVisible(LineItemPriceType.Dealer))
						return 2;
					else if (PriceRowIsVisible(LineItemPriceType.Manufacturer) || PriceRowIsVisible(LineItemPriceType.Dealer))
						return 1;
                    else
                        return 0;
			}
			// An unknown price type gives -1, which is not a valid row.
			return -1;
		}

		/// <summary>
		/// Returns if the given price rwo type is visible
		/// </summary>
		/// <param name="type"></param>
		/// <returns></returns>
		public bool PriceRowIsVisible(LineItemPriceType type)
		{
			switch (type)
			{
				case LineItemPriceType.Customer:
					// The HideCustomerPrice lookup is cached per row after its first call. A later
					// change to the client's setting is not seen until the row data is rebuilt.
					// CustomerPriceVisible, however, is read fresh each time.
					switch (m_eCustomerPriceRowVisible)
					{
						case VisibleFlag.Enabled:
							return SharedResources.Settings.CustomerPriceVisible;
						case VisibleFlag.Disabled:
							return false;
						case VisibleFlag.Unknown:
							bool HideCustomerPrice = SharedResources.Settings.AppObject.HideCustomerPrice(SharedResources.Settings.Quote.ClientID, true);
							if (HideCustomerPrice)
							{
								m_eCustomerPriceRowVisible = VisibleFlag.Disabled;
								return false;
							}
							else
							{
								m_eCustomerPriceRowVisible = VisibleFlag.Enabled;
								if (!SharedResources.Settings.CustomerPriceVisible)
									return false;
								return true;
							}
						default:
							return false;
					}

				case LineItemPriceType.Dealer:
					// Promotional or customer-only display hides the dealer and manufacturer rows
					// whatever their visibility settings say.
					if (SharedResources.Settings.ShowPromotionalCustomerPricing || SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl)
						return false;
					return SharedResources.Settings.DealerPriceVisible;

				case LineItemPriceType.Manufacturer:
					if (SharedResources.Settings.ShowPromotionalCustomerPricing || SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl)
						return false;
					return SharedResources.Settings.ManufacturerPriceVisible;
			}
			return false;
		}

		/// <summary>
		/// Returns if the list price row is visible
		/// </summary>
		/// <returns></returns>
		public bool ListPriceIsVisible()
		{
			return SharedResources.Settings.ListPriceVisible;
		}

		/// <summary>
		/// Returns the tooltip that has been selected for a given pricing type
		/// </summary>
		/// <param name="type"></param>
		public string GetPriceButtonToolTip(LineItemPriceType type)
		{
			string price = string.Empty;

			switch (type)
			{
				case LineItemPriceType.Customer:
					if (SharedResources.Settings.AppObject != null)
						price = SharedResources.Settings.AppObject.AppConfig.SystemNameCustomerPriceSingular + " " + LineItemControlResources.Strings.CustomPrice;
					else
						price = LineItemControlResources.Strings.Customer + " " + LineItemControlResources.Strings.CustomPrice;
					break;

				case LineItemPriceType.Dealer:
					if (SharedResources.Settings.Quote.QuoteType == QuoteTypes.TwoStep && TwoStepUser)
						price = (LineItemControlResources.Strings.TwoStep + " " + LineItemControlResources.Strings.CustomPrice);
					else
					{
						if (SharedResources.Settings.AppObject != null)
							price = SharedResources.Settings.AppObject.AppConfig.SystemNameDealerPriceSingular + " " + LineItemControlResources.Strings.CustomPrice;
						else
							price = LineItemControlResources.Strings.Dealer + " " + LineItemControlResources.Strings.CustomPrice;
					}
					break;

				case LineItemPriceType.Manufacturer:
					// No tooltip for the manufacturer
					return null;
			}

			return price;
		}

		/// <summary>
		/// returns the title of a given pricing type
		/// </summary>
		/// <param name="type"></param>
		public string GetPriceButtonLabel(LineItemPriceType type)
		{
			string price = string.Empty;

			switch (type)
			{
				case LineItemPriceType.Customer:
					if (SharedResources.Settings.AppObject != null)
						price = SharedResources.Settings.AppObject.AppConfig.SystemNameCustomerPriceSingular;
					else
						price = LineItemControlResources.Strings.Customer;
					break;

				case LineItemPriceType.Dealer:
					if (SharedResources.Settings.Quote.QuoteType == QuoteTypes.TwoStep || SharedResources.Settings.Quote.TwoStepCompanyID != Guid.Empty)
					{
						if (TwoStepUser)
						{
							price = LineItemControlResources.Strings.TwoStep;
							break;
						}
					}

					// Default to dealer
					if (SharedResources.Settings.AppObject != null)
						price = SharedResources.Settings.AppObject.AppConfig.SystemNameDealerPriceSingular;
					else
						price = LineItemControlResources.Strings.Dealer;
					break;

				case LineItemPriceType.Manufacturer:
					if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.User.ValidateSecurity("DisplayUnitCost"))
						price = LineItemControlResources.Strings.Cost;
					else if (SharedResources.Settings.AppObject != null)
						price = SharedResources.Settings.AppObject.AppConfig.SystemNameManufacturerPriceSingular;
					else
						price = LineItemControlResources.Strings.Manufacturer;
					break;
			}

			return price;
		}

		/// <summary>
		/// Returns the pricing button information that corresponds to the button type
		/// </summary>
		/// <param name="type"> The cell type that we are requestion cell information for</param>
		/// <param name="buttonType"> The button type that we are requesting cell information for</param>
		/// <returns></returns>
		public CellInformationButtons GetButtonInformation(LineItemDisplayColumns type, ButtonTypes buttonType)
		{
			if (LineItem == null)
				return new CellInformationButtons(type, buttonType, LineItemMaster.LineItemMasterID, Guid.Empty);
			
            return new CellInformationButtons(type, buttonType, LineItemMaster.LineItemMasterID, LineItem.LineItemID);
		}

        /// <summary>
        /// Returns cell information that corresponds to the given icon type
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
		public IconInformation GetIconInformation(IconTypes type)
		{
			if (type == IconTypes.BrandsIcon)
			{
				if (LineItem == null)
					return new IconInformation(type, LineItemMaster.LineItemMasterID, Guid.Empty, LineItemMaster.BrandID, LineItemMaster.ProductKnowledgeVer);

				return new IconInformation(type, LineItemMaster.LineItemMasterID, LineItem.LineItemID, LineItemMaster.BrandID, LineItemMaster.ProductKnowledgeVer);
			}
			else
			{
				if (LineItem == null)
					return new IconInformation(type, LineItemMaster.LineItemMasterID, Guid.Empty);

				return new IconInformation(type, LineItemMaster.LineItemMasterID, LineItem.LineItemID);
			}
		}

		/// <summary>
		/// Calculates the pricing for the line
		/// </summary>
		public void CalculatePrices()
		{
			// The flag is recomputed only while the master has a special order unit. Otherwise it
			// keeps its last value, so removing all special order units leaves the flag as it was.
			// The loop stops at the first unpriced unit, and each priced unit before it resets the
			// flag to false.
			if (LineItemMaster != null && LineItemMaster.HasSpecialOrderUnit())
			{
				foreach (clsLineItem oLI in LineItemMaster.LineItems)
				{
					if (!oLI.SpecialUnitPricingSet && oLI.SpecialOrderUnit)
					{
						// found at least one non-priced SO unit, set flag indicating such
						m_bSpecialOrderUnitBeforePricingSet = true;
						break;
					}
					else
						m_bSpecialOrderUnitBeforePricingSet = false;
				}
			}

			// The prices are recalculated after the special order flag is set. The display methods
			// read both this flag and the pricing results.
			m_oLineItemPricing.CalculatePrices();
		}

		/// <summary>
		/// Checks to see if the given type is editable
		/// </summary>
		/// <param name="type">Cell Type that we are looking at</param>
		/// <param name="priceType">Price type of the cell</param>
		/// <param name="EditedText">Text that we are checking</param>
		public bool AllowEditedText(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, string EditedText)
		{
			// Don't allow edits on empty controls
			if (LineItemMaster == null || (this.DisplayType == LineItemDisplayType.LineItem && LineItem == null))
				return false;

			if (LineTypeIsNotEditable(LineItem, SharedResources.Settings.AppObject))
				return false;

			// Default to false for all text
			bool allowEdit = false;

			float fTemp = 0;

			switch (type)
			{
				// We allow editing of the Quantity if
				case LineItemDisplayColumns.Quantity:
					if (this.DisplayType == LineItemDisplayType.LineItemMaster)
					{
						// The entered text is a valid float
						if (float.TryParse(EditedText, out fTemp))
						{
							// The text doesn't match the LineItemMaster quantity
							if (fTemp != LineItemMaster.Quantity)
							{
								// Only allow editing of zero on valid tools
								if (fTemp != 0 ||
									(SharedResources.Settings.AppObject != null &&
									SharedResources.Settings.AppObject.AppConfig.EnableLineItemZeroQtyCancel))
									// The text is different 
									allowEdit = true;
							}
						}
					}
					else if (this.DisplayType == LineItemDisplayType.LineItem)
					{
						// The entered text is a valid float
						if (float.TryParse(EditedText, out fTemp))
						{
							// The text doesn't match the LineItem quantity
							if (fTemp != LineItem.Quantity)
							{
								// Allow zero quantity if its valid
								if (fTemp != 0 || SharedResources.Settings.AppObject != null && 
									                SharedResources.Settings.AppObject.AppConfig.EnableLineItemZeroQtyCancel || 
												    (SharedResources.Settings.AppObject != null && 
													   SharedResources.Settings.AppObject.AppConfig.InstallationLinesEnabled && 
													   LineItem.Installable == Installable.Yes))
								{
									if (!LineItem.QuantityCanHaveDecimal)
									{
										// Check if it is an int, because that is all it can be.
										int iTemp;
										allowEdit = int.TryParse(EditedText, out iTemp);
									}
									else
									{
										// Split the string by the decimal, and only allow up to 3 characters after it.
										string[] splitText = EditedText.Split('.');
										allowEdit = (splitText != null && splitText.Length > 1 ? splitText[1] : string.Empty).Length <= 3 ? true : false;
									}
								}
							}

						}
					}
					break;

				// Comments can be edited if the text is different
				case LineItemDisplayColumns.CommentRoom:
					if (EditedText != Comment)
						allowEdit = true;
					break;

				case LineItemDisplayColumns.PricingButton:
					// Edits are allowed if the text is different from the the price, if there is text
					// and if the text has only numeric characters.
					switch (priceType)
					{
						// Checks to see if we are able to edit the manufacturer price
						case LineItemDisplayPriceTypes.Manufacturer:
							// Make sure the text is different
							if (EditedText != null && EditedText.Trim().Length > 0 &&
								MyUtilities.CurrencyToDouble(EditedText) != -1.0 &&
								EditedText != ManufacturerPrice)
							{
								allowEdit = true;
							}
							break;

						// Checks to see if we are able to edit the dealer price
						case LineItemDisplayPriceTypes.Dealer:
							// Make sure the text is different
							if (EditedText != null && EditedText.Trim().Length > 0
								&& MyUtilities.CurrencyToDouble(EditedText) != -1.0
								&& (Math.Round(MyUtilities.CurrencyToDouble(EditedText), 2) != Math.Round(LineItem.DealerPrice, 2)))
							{
								// No more than 13 digits before the decimal
								if (EditedText.Split('.')[0].Replace(",", "").Trim().Length > 13)
									ZALDETIABox.Show(LineItemControlResources.Strings.InvalidInputNumbersIsTooBIG, LineItemControlResources.Strings.Warning);
								else
									allowEdit = true;
							}
							break;

						// Checks to see if are are able to edit the customer price
						case LineItemDisplayPriceTypes.Customer:
							// Make sure the text is different
							if (EditedText != null && EditedText.Trim().Length > 0 &&
								MyUtilities.CurrencyToDouble(EditedText) != -1.0 &&
								(Math.Round(MyUtilities.CurrencyToDouble(EditedText), 2) != Math.Round(LineItem.CustomerPrice, 2)))
							{
								// No more than 13 digits before the decimal
								if (EditedText.Split('.')[0].Replace(",", "").Trim().Length > 13)
									ZALDETIABox.Show(LineItemControlResources.Strings.InvalidInputNumbersIsTooBIG, LineItemControlResources.Strings.Warning);
								else
									allowEdit = true;
							}
							break;
					}
					break;

				// LineItemMasters are allowed to be edited as long as the conditions are right
				case LineItemDisplayColumns.LineNumber:
					int iLineNumber;

					if (!string.IsNullOrEmpty(EditedText) && int.TryParse(EditedText, out iLineNumber))
					{
						// Line numbers must be positive and different. A configured maximum of 0
						// or less means no limit.
						if ((iLineNumber > 0) && (EditedText != LineNumber))
						{
                            var maximum = SharedResources.Settings.AppObject.AppConfig.MaximumMasterLineNumber;
							if (maximum > 0 && iLineNumber > maximum)
							{
								ZALDETIABox.Show(LineItemControlResources.Strings.TheNumberYouHaveEnteredIsTooLargePleaseEnterAValueLessThan + maximum.ToString() + ".", LineItemControlResources.Strings.LineNumberValidation);
							}
							else
							{
								allowEdit = true;
							}
						}
					}
					break;

				case LineItemDisplayColumns.SKUIdentifier:
					if (EditedText != SKUIdentifier)
						allowEdit = true;
					break;
			}

			return allowEdit;
		}

		/// <summary>
		/// Function that is being exposed to the client  that reacts to a line item being selected
		/// </summary>
		public void LineItemSelected()
		{
			if (LineItemSingleClick != null)
				LineItemSingleClick.Invoke(this);
		}

		/// <summary>
		/// Function the decides if a certain element is editable
		/// </summary>
		/// <param name="type"></param>
		/// <returns></returns>
		public bool AllowEdit(LineItemDisplayColumns type)
		{
			return AllowEdit(type, LineItemDisplayPriceTypes.Unknown);
		}

		/// <summary>
		/// Function the decides if a certain element is editable
		/// </summary>
		/// <param name="type"></param>
		/// <param name="priceType"></param>
		/// <returns></returns>
		public bool AllowEdit(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType)
		{
			// Don't allow edits of an imported Control
			if (LineItemMaster != null && LineItemMaster.LineItemSourceType == LineItemSourceType.CIMDealer)
				return false;

			if (LineItem != null && LineItem.LineItemSourceType == LineItemSourceType.CIMDealer)
				return false;

            if (LineTypeIsNotEditable(LineItem, SharedResources.Settings.AppObject))
				return false;

			bool toReturn = false;
			// A master that is missing its product knowledge counts as both locked and
			// pricing-locked. MissingPK therefore blocks most edits in the same way IsLocked or
			// PreventPricingChanges does.
			bool lineItemMasterLocked = (LineItemMaster != null && (LineItemMaster.IsLocked || LineItemMaster.MissingPK));
            bool editOnlyPricingFields = (LineItemMaster != null && (LineItemMaster.PreventPricingChanges || LineItemMaster.MissingPK));
			bool allowEditOhwWithStatus = lineItemMasterLocked;

			// There is one exception to the lock. An unlocked service line inside a locked master
			// that has several visible children keeps editable comments and quantity, and also
			// editable prices. This applies only when ShowFirstLIOnly is off.
			if (lineItemMasterLocked 
				&& LineItem != null 
				&& !LineItem.IsLocked
				&& LineItem.ConfiguratorType == ConfiguratorTypes.ServiceLine 
				&& LineItemMaster.LineItemCount() > 1 
				&& !SharedResources.Settings.ShowFirstLIOnly)
			{
				allowEditOhwWithStatus = false;
                editOnlyPricingFields = false;
			}

			LineItemControlAllowEditInfo param;
			// Check to see if the column is editable
			switch (type)
			{
				case LineItemDisplayColumns.CommentRoom:
					// Disable if not a line or line master
					if (LineItemMaster == null || LineItem == null)
					{
						toReturn = false;
					}
                    // If the line has been engineered, a user couldn't edit the comment after that engineering date
                    else if (allowEditOhwWithStatus || SharedResources.Settings.CommentLocked ||
                     (!SharedResources.Settings.AppObject.User.Manufacturer && SharedResources.Settings.Quote.Status == QuoteStatus.Engineering &&
                      !LineItem.IsSpecialOrderProcessComplete(SharedResources.Settings.AppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
                      && SharedResources.Settings.Quote.EngineeringDate >= LineItemMaster.LastEngineeringTime &&
                      LineItemMaster.LastEngineeringTime != DateTime.MinValue))
                    {
						toReturn = false;
					}
					else if (LineItem.ConfiguratorType == ConfiguratorTypes.DynamicKit && LineItem.CreatedByInternalUser && !SharedResources.Settings.AppObject.User.Manufacturer || LineItem.Canceled == CanceledStatus.True)
					{
						toReturn = false;
					}
					else
						toReturn = true;
					break;

				// Quantities are editable if the line item master isn't locked, and there is only one line
				case LineItemDisplayColumns.Quantity:
					if (LineItem == null)
					{
						// A master's quantity is locked for locked non-vendor masters, or when any
						// child is canceled, deleted, or an internally created dynamic kit seen by
						// a non-manufacturer.
						toReturn = true;
						// A locked line item master is only editable for dealer vendor lines
						if (lineItemMasterLocked && !LineItemMaster.IsDealerVendorLine)
						{
							toReturn = false;
						}
						else
						{
							// Don't allow this if any child is canceled, deleted or internally created
							foreach (clsLineItem oLI in LineItemMaster.LineItems)
							{
								if (oLI.Canceled == CanceledStatus.True || oLI.Deleted ||
									(oLI.ConfiguratorType == ConfiguratorTypes.DynamicKit && oLI.CreatedByInternalUser && !SharedResources.Settings.AppObject.User.Manufacturer))
								{
									toReturn = false;
									break;
								}
							}
						}
					}
					else
					{
						toReturn = true;
						// Don't allow this if there are sibling lines
						if (LineItemMaster.LineItemCount() > 1)
						{
							toReturn = false;
						}

						// Don't allow this if it is locked, deleted, canceled or a label sheet
						if ((allowEditOhwWithStatus && !SharedResources.Settings.AppObject.AppConfig.EnableLineItemZeroQtyCancel && !LineItemMaster.IsDealerVendorLine) ||
							 this.LineItem.Deleted || LineItem.Canceled == CanceledStatus.True ||
							 LineItem.ConfiguratorType == ConfiguratorTypes.LabelSheet)
						{
							toReturn = false;
						}
						else if (LineItem.ConfiguratorType == ConfiguratorTypes.Custom && !SharedResources.Settings.EditCustomLIQuantity)
						{
							toReturn = false;
						}
						else if (LineItem.ConfiguratorType == ConfiguratorTypes.DynamicKit && LineItem.CreatedByInternalUser && !SharedResources.Settings.AppObject.User.Manufacturer)
						{
							toReturn = false;
						}
						else
						{
							if (LineItem.ConfiguratorType == ConfiguratorTypes.ServiceLine)
							{
								// Service lines in completion quotes or in multi-line masters keep
								// their quantity locked.
								if (SharedResources.Settings.Quote.ServiceType == ServiceTypes.Completion || LineItemMaster.LineItemCount() > 1) //Need to disallow editing of completion lines (PK assigns non-editable service line)
								{
									toReturn = false;
									break;
								}
							}

							if (LineItem.ManufacturerPricingLocked && (!SharedResources.Settings.AppObject.User.ValidateSecurity("CanEditLinesWithLockedManufacturerPrices")))
							{
								toReturn = false;
							}
						}
					}
					break;

				case LineItemDisplayColumns.PricingButton:
					if (priceType == LineItemDisplayPriceTypes.Dealer)
					{
						bool dealerPriceVisible = true;
                        if (SharedResources.Settings.AppObject != null)
                        {
                            dealerPriceVisible = SharedResources.Settings.DealerPriceVisible &&
                                                  (SharedResources.Settings.AppObject.User.Manufacturer || 
                                                  !SharedResources.Settings.AppObject.User.ValidateSecurity("HideDealerPricing"));
                        }

                        toReturn = true;
						if (LineItem == null)
						{
							toReturn = false;
						}
						// Don't allow an dealer price editing if it is a ticket order, with a null dealer price
						else if (LineItem.SpecialOrderUnit && !LineItem.SpecialUnitPricingSet)
						{
							toReturn = false;
						}
						else if (LineItem.Installable == Installable.Yes && SharedResources.Settings.AppObject != null && 
							!SharedResources.Settings.AppObject.AppConfig.InstallationLineAllowEditDealerPrice)
						{
							toReturn = false;
						}
						else if (editOnlyPricingFields || !dealerPriceVisible || !SharedResources.Settings.EditDlrPrice || LineItem.ManufacturerPricingLocked || SharedResources.Settings.AppObject.AppConfig.StopDirectDlrPriceEdits ||
                            (LineItem.ConfiguratorType == ConfiguratorTypes.ServiceLine
                                && !SharedResources.Settings.AppObject.User.ValidateSecurity("EditServiceOrderPrice")) 
                            || SharedResources.Settings.AppObject.User.ValidateSecurity("ReducePricingGlobalChangesDealerFields"))
						{
							toReturn = false;
						}
					}
					else if (priceType == LineItemDisplayPriceTypes.Customer)
					{
						toReturn = true;
						if (LineItem == null)
						{
							toReturn = false;
						}
						else if (editOnlyPricingFields || !SharedResources.Settings.EditCtrPrice || (LineItem.ConfiguratorType == ConfiguratorTypes.ServiceLine && !SharedResources.Settings.AppObject.User.ValidateSecurity("EditServiceOrderPrice")))
						{
							toReturn = false;
						} 
						else if (SharedResources.Settings.AppObject.User.ValidateSecurity("HideCustomerPrice"))
						{
							toReturn = false;
						}
					}
					break;

				// Line numbers are editable if the line item master isn't locked	
				case LineItemDisplayColumns.LineNumber:
					toReturn = true;
					if (LineItem == null)
					{
						toReturn = false;
					}
					else if (!SharedResources.Settings.AppObject.AppConfig.AllowLineRenumbering)
					{
						toReturn = false;
					}
					else if (SharedResources.Settings.Quote.Status != QuoteStatus.InProgress
							 || (SharedResources.Settings.AppObject.AppConfig.DisableLineRenumberingForSpecialOrder
								 && (SharedResources.Settings.Quote.EngineeringDate > System.DateTime.MinValue
									 || LineItem.IsSpecialOrderProcessComplete(SharedResources.Settings.AppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines))))
					{
						toReturn = false;
					}

					break;

				// The order of the three guards matters. Any earlier "false" from the locked or
				// status checks is not overridden by the later ones, because each guard only ever
				// sets false.
				case LineItemDisplayColumns.Reject:
					if (SharedResources.Settings.ShowRejectedColumn && SharedResources.Settings.Quote.Status != QuoteStatus.Rejected)
					{
						toReturn = true;
					}
					break;

				// SKU Look up is editable when the column is shown
				case LineItemDisplayColumns.SKUIdentifier:
					if (SharedResources.Settings.ShowSKUIdentifierColumn)
					{
						toReturn = true;
					}
					break;
			}

			// Check the programming point here
            param = new LineItemControlAllowEditInfo(
				SharedResources.Settings.AppObject,
				SharedResources.Settings.Quote,
				LineItemMaster,
				LineItem,
				type,
				priceType,
				toReturn);

			// The programming point gets the computed answer and has the final say. It may turn a
			// true into false or a false into true, so every rule above is only a default.
			toReturn = SharedResources.Settings.ProgrammingPoints.LineItemControlAllowEdit(param);

			return toReturn;
		}

		#endregion

		#region Display Information

		/// <summary>
		///     Returns the current lineitem number based on the DataType
		/// </summary>
		public string LineNumber
		{
			get
			{
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if  (LineItem != null)
						{
							// Touch requotes use the tablet line number
							if (SharedResources.Settings.Quote.TouchQuote != null 
								&& SharedResources.Settings.Quote.TouchQuote.QuoteType == TabletQuoteType.Requote)
							{
								if (LineItemMaster != null && LineItemMaster.TouchQuote.TabletInformation != null
									&& LineItemMaster.TouchQuote.TabletInformation.HasData() && 
									LineItemMaster.TouchQuote.TabletInformation.QuoteLineGroupID == Guid.Empty)
								{
									return LineItemMaster.TouchQuote.TabletInformation.LineNumber.ToString();
								}
							}
							// Children of a multi-line master are indented by four spaces and
							// numbered as master-child, for example "    12-2". A single line
							// shows "12-2" without indentation. A child with number 0 or less
							// shows only the master number.
							if (LineItemMaster.LineItemCount() > 1)
							{
								if (LineItem.Number > 0)
								{
									return "    " + LineItemMaster.NumberForDisplay + "-" + LineItem.Number.ToString();
								}
								else
								{
									return "    " + LineItemMaster.NumberForDisplay;
								}
							}
							else
							{
								if (LineItem.Number > 0)
								{
									return LineItemMaster.NumberForDisplay + "-" + LineItem.Number.ToString();
								}
								return LineItemMaster.NumberForDisplay.ToString();
							}
						}
						return string.Empty;

					case LineItemDisplayType.LineItemMaster:
						return LineItemMaster != null ? LineItemMaster.NumberForDisplay.ToString() : string.Empty;

					case LineItemDisplayType.SetupCharge:
						return string.Empty;
				}
				return string.Empty;
			}
		}

        /// <summary>
        /// Alignment for the line number text
        /// </summary>
		public WPFTextAlignment LineNumberAlignment
		{
			get
			{
				return WPFTextAlignment.Right;
			}
		}

		/// <summary>
		///     Returns the quantity of the line / linemaster based on the DataType
		/// </summary>
		public float Quantity
		{
			get
			{
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return LineItem.Quantity;
						return 0;

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return LineItemMaster.Quantity;
						return 0;

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return LineItem.Quantity;

						if (LineItemMaster != null)
							return LineItemMaster.Quantity;
						return 0;
				}
				return 0;
			}
		}

		/// <summary>
		///     Returns the Lead time of the line / linemaster based on the DataType
		/// </summary>
		public string LeadTime
		{
			get
			{
				Int32 iLeadTime = -1;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
						{
							iLeadTime = LineItem.LeadTimeDisplay;
							// A value of -1 or less means no lead time and is shown as "-". A row
							// with no object shows an empty string.
							if (iLeadTime > -1)
								return iLeadTime.ToString();
							else
								return "-";
						}
						return string.Empty;

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
						{
							iLeadTime = LineItemMaster.LeadTimeDisplay;
							if (iLeadTime > -1)
								return iLeadTime.ToString();
							else
								return "-";
						}
						return string.Empty;

					case LineItemDisplayType.SetupCharge:
						return "";

					default:
						return "-";
				}
			}
		}

		/// <summary>
		///     Returns the PK of the line / linemaster based on the DataType
		/// </summary>
		public string PKVersion
		{
			get
			{
				switch (DisplayType)
				{
					// Return the string verison of the PK of the child
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
						{
							// For catalog items show the catalog PK
							if (LineItem.ConfiguratorType == ConfiguratorTypes.CatalogItem)
							{
								int catalogPKVersion;

								catalogPKVersion = GetCatalogPKVersion();
								// A catalog item shows "master/latest" when its version differs
								// from the latest catalog version, for example "4/6". Dealer
								// vendor lines always show the single version.
								if (LineItemMaster.PKVersionNumber == catalogPKVersion || LineItemMaster.IsDealerVendorLine)
									return LineItemMaster.PKVersionNumber.ToString();

								return LineItemMaster.PKVersionNumber.ToString() + "/" + catalogPKVersion.ToString();
							}
							else if (LineItem.ConfiguratorType == ConfiguratorTypes.Wizard)
							{
							    // Masters with an assessment but no configuration take their
							    // version from the assessment on the touch quote rather than from
							    // their own product knowledge.
							    int pkToUse = LineItemMaster.HasAssessmentWithoutConfiguration() ? LineItemMaster.TouchQuote.AssessmentProductKnowledgeVer : LineItemMaster.ProductKnowledgeVer;

							    if (SharedResources.Settings.AppObject != null && (SharedResources.Settings.AppObject.ConfiguratorLatestVersions != null &&
							                                                      SharedResources.Settings.AppObject.ConfiguratorLatestVersions.ContainsKey(LineItem.ConfiguratorType)))
							    {
							        if (SharedResources.Settings.AppObject.ConfiguratorLatestVersions[LineItem.ConfiguratorType] == pkToUse || LineItemMaster.IsDealerVendorLine)
							            return pkToUse.ToString();

							        return pkToUse.ToString() + "/" + SharedResources.Settings.AppObject.ConfiguratorLatestVersions[LineItem.ConfiguratorType].ToString();
							    }
							    return pkToUse.ToString();
							}
						}
						return string.Empty;

					// LineItemMasters always display their PK verion.  Because the list is always ordered by Line Item Master ID, we can assume the first item is always relevant
					case LineItemDisplayType.LineItemMaster:
						// Only the first child is checked for the configurator type. Other
						// configurator types show no version.
						if (LineItemMaster != null && LineItemMaster.LineItemCount() > 0)
						{
							if (((clsLineItem)LineItemMaster.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Wizard ||
								((clsLineItem)LineItemMaster.LineItems[0]).ConfiguratorType == ConfiguratorTypes.CatalogItem)
							{

							    int pkToUse = LineItemMaster.HasAssessmentWithoutConfiguration() ? LineItemMaster.TouchQuote.AssessmentProductKnowledgeVer : LineItemMaster.ProductKnowledgeVer;
							    if (SharedResources.Settings.AppObject != null && (SharedResources.Settings.AppObject.ConfiguratorLatestVersions != null &&
							                                                      SharedResources.Settings.AppObject.ConfiguratorLatestVersions.ContainsKey(((clsLineItem)LineItemMaster.LineItems[0]).ConfiguratorType)))
							    {
							        if (SharedResources.Settings.AppObject.ConfiguratorLatestVersions[((clsLineItem)LineItemMaster.LineItems[0]).ConfiguratorType] == pkToUse || LineItemMaster.IsDealerVendorLine)
							            return pkToUse.ToString();

							        return pkToUse.ToString() + "/" + SharedResources.Settings.AppObject.ConfiguratorLatestVersions[((clsLineItem)LineItemMaster.LineItems[0]).ConfiguratorType].ToString();
							    }

							    return pkToUse.ToString();
							}
						}
						return string.Empty;

					case LineItemDisplayType.SetupCharge:
						return string.Empty;
				}
				return string.Empty;
			}
		}

		/// <summary>
		///     If the control has prime containters that need to be drawn
		/// </summary>
		public bool HasPrimeContainters
		{
			get
			{
				if (LineItem != null)
					return DoesHavePrimeContainters(LineItem);
				else if (LineItemMaster != null)
					return DoesHavePrimeContainters(LineItemMaster);

				return false;
			}
		}

		/// <summary>
		///     The prime containers of this line
		/// </summary>
		public ArrayList PrimeContainters
		{
			get
			{
				if (LineItem != null)
					return GetPrimeContainters(LineItem);
				else if (LineItemMaster != null)
					return GetPrimeContainters(LineItemMaster);

				return null;
			}
		}

		/// <summary>
		///     If the given image (generated image) has a blank image - (white, no prime containers)
		/// </summary>
		public bool HasBlankImage { get; set; }

		/// <summary>
		///     Returns the BitmapImage of the Image or Prime Container of the line / linemaster based on the DataType
		/// </summary>
		public BitmapImage DisplayImage
		{
			get
			{
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
						{
							// Only draw the image when we need to draw the image.
							if (SharedResources.Settings.LineItemControlView == LineItemControlViews.Image)
							{
								if (m_oDisplayImage == null)
								{
									// Only check for the image if we don't already have it, and if we require it
									if (LineItemMaster != null && LineItemMaster.LineItems.Count == 1 && LineItemMaster.Image != null)
										m_oDisplayImage = CreateImage(LineItemMaster, m_iImageSize, true, true, 1);
									else
										m_oDisplayImage = CreateImage(LineItem, m_iImageSize, true, true, 1);
								}
								return m_oDisplayImage;
							}
							else if (HasPrimeContainters)
							{
								if (LineItem.Image != null)
									return CreateIconImageForImageZoom();

								RenderDrawing renderDrawing = new RenderDrawing();
								// A failed conversion is swallowed and treated the same as an
								// empty drawing, giving a null image rather than an exception
								// while binding.
								try
								{
									renderDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(LineItem.SerializedDrawingPrimes);
								}
								catch
								{
								}
								// There could be an issue with an empty prime container, so if we have them, draw the picture, otherwise null
								if (renderDrawing.PrimeContainers != null && renderDrawing.PrimeContainers.Count > 0)
								{
									return CreateIconImageForImageZoom();
								}
								else
									return null;
							}
							else
								return null;
						}
						return null;

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
						{
							// Only draw the image when we need to draw the image.
							if (SharedResources.Settings.LineItemControlView == LineItemControlViews.Image)
							{
								if (m_oDisplayImage == null)
								{
									m_oDisplayImage = CreateImage(LineItemMaster, m_iImageSize, true, true, 1);
								}
								return m_oDisplayImage;
							}
							else if (HasPrimeContainters)
							{
								if (LineItemMaster.Image != null)
									return CreateIconImageForImageZoom();

								RenderDrawing renderDrawing = new RenderDrawing();
								try
								{
									renderDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(LineItemMaster.SerializedDrawingPrimes);
								}
								catch
								{
								}
								// There could be an issue with an empty prime container, so if we have them, draw the picture, otherwise null
								if (renderDrawing.PrimeContainers != null && renderDrawing.PrimeContainers.Count > 0)
								{
									return CreateIconImageForImageZoom();
								}
								else
									return null;
							}
							else
								return null;
						}
						return null;

					case LineItemDisplayType.SetupCharge:
						return null;
				}
				return null;
			}
		}

		/// <summary>
		/// Image for the image zoom icon
		/// </summary>
		/// <returns></returns>
		public BitmapImage IconDisplayImage
		{
			get
			{
				return SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.ImageZoom);
			}
		}

		/// <summary>
		///     Returns a bitmapimage appropriate for a tool tip.
		/// </summary>
		public BitmapImage DisplayImageForToolTip
		{
			get
			{
				int tooltipSize;
				if (SharedResources.Settings.AppObject != null)
					tooltipSize = SharedResources.Settings.AppObject.User.ApplicationPreferences.ImageToolTipSize;
				else
					tooltipSize = 300;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return CreateImage(LineItem, tooltipSize, false, false, 4);
						else
							return null;
					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
						{

							bool useWireFrame = false;
							// Wire frame is used only when more than one child line is not
							// generated from product knowledge. For example, 4 lines with 2
							// PK-generated gives 3 > 2, so wire frame is on.
							if (LineItemMaster.LineItemCount() > 1)
							{
								if (LineItemMaster.LineItemCount() - 1 > LineItemMaster.IsPKGeneratedLineCount)
								{
									useWireFrame = true;
								}
							}
							return CreateImage(LineItemMaster, tooltipSize, useWireFrame, useWireFrame, 4);
						}
						else
							return null;
					case LineItemDisplayType.SetupCharge:
						return null;
				}
				return null;
			}
		}

		/// <summary>
		///     Returns the description of the line / linemaster based on the DataType
		/// </summary>
		public string Description
		{
			get
			{
				return SharedResources.Settings.ProgrammingPoints.GetLineItemControlDescription(new LineItemControlDescriptionParam(
					SharedResources.Settings.Quote,
					LineItemMaster,
					LineItem,
					SharedResources.Settings.AppObject,
					DisplayType));
			}
		}

        /// <summary>
        /// Returns the Comment of the line / linemaster based on the DataType
        /// </summary>
		public string Comment
		{
			get
			{
				if (SharedResources != null)
				{
					return SharedResources.Settings.ProgrammingPoints.GetLineItemControlComment(new LineItemControlCommentParam(
                        SharedResources.Settings.Quote,
                        LineItemMaster,
                        LineItem,
                        SharedResources.Settings.AppObject,
                        DisplayType));
				}
				return string.Empty;
			}
		}

		/// <summary>
		/// The customer promotions attached to this line/linemaster
		/// </summary>
		public AppliedCustomerPromotionList CustomerPromotions
		{
			get
			{
				AppliedCustomerPromotionList toReturn = null;

				if (LineItem != null && DisplayType == LineItemDisplayType.LineItem)
				{
					toReturn = LineItem.AppliedCustomerPromotions;
				}
				else if (DisplayType == LineItemDisplayType.LineItemMaster && LineItemMaster.LineItems.Count > 1)
				{
					Dictionary<string, AppliedCustomerPromotion> uniquePromotions = new Dictionary<string, AppliedCustomerPromotion>();

					foreach (clsLineItem oLI in LineItemMaster.LineItems)
					{
						foreach (AppliedCustomerPromotion aCP in oLI.AppliedCustomerPromotions)
						{
							AppliedCustomerPromotion aCPCopy = new AppliedCustomerPromotion();
							// Copies are stored so that summing savings does not change the line's
							// own promotion objects.
							aCPCopy = aCP.Copy();
							// Need to add the promotion for the first time.
							if (!(uniquePromotions.ContainsKey(aCPCopy.DefaultDescription)))
							{
								uniquePromotions.Add(aCPCopy.DefaultDescription, aCPCopy);
								continue;
							}

							// Look for the promotion in the "Unique" list - if the values are the same add the savings to the exisitng promotion
							// NOTE:  THIS REQUIRES THAT THE START AND ENDDATEs BE THE SAME FOR THE PROMOTION TO BE COMBINED!!!
							// A promotion of the same description with another ID or other dates gets its own entry below.
							if (uniquePromotions[aCPCopy.DefaultDescription].PromotionID.Equals(aCPCopy.PromotionID))
							{
								if (uniquePromotions[aCPCopy.DefaultDescription].StartDate.Equals(aCPCopy.StartDate))
								{
									if (uniquePromotions[aCPCopy.DefaultDescription].EndDate.Equals(aCPCopy.EndDate))
									{
										uniquePromotions[aCPCopy.DefaultDescription].Savings += aCPCopy.Savings;
										continue;
									}
								}
							}
							string separateKey = aCPCopy.DefaultDescription + "|" + aCPCopy.PromotionID + "|" + aCPCopy.StartDate + "|" + aCPCopy.EndDate;
							if (uniquePromotions.ContainsKey(separateKey))
								uniquePromotions[separateKey].Savings += aCPCopy.Savings;
							else
								uniquePromotions.Add(separateKey, aCPCopy);
						}
					}
					AppliedCustomerPromotionList promotions = new AppliedCustomerPromotionList();
					foreach (KeyValuePair<string, AppliedCustomerPromotion> entry in uniquePromotions)
					{
						promotions.Add(entry.Value);
					}
					toReturn = promotions;
				}

				return toReturn;
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the manufacturer price
		/// </summary>
		public string ManufacturerPrice
		{
			get
			{
				string sManPrice = string.Empty;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sManPrice), sManPrice);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sManPrice), sManPrice);
						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sManPrice), sManPrice);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sManPrice), sManPrice);
						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the manufacturer list price
		/// </summary>
		public string ManufacturerList
		{
			get
			{
				string sManList = string.Empty;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sManList), sManList);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sManList), sManList);
						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sManList), sManList);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sManList), sManList);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the manufacturer extended price 
		/// </summary>
		public string ManufacturerExtended
		{
			get
			{
				string sExt = string.Empty;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sExt), sExt);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sExt), sExt);
						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Manufacturer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sExt), sExt);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Manufacturer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sExt), sExt);
						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the dealer price
		/// </summary>
		public string DealerPrice
		{
			get
			{
				string sDealPrice = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDealPrice), sDealPrice);

						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDealPrice), sDealPrice);

						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDealPrice), sDealPrice);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDealPrice), sDealPrice);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the dealer list price
		/// </summary>
		public string DealerList
		{
			get
			{
				string sDealList = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDealList), sDealList);

						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDealList), sDealList);
						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDealList), sDealList);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDealList), sDealList);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the dealer extended price
		/// </summary>
		public string DealerExtended
		{
			get
			{
				string sDealExtended = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDealExtended), sDealExtended);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDealExtended), sDealExtended);

						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Dealer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDealExtended), sDealExtended);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Dealer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDealExtended), sDealExtended);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the customer price
		/// </summary>
		public string CustomerPrice
		{
			get
			{
				string sDisplay = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.Price, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the customer list price
		/// </summary>
		public string CustomerList
		{
			get
			{
				string sDisplay = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.ListPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		///     Returns the pricing string that corresponds to the customer extended
		/// </summary>
		public string CustomerExtended
		{
			get
			{
				string sDisplay = string.Empty;
				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);
						return "---";

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";

					case LineItemDisplayType.SetupCharge:
						if (LineItem != null)
							return GetPricingString(PricingDisplayInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						if (LineItemMaster != null)
							return GetPricingString(PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.ExtendedPrice, UseTwoStepPrice, TwoStepUser, ref sDisplay), sDisplay);

						return "---";
				}
				return "---";
			}
		}

		/// <summary>
		/// Returns the error message of that Line item
		/// </summary>
		public string LineItemControlMessage
		{
			get
			{
				string sMessage;

				switch (DisplayType)
				{
					case LineItemDisplayType.LineItem:
						if (LineItem != null)
						{
							sMessage = "";

                            // Line item master message
						    if (LineItemMaster != null && LineItemMaster.LineItemControlErrorMessage != null
						        && LineItemMaster.LineItemControlErrorMessage.Length > 0)
						    {
                                // The master's message comes first, then the line's, then the PK
                                // notes of the line and its sub-lines, each on a new line. The
                                // line's own message is read without a null check.
                                sMessage = sMessage + LineItemMaster.LineItemControlErrorMessage + Environment.NewLine;
						    }

                            // Line Item message
                            if (LineItem.LineItemControlErrorMessage.Length > 0)
                            {
                                sMessage = sMessage + LineItem.LineItemControlErrorMessage;
                            }

							if (!(SharedResources.Settings.AppObject.AppConfig.HidePKNotes))
							{
								// See if the product knowledge notes are to be displayed
								if ((LineItem.Number != 0) && (LineItem.PKNotes.Length > 0))
								{
									if (sMessage.Length > 0)
									{
										sMessage += "\n";
									}
									sMessage += LineItem.PKNotes;
								}

								foreach (clsLineItem oLI in LineItem.LineItems)
								{
									sMessage = GenerateMessage(oLI, sMessage);
								}
							}

							return sMessage;
						}
						else
							return string.Empty;

					case LineItemDisplayType.LineItemMaster:
						if (LineItemMaster != null)
							return LineItemMaster.LineItemControlErrorMessage;
						return string.Empty;

					case LineItemDisplayType.SetupCharge:
						return string.Empty;
				}
				return string.Empty;
			}
		}

        /// <summary>
        /// Returns the list of icons that is associated with the given control
        /// </summary>
        /// <returns></returns>
		public ObservableCollection<Image> IconList
		{
			get
			{
				ObservableCollection<Image> imageList = new ObservableCollection<Image>();

				// CIM dealer lines show no icons at all, not even the remake icon further down.
				if (LineItem != null
				    && LineItem.LineItemSourceType == LineItemSourceType.CIMDealer)
				{
					// Return now to skip the icons on CIM lines
					return imageList;
				}

				if (SharedResources.Settings.ShowExtraIcons && SharedResources.Settings.LineItemAndLineItemMasterImages != null && SharedResources.Settings.AppObject != null)
				{
					if (LineItem != null)
					{
                        if (SharedResources.Settings.AppObject.AppConfig.EnableLineItemNotes)
                        {
                            // Only create the icons if the program point wants us to
                            if (LineItem.LINotes != null && LineItem.LINotes.Length > 0)
                            {
                                // Create the image that has notes
                                imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.HaveNotes), IconTypes.LineItemNotes, CreateIconToolTip(LineItemControlImages.HaveNotes)));
                            }
                            else
                            {
                                // Create the image that has no notes
                                imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.NoNotes), IconTypes.LineItemNotes, CreateIconToolTip(LineItemControlImages.NoNotes)));
                            }
                        }
						if (LineItem.PreFinished || LineItem.PKPreFinished)
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.PreFinished), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.PreFinished)));
						}
						if (!SharedResources.Settings.AppObject.AppConfig.HideValueAddedLineIcon)
						{
							if (HasValueAddItems())
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPValueAddLinePresent), IconTypes.ValueAdd, CreateIconToolTip(LineItemControlImages.XPValueAddLinePresent)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPValueAddLineNotPresent), IconTypes.ValueAdd, CreateIconToolTip(LineItemControlImages.XPValueAddLineNotPresent)));
							}
						}

						// If there is a manufacturing status we need to add the icon to the hints area
						if (LineItem.ManufacturingStatus != 0)
						{
							if (LineItem.ManufacturingStatus == 1)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusScheduled), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusScheduled)));
							}
							else if (LineItem.ManufacturingStatus == 5)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusInProduction), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusInProduction)));
							}
							else if (LineItem.ManufacturingStatus == 2)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusManufactured), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusManufactured)));
							}
							else if (LineItem.ManufacturingStatus == 3)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusShipped), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusShipped)));
							}
							else if (LineItem.ManufacturingStatus == 6)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusInvoiced), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusInvoiced)));
							}
							else if (LineItem.ManufacturingStatus == 7 || LineItem.ManufacturingStatus == 9)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusCanceled), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusCanceled)));
							}
							else if (LineItem.ManufacturingStatus == 4)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusWaitingForParts), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusWaitingForParts)));
							}
							else if (LineItem.ManufacturingStatus == 8)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusUnkown), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusUnkown)));
							}
							else if (LineItem.ManufacturingStatus == 10)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMfgStatusBackordered), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMfgStatusBackordered)));
							}
						}

						// Check if we are suppose to display the price lock or not
						if (SharedResources.Settings.AppObject.AppConfig.EnablePriceLocking)
						{
							if (LineItem.ManufacturerPricingLocked)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPPriceLocked), IconTypes.PriceLock, CreateIconToolTip(LineItemControlImages.XPPriceLocked)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPPriceUnLocked), IconTypes.PriceLock, CreateIconToolTip(LineItemControlImages.XPPriceUnLocked)));
							}
						}

						// Check if we are dealing with direct vendor lines
						if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.VendorDefinitionList != null)
						{
							if (SharedResources.Settings.AppObject.AppConfig.DealerSystem || SharedResources.Settings.AppObject.VendorDefinitionList.Count > 0)
							{
								// The vendor icon is reloaded only when the master's vendor
								// changes or no icon is cached yet, which avoids a bitmap
								// conversion on every binding.
								if (m_iVendorID != LineItemMaster.DealerVendor.VendorID || m_imgVendorIcon == null)
									UpdateVendorData(LineItemMaster.DealerVendor.VendorID);

								imageList.Add(CreateIcon(m_imgVendorIcon, IconTypes.DealerVendor, m_sVendorName));
							}
						}

						if (!(SharedResources.Settings.AppObject.AppConfig.HideAssemblyTypeIcon))
						{
							// Put in the assembly icon stuff
							switch (LineItem.AssemblyType)
							{
								case AssemblyTypes.ManufacturerAssembled:
									imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPPA), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPPA)));
									break;

								case AssemblyTypes.ClientAssembled:
									imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPBA), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPBA)));
									break;

								case AssemblyTypes.ClientFinished:
									imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPBF), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPBF)));
									break;
							}
						}

						// Check to see if we need to add an icon for an error
						if (LineItem.StopType != StopTypeEnum.None)
						{
							if (LineItem.StopType == StopTypeEnum.BlockingError)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.HardError), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.HardError)));
							}
							else if (LineItem.StopType == StopTypeEnum.Warnings)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.SoftError), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.SoftError)));
							}
							else if (LineItem.StopType == StopTypeEnum.CertificationStop)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPDontAllowCertify), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPDontAllowCertify)));
							}
							else if (LineItem.StopType == StopTypeEnum.OrderingStop)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPDontAllowOrder), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPDontAllowOrder)));
							}
						}

						// Check if we are suppose to display the Backorder status
						if (SharedResources.Settings.AppObject.AppConfig.ShowLineItemBackorderStatus)
						{
							if (LineItem.Backordered)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPBackordered), IconTypes.Backorder, CreateIconToolTip(LineItemControlImages.XPBackordered)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPNotBackordered), IconTypes.Backorder, CreateIconToolTip(LineItemControlImages.XPNotBackordered)));
							}
						}

						// Overridden special order unit
						if (LineItem.SpecialUnitDrawingSet)
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.SpecialUnitDrawingSet), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.SpecialUnitDrawingSet)));
						}

						// Check to see if this is a service line with no children
						if (LineItemMaster.LineItems.Count == 1 && AllowServiceLine(LineItemMaster))
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPServiceOrder), IconTypes.ServiceLine, CreateIconToolTip(LineItemControlImages.XPServiceOrder)));
						}

						// Check to see if PK is available
						if (!IsPKAvailable())
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMissingPK), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMissingPK)));

						}
						// Check to see rather or not, the line has installation charges
						if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig.UseLineLevelInstallation)
						{
							if (LineItem.InstallationCharges != null && LineItem.InstallationCharges.HasCharges())
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPInstallation), IconTypes.InstallationCharges, CreateIconToolTip(LineItemControlImages.XPInstallation)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPInstallationNo), IconTypes.InstallationCharges, CreateIconToolTip(LineItemControlImages.XPInstallationNo)));
							}
						}
						// Check to see rather or not, the line has held items
						if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig.EnableRetentionAndHeldItems)
						{
							if (LineItem.HeldItems != null && LineItem.HeldItems.HasItems())
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPHeldItems), IconTypes.HeldItems, CreateIconToolTip(LineItemControlImages.XPHeldItems)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPHeldItemsNo), IconTypes.HeldItems, CreateIconToolTip(LineItemControlImages.XPHeldItemsNo)));
							}
						}

						HandleAttachmentIcon(imageList);

						// Check to see rather or not, the line sent to backend system
						if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig.ShowSentToBackendSystemLineItemIcon)
						{
							if (LineItem.SentToBackendSystem)
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPSentToBackendSystem), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPSentToBackendSystem)));
							}
							else
							{
								imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPNotSentToBackendSystem), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPNotSentToBackendSystem)));
							}
						}

						// Display the Extended Install and Warranty icon
						if (LineItem.ExtendedInstallWarranty == true)
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPExtendedWarranty), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPExtendedWarranty)));
						}
					}
					else if (LineItemMaster != null)
					{
						if (LineItemMaster.LineItems.Count > 1 && AllowServiceLine(LineItemMaster))
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPServiceOrder), IconTypes.ServiceLine, CreateIconToolTip(LineItemControlImages.XPServiceOrder)));
						}

						if (!IsPKAvailable())
						{
							imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPMissingPK), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPMissingPK)));
						}
						HandleAttachmentIcon(imageList);
					}
				}

                // Display the remake icon
                if (SharedResources.Settings.ShowRemakeIcon || SharedResources.Settings.ShowExtraIcons)
                {
                    if (SharedResources.Settings.AppObject != null)
                    {
                        // On a line row, the remake icon is shown only for single-line masters. A
                        // master row shows one icon if any child is a remake.
                        if (LineItem != null && LineItemMaster != null && LineItemMaster.LineItems.Count == 1)
                        {
                            if (LineItem.IsRemake)
                            {
                                imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPIsRemake), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPIsRemake)));
                            }
                        }
                        else if (LineItem == null && LineItemMaster != null && LineItemMaster.LineItems.Count > 0)
                        {
                            foreach (clsLineItem oLI in LineItemMaster.LineItems)
                            {
                                if (oLI.IsRemake)
                                {
                                    imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.XPIsRemake), IconTypes.NoEvent, CreateIconToolTip(LineItemControlImages.XPIsRemake)));
                                    break;
                                }
                            }
                        }
                    }
                }

				return imageList;
			}
		}

		private void HandleAttachmentIcon(ObservableCollection<Image> imageList)
		{
			if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig.AllowQuoteAttachments)
			{
				bool attachmentsFound = false;
				if (SharedResources.Settings.Quote.QuoteAttachments != null)
				{
					foreach (var quoteAttachent in SharedResources.Settings.Quote.QuoteAttachments)
					{
						// Attachments tied by LineID match only when that ID equals the master's
						// ID, because the comparison is always against LineItemMasterID.
						Guid iLIMIDToCheck = quoteAttachent.LineItemMasterID;
						if (iLIMIDToCheck == Guid.Empty)
							iLIMIDToCheck = quoteAttachent.LineID;

						if (iLIMIDToCheck != Guid.Empty)
						{
							if (iLIMIDToCheck == LineItemMaster.LineItemMasterID)
							{
								attachmentsFound = true;
								break;
							}
						}
					}
				}
				LineItemControlImages attachment = attachmentsFound ? LineItemControlImages.XPAttachment : LineItemControlImages.XPNoAttachment;
				imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(attachment), IconTypes.Attachments, CreateIconToolTip(attachment)));
			}
		}

        /// <summary>
        /// Returns the list of icons that are brand icons
        /// </summary>
        /// <returns></returns>
		public ObservableCollection<Image> BrandIconList
		{
			get
			{
				ObservableCollection<Image> imageList = new ObservableCollection<Image>();

				if (SharedResources.Settings.LineItemAndLineItemMasterImages != null && SharedResources.Settings.AppObject != null && LineItemMaster != null)
				{
					// Brand icons are shown on master rows and on rows of single-line masters. A
					// brand ID of 0 falls back to the repriced-line icon for touch requotes.
					if (LineItem == null || (LineItemMaster.LineItems.Count == 1))
					{
						//find out if the line item master has a brand image
						if (SharedResources.BrandImages != null && LineItemMaster.BrandID != 0)
						{
							foreach (CPBrand cpb in SharedResources.BrandImages)
							{
								if (cpb.BrandID == LineItemMaster.BrandID)
								{
									string file = "Configurators\\PP\\Images\\";
									if (!String.IsNullOrEmpty(cpb.PKVendorBackendName))
										file += cpb.PKVendorBackendName + "\\";

									file += cpb.ProductTreeImageLocation;
									try
									{
										// The relative path resolves against the current
										// directory. A missing file adds no icon, and the loop
										// stops at the first matching brand either way.
										if (System.IO.File.Exists(file))
										{
											BitmapImage brandImage = new BitmapImage();
											brandImage.BeginInit();
											brandImage.UriSource = new Uri(file, UriKind.Relative);
											brandImage.EndInit();
											brandImage.Freeze();

											imageList.Add(CreateIcon(brandImage, IconTypes.BrandsIcon, cpb.DisplayName));
										}

										break;
									}
									catch
									{
										break;
									}
								}
							}
						}
                        else if (SharedResources.Settings.Quote.TouchQuote != null
                            && SharedResources.Settings.Quote.TouchQuote.QuoteType == TabletQuoteType.Requote)
                        {
                            if (LineItemMaster != null && LineItemMaster.TouchQuote.TabletInformation != null
                                && LineItemMaster.TouchQuote.TabletInformation.HasData() &&
                                LineItemMaster.TouchQuote.TabletInformation.QuoteLineGroupID == Guid.Empty)
                            {
                                // No brand image for a repric line.
                                imageList.Add(CreateIcon(SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.RepricedLineIcon), IconTypes.BrandsIcon, CreateIconToolTip(LineItemControlImages.RepricedLineIcon)));
                            }
                        }
					}
				}

				return imageList;
			}
		}

        /// <summary>
        /// The rejected status of the LIM
        /// </summary>
		public bool Rejected
		{
			get { return LineItemMaster.Rejected; }
		}

        /// <summary>
        /// The SKU identifier of the LIM
        /// </summary>
		public string SKUIdentifier
		{
			get { return LineItemMaster.SKUIdentifier; }
		}

        #endregion

		#endregion

		#region Private Functions
		/* Private functions */

        /// <summary>
        /// If the customer extended (customer extended shown when user level is set to display subtotal) should be displayed
        /// it it returns a string representing the total for all the lines passed in to the function. It will not return a
        /// total if any of the lines have Tiered or Value-Added pricing, since the total would not match the line prices
        /// in these cases and may be misleading.
        /// </summary>
        /// <param name="LineInfo"></param>
        /// <returns></returns>
        public static string CalculateTotalCustomerExtendedForMultipleLines(IEnumerable<LineItemDisplayData> LineInfo)
        {
            // The total is shown only if every line is Calculated. A single TBD or NotApplicable
            // line blanks the total, because a partial sum would not match the lines.
            bool showCustomerExtended = true;
            double totalCustomerExtended = 0;
            foreach (var lineInfo in LineInfo)
            {
                string unused = string.Empty;
                if (lineInfo.PricingDisplayInformationForLineItemMaster(LineItemPriceType.Customer, LineItemPriceCategory.ExtendedPrice, lineInfo.UseTwoStepPrice, lineInfo.TwoStepUser, ref unused) == LineItemPricingDisplayType.Calculated)
                {
                    var liLine = lineInfo.LineItem;
                    double customerExtended;
                    if (lineInfo.UseTwoStepPrice)
                    {
                        // Two-step totals use the line's own two-step extended price, or the
                        // master's value-added two-step total when there is no line. Non-two-step
                        // totals add the customer extended, value-added and installation amounts.
                        // For example, 100 + 20 + 5 gives 125 for that line.
                        customerExtended = liLine != null ? liLine.TwoStepExtendedPrice : lineInfo.m_oLineItemPricing.Calculated.ValueAddTwoStepExtendedPrice;
                    }
                    else
                    {
                        customerExtended = lineInfo.m_oLineItemPricing.Calculated.CtrExtdPrice + lineInfo.m_oLineItemPricing.Calculated.ValueAddCustomerExtendedPrice +
                                           lineInfo.m_oLineItemPricing.Calculated.InstallChargesCustomerPrice;
                    }

                    totalCustomerExtended += customerExtended;
                }
                else
                {
                    showCustomerExtended = false;
                }
            }
            if (!showCustomerExtended) { return string.Empty; }
            // "C" formats with the current thread culture's currency, so 1234.5 shows as
            // "$1,234.50" in en-US.
            return totalCustomerExtended.ToString("C");
        }

		/// <summary>
		/// Converts a System.Drawing.Color to a System.Windows.Media.Color
		/// </summary>
		/// <param name="color"></param>
		/// <returns></returns>
		private System.Windows.Media.Color GetColorFromLegacyColor(System.Drawing.Color color)
		{
			return System.Windows.Media.Color.FromArgb(color.A, color.R, color.G, color.B);
		}

		/// <summary>
		///     Creates the tooltip string for the given icon
		/// </summary>
		private string CreateIconToolTip(LineItemControlImages type)
		{
			switch (type)
			{
				case LineItemControlImages.HaveNotes:
					return LineItemControlResources.Strings.Thislinehasassociatednotesclickheretoviewthem;

				case LineItemControlImages.NoNotes:
					return LineItemControlResources.Strings.Thislinehasnoassociatednotesclickheretoadd;

				case LineItemControlImages.PreFinished:
					return LineItemControlResources.Strings.Thislineisprefinished;

				case LineItemControlImages.XPAttachment:
					return LineItemControlResources.Strings.Thislinecontainsattachmentsclickheretoviewtheattachments;

				case LineItemControlImages.XPBA:
					return LineItemControlResources.Strings.Thislineisbranchedassembled;

				case LineItemControlImages.XPBackordered:
                    if (SharedResources.Settings.AppObject.AppConfig.UtilizeSourceLIMForBackorders)
                    {
                        // With source backorders enabled, the tooltip names the master that
                        // contains the backorder source line. Without a match it falls back to the
                        // plain text.
                        var lim = this.SharedResources.Settings.Quote.LineItemMasters.Cast<clsLineItemMaster>().FirstOrDefault(l => l.GetLineItem(this.LineItem.BackorderSource) != null);
                        if (lim != null)
                        {
                            return string.Format(LineItemControlResources.Strings.Thislineisbackorderedwithsource, lim.Number);
                        }
                    }
                    return LineItemControlResources.Strings.Thislineisbackordered;

				case LineItemControlImages.XPBF:
					return LineItemControlResources.Strings.Thislineisbranchfinished;

				case LineItemControlImages.XPHeldItems:
					return LineItemControlResources.Strings.Thislineitemcurrentlyhashelditemsclickheretoviewandeditthoseitems;
				case LineItemControlImages.XPHeldItemsNo:
					return LineItemControlResources.Strings.Thislineitemcurrentlyhasnohelditemsclickheretoaddhelditems;

				case LineItemControlImages.XPInstallation:
					return LineItemControlResources.Strings.Thislineitemcurrentlyhasinstallationchargesclickheretoviewandeditthosecharges;
				case LineItemControlImages.XPInstallationNo:
					return LineItemControlResources.Strings.Thislineitemcurrentlyhasnoinstallationchargesclickheretoaddinstallationcharges;

				case LineItemControlImages.XPMfgStatusBackordered:
					return LineItemControlResources.Strings.ManufacturingstatusBackOrdered;

				case LineItemControlImages.XPMfgStatusCanceled:
					return LineItemControlResources.Strings.ManufacturingstatusCanceled;

				case LineItemControlImages.XPMfgStatusInProduction:
					return LineItemControlResources.Strings.ManufacturingstatusInProduction;

				case LineItemControlImages.XPMfgStatusInvoiced:
					return LineItemControlResources.Strings.ManufacturingstatusInvoiced;

				case LineItemControlImages.XPMfgStatusManufactured:
					return LineItemControlResources.Strings.ManufacturingstatusManufactured;

				case LineItemControlImages.XPMfgStatusScheduled:
					return LineItemControlResources.Strings.ManufacturingstatusScheduled;

				case LineItemControlImages.XPMfgStatusShipped:
					return LineItemControlResources.Strings.ManufacturingstatusShipped;

				case LineItemControlImages.XPMfgStatusUnkown:
					return LineItemControlResources.Strings.ManufacturingstatusUnknown;

				case LineItemControlImages.XPMfgStatusWaitingForParts:
					return LineItemControlResources.Strings.ManufacturingstatusWaitingforparts;

				case LineItemControlImages.XPMissingPK:
					if (SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig.UseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
					{
						return SharedResources.Settings.AppObject.AppConfig.TerminalServerMissingPKInstruction;
					}
					else
					{
						return
							LineItemControlResources.Strings.ThislineitemismissingthePKversionitwasconfiguredwithandcannotbeeditedThePK +
							LineItemMaster.ProductKnowledgeVer.ToString() +
							LineItemControlResources.Strings.MaybedownloadedviatoolsPKManagement;
					}

				case LineItemControlImages.XPNoAttachment:
					return LineItemControlResources.Strings.Thislinedoesnotcontainattachmentsclickheretoaddattachments;

				case LineItemControlImages.XPNotBackordered:
					return LineItemControlResources.Strings.Thislineisnotbackordered;

				case LineItemControlImages.SpecialUnitDrawingSet:
					return LineItemControlResources.Strings.Thislinehasanoverriddenspecialorderdrawing;

				case LineItemControlImages.XPPA:
					return LineItemControlResources.Strings.Thislineismanufactureassembled;

				case LineItemControlImages.XPPriceLocked:
					return LineItemControlResources.Strings.Thislinehasbeenpricelocked;

				case LineItemControlImages.XPPriceUnLocked:
					return LineItemControlResources.Strings.Thislinehasnotbeenpricelocked;

				case LineItemControlImages.XPServiceOrder:
					return LineItemControlResources.Strings.Clickheretomodifiyservicelineinformation;

				case LineItemControlImages.XPValueAddLineNotPresent:
					return LineItemControlResources.Strings.Thislinehasnoassociatedvalueaddedlinesclickheretoaddsome;

				case LineItemControlImages.XPValueAddLinePresent:
					return LineItemControlResources.Strings.Thislinehasassociatedvalueaddedlinesclickheretoedit;

				case LineItemControlImages.HardError:
					return LineItemControlResources.Strings.ThislineconfigurationhaserrorsPleaseeditthelineandfixaccordingly;

				case LineItemControlImages.SoftError:
					return LineItemControlResources.Strings.ThislinesconfigurationhaswarningsYoumayeditthelinetoviewmoredetails;

				case LineItemControlImages.XPDontAllowCertify:
					return LineItemControlResources.Strings.ThislinesconfigurationhaswarningsthatpreventcertificationPleaseeditthelineandfixaccordingly;

				case LineItemControlImages.XPDontAllowOrder:
					return LineItemControlResources.Strings.ThislinesconfigurationhaswarningsthatpreventorderingPleaseeditthelineandfixaccordingly;

				case LineItemControlImages.XPSentToBackendSystem:
					return LineItemControlResources.Strings.Thislinehasbeenintegrated;


				case LineItemControlImages.XPNotSentToBackendSystem:
					return LineItemControlResources.Strings.Thislinehasnotbeenintegrated;

				case LineItemControlImages.XPExtendedWarranty:
					return LineItemControlResources.Strings.ExtendedWarrantyToolTip;
				
                case LineItemControlImages.XPIsRemake:
                    return GetOriginalOrderNumberForToolTip();

                case LineItemControlImages.RepricedLineIcon:
                     return LineItemControlResources.Strings.Assessment;
			}
			return null;
		}
        
        /// <summary>
        /// Gets the order number to display on the tooltip for remake lines.
        /// </summary>
        /// <returns></returns>
        private string GetOriginalOrderNumberForToolTip()
        {
            var remake = string.Empty;
            if (this.LineItem != null)
            {
                remake = string.Format(
                    LineItemControlResources.Strings.Remake,
                    !string.IsNullOrEmpty(this.LineItem.OriginalOrderNumber)
                        ? ": " + this.LineItem.OriginalOrderNumber
                        : string.Empty);
            }
            else if (this.LineItemMaster != null)
            {
                var differentRemakeOrders = false;
                var toolTipString = string.Empty;
                foreach (clsLineItem li in this.LineItemMaster.LineItems)
                {
                    if (li.IsRemake)
                    {
                        if (toolTipString == string.Empty)
                        {
                            toolTipString = li.OriginalOrderNumber;
                            remake = string.Format(
                                LineItemControlResources.Strings.Remake,
                                !string.IsNullOrEmpty(li.OriginalOrderNumber)
                                    ? ": " + li.OriginalOrderNumber
                                    : string.Empty);
                        }
                        else
                        {
                            // When the children's original orders differ, the tooltip says to see
                            // the child lines instead of listing one order. Remake lines with an
                            // empty order number seed the comparison with an empty string, so the
                            // next remake is treated as the first.
                            if (toolTipString != li.OriginalOrderNumber)
                            {
                                // Line item master has child lines with different remake original orders.
                                // Break out of the loop and show generic "see child line" order number.
                                differentRemakeOrders = true;
                                break;
                            }
                        }
                    }
                }
                if (differentRemakeOrders)
                {
                    remake = string.Format(LineItemControlResources.Strings.Remake, ": " + LineItemControlResources.Strings.SeeChildLine);
                }
            }
            return remake;
        }

		/// <summary>
		///     Creates a image container for a given icon
		/// </summary>
		private Image CreateIcon(BitmapImage image, IconTypes type, string toolTip)
		{
			Image i = new Image();
			i.Source = image;
			i.Tag = GetIconInformation(type);
			i.ToolTip = toolTip;

			if (type == IconTypes.BrandsIcon)
			{
				StyleHelper.ApplyBrandImageStyle(SharedResources.Styles, i, IconTypes.BrandsIcon, SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
				// Brand images are capped at 130 wide, whatever width the style gives them.
				if (i.Width > 130)
					i.Width = 130;
			}
			else
			{
				StyleHelper.ApplyImageStyle(SharedResources.Styles, i, LineItemDisplayColumns.Image, SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
			}
			return i;
		}

		/// <summary>
		///     Creates a image container for a given icon
		/// </summary>
		private Image CreateIcon(BitmapSource image, IconTypes type, string toolTip)
		{
			Image i = new Image();
			i.Source = image;
			i.Tag = GetIconInformation(type);
			i.ToolTip = toolTip;

			StyleHelper.ApplyImageStyle(SharedResources.Styles, i, LineItemDisplayColumns.Image, SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
			return i;
		}

		/// <summary>
		/// Checks to see if there is a value added items set to this object
		/// </summary>
		/// <returns></returns>
		private bool HasValueAddItems()
		{
			return HasValueAddItems(LineItem);
		}

		/// <summary>
		/// Checks to see if there is a value added items set to this object
		/// </summary>
		/// <returns></returns>
		private bool HasValueAddItems(clsLineItem li)
		{
			bool hasvai = false;
			for (int i = 0; i < li.LineItems.Count; i++)
			{
				if (li.LineItems[i].ConfiguratorType == ConfiguratorTypes.SettingsCalculator)
				{
					hasvai = true;
					break;
				}
			}

			return hasvai;
		}

		/// <summary>
		/// Checks if the Product Knowledge is available (was downloaded) on the local machine
		/// </summary>
		/// <returns>True if the PK is available, false if it's missing</returns>
		private bool IsPKAvailable()
		{
			PKAvailableVars pkVars = new PKAvailableVars(LineItemMaster.BrandID, LineItemMaster.ConfiguratorID, LineItemMaster.ProductKnowledgeVer);
			// PK availability is cached per brand, configurator and version across all rows,
			// because the local lookup is costly. Missing application objects and dealer vendor
			// lines count as available.
			if (!SharedResources.PKAvailableCache.ContainsKey(pkVars.ToString()))
			{
				List<int> Brands = new List<int>();
				Brands.Add(LineItemMaster.BrandID);

                if (SharedResources.Settings.AppObject == null 
					|| LineItemMaster.IsDealerVendorLine 
					|| SharedResources.Settings.AppObject.LocalDataAccess.CheckForPKVersion(LineItemMaster.ConfiguratorID, LineItemMaster.ProductKnowledgeVer, false, false, Brands))
				{
					SharedResources.PKAvailableCache.Add(pkVars.ToString(), PKAvailable.Available);
				}
				else
				{
					SharedResources.PKAvailableCache.Add(pkVars.ToString(), PKAvailable.NotAvailable);
				}
			}

			return SharedResources.PKAvailableCache[pkVars.ToString()] == PKAvailable.Available;
		}

		/// <summary>
		/// Generates a message from a line item and appends it to the given message
		/// </summary>
		/// <param name="LI">Line item or door</param>
		/// <param name="sMessage">Overall message</param>
		/// <returns>overall message with apropriate fields already filled</returns>
		private string GenerateMessage(clsLineItem LI, string sMessage)
		{
			if ((LI.Number != 0) && (LI.PKNotes.Length > 0))
			{
				if (sMessage.Length > 0)
				{
					sMessage += "\n";
				}
				sMessage += LI.PKNotes;
			}

			return sMessage;
		}

		/// <summary>
		/// Determines if a line type is editable (specifically for tokenized attachment lines)
		/// </summary>
		/// <param name="lineItem"></param>
		/// <param name="appObject"></param>
		/// <returns></returns>
		private bool LineTypeIsNotEditable(clsLineItem lineItem, clsApplicationObject appObject)
		{
			// Attachment token lines are never editable. Subquote lines are read-only for users
			// outside their context. With no line or no user, the line counts as editable.
			if (lineItem != null && appObject?.User != null )
			{
				if (lineItem.ConfiguratorType == ConfiguratorTypes.AttachmentToken)
				{
					return true;
				}

				if (lineItem.ConfiguratorType == ConfiguratorTypes.SubQuote && lineItem.UserContext != appObject.User.UserContext)
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Returns true if it is allowed to make a service line off a given line item master
		/// </summary>
		/// <param name="oLIM"></param>
		/// <returns></returns>
		private bool AllowServiceLine(clsLineItemMaster oLIM)
		{
			bool canCall = false;

			if (SharedResources.Settings != null && SharedResources.Settings.ProgrammingPoints != null)
			{
                canCall = AllowServiceLine(SharedResources.Settings.Quote, oLIM, SharedResources.Settings.AppObject);
			}

			return canCall;
		}

		/// <summary>
		/// Returns true if it is allowed to attach a service line off a given line item master.
		/// </summary>
		/// <param name="oQuote"></param>
		/// <param name="oLIM"></param>
		/// <param name="oAppObject"></param>
		/// <returns></returns>
		private bool AllowServiceLine(clsQuotation oQuote, clsLineItemMaster oLIM, clsApplicationObject oAppObject)
		{
			// service orders have to be enabled
			if (oAppObject == null || oAppObject.AppConfig.ServiceOrderEnabled == false)
			{
				return false;
			}

			// only service quotes are allowed to have service lines attached
			if(oQuote == null || oQuote.ChildType != ChildQuoteTypes.ServiceOrder)
			{
				return false;
			}

			// If it's a return LIM, service lines are not eligible
			if (oLIM.ReturnLIM == ReturnLIMTypes.Yes)
			{
				return false;
			}

			// no service lines for users that are denied the right to see service lines
			if (oAppObject.User.ValidateSecurity("HideType14"))
			{
				return false;
			}

			// make sure all of the lines are the proper line types.
			if (oLIM.LineItems.Count > 0)
			{
				// Eligibility depends only on the first child's configurator type.
				switch (((clsLineItem)oLIM.LineItems[0]).ConfiguratorType)
				{
					case ConfiguratorTypes.Wizard:
					case ConfiguratorTypes.Completion: // supports linking service line off of completion lines
					case ConfiguratorTypes.Custom:
					case ConfiguratorTypes.DynamicKit:
					case ConfiguratorTypes.PrefinishedLine:
						return true;
				}
			}
			return false;
		}

		/// <summary>
		///     Updates the local vendor data object with new information
		/// </summary>
		private void UpdateVendorData(int VendorID)
		{
			DealerVendorDefinition dvd = null;

			if (SharedResources.Settings.AppObject != null)
			{
				dvd = SharedResources.Settings.AppObject.VendorDefinitionList.GetVendor(VendorID);
			}

			if (dvd != null && dvd.Icon != null)
			{
				m_imgVendorIcon = ImageConversion.ToBitmapSource(dvd.Icon);
				m_sVendorName = dvd.Name;
				m_iVendorID = dvd.ID;
			}
			else
			{
				// A vendor without an icon, or no vendor at all, falls back to the application
				// icon. With no vendor, the ID becomes 0 and the name becomes a fixed text.
				m_imgVendorIcon = ImageConversion.ToBitmapSource(SharedResources.Settings.AppObject.AppConfig.ApplicationIconActual.ToBitmap());
				if (dvd != null)
				{
					m_sVendorName = dvd.Name;
					m_iVendorID = dvd.ID;
				}
				else
				{
					m_sVendorName = "No vendor selected.";
					m_iVendorID = 0;
				}
			}
		}

		/// <summary>
		/// Gets the catalog PK version to use while saving and displaying
		/// </summary>
		/// <returns></returns>
		private int GetCatalogPKVersion()
		{
			ConfiguratorLatestVersionList defaultLatestVersions = SharedResources.Settings.AppObject.ConfiguratorLatestVersions;
			// If no latest catalog version is configured, version 1 is used.
			int PKToUseForCatalog = 1;

			if (defaultLatestVersions != null)
			{
				if (defaultLatestVersions.ContainsKey(ConfiguratorTypes.CatalogItem))
				{
					PKToUseForCatalog = defaultLatestVersions[ConfiguratorTypes.CatalogItem];
				}
			}
			return PKToUseForCatalog;
		}

		/// <summary>
		/// Get the calculated price for a particular piece of information
		/// </summary>
		/// <param name="PriceType"></param>
		/// <param name="PriceCategory"></param>
		/// <returns></returns>
		public double GetCalculatedPriceInformationForLineItem(LineItemPriceType PriceType, LineItemPriceCategory PriceCategory)
		{
			double dblTemp = 0;

			if (PriceCategory == LineItemPriceCategory.ListPrice)
			{
				// We have a list type
				if (PriceType == LineItemPriceType.Customer)
				{
					dblTemp = m_oLineItemPricing.Calculated.CtrListPrice;
				}
				else if (PriceType == LineItemPriceType.Dealer)
				{
					dblTemp = m_oLineItemPricing.Calculated.DlrListPrice;
				}
				else if (PriceType == LineItemPriceType.Manufacturer)
				{
					dblTemp = m_oLineItemPricing.Calculated.MfrListPrice;
				}

				// We will always use the customer two step price if we have a two step user
                if (TwoStepUser)
                {
                    dblTemp = m_oLineItemPricing.Calculated.CtrListPrice;
                }
			}
			else
			{
				// Enter the calculated data, distinguishing between two steps and normal
				if (PriceType == LineItemPriceType.Customer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						if (UseTwoStepPrice)
						{
							dblTemp = m_oLineItemPricing.Calculated.TwoStepPrice;
						}
						else
						{
							dblTemp = m_oLineItemPricing.Calculated.CtrPrice;
						}
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						if (UseTwoStepPrice)
						{
							dblTemp = m_oLineItemPricing.Calculated.TwoStepExtdPrice;
						}
						else
						{
							dblTemp = m_oLineItemPricing.Calculated.CtrExtdPrice;
						}
					}
				}
				// Show the price dependent upon the user
				else if (PriceType == LineItemPriceType.Dealer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						// For the dealer row, the two-step choice follows the user, not
						// UseTwoStepPrice. The customer row follows UseTwoStepPrice.
						if (TwoStepUser)
						{
							dblTemp = m_oLineItemPricing.Calculated.TwoStepPrice;
						}
						else
						{
							dblTemp = m_oLineItemPricing.Calculated.DlrPrice;
						}
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						if (TwoStepUser)
						{
							dblTemp = m_oLineItemPricing.Calculated.TwoStepExtdPrice;
						}
						else
						{
							dblTemp = m_oLineItemPricing.Calculated.DlrExtdPrice;
						}
					}
				}
				// Enter manufacturer data
				else if (PriceType == LineItemPriceType.Manufacturer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						dblTemp = m_oLineItemPricing.Calculated.MfrPrice;
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						dblTemp = m_oLineItemPricing.Calculated.MfrExtdPrice;
					}
				}
			}

			return dblTemp;
		}

		/// <summary>
		/// Calculates a price given a set of parameters to show its pricing type should show
		/// </summary>
		/// <param name="PriceType"></param>
		/// <param name="PriceCategory"></param>
		/// <param name="TwoStep"></param>
		/// <param name="TwoStepUser"></param>
		/// <param name="DefaultPrice"></param>
		/// <returns></returns>
		private LineItemPricingDisplayType PricingDisplayInformationForLineItem(LineItemPriceType PriceType, LineItemPriceCategory PriceCategory, Boolean TwoStep, Boolean TwoStepUser, ref string DefaultPrice)
		{
			// Enter the calculated data, distinguishing between two steps and normal
			if (PriceCategory == LineItemPriceCategory.ListPrice)
			{
				// We have a list type
				if (PriceType == LineItemPriceType.Customer)
				{
					DefaultPrice = m_oLineItemPricing.Display.CtrListPrice;
				}
				else if (PriceType == LineItemPriceType.Dealer)
				{
					DefaultPrice = m_oLineItemPricing.Display.DlrListPrice;
				}
				else if (PriceType == LineItemPriceType.Manufacturer)
				{
					DefaultPrice = m_oLineItemPricing.Display.MfrListPrice;
				}

				// We will always use the customer two step price if we have a two step user
				if (TwoStepUser)
					DefaultPrice = m_oLineItemPricing.Display.CtrListPrice;
			}
			else
			{
				if (PriceType == LineItemPriceType.Customer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						if (TwoStep)
						{
							DefaultPrice = m_oLineItemPricing.Display.TwoStepPrice;
						}
						else
						{
							DefaultPrice = m_oLineItemPricing.Display.CtrPrice;
						}
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						if (TwoStep)
						{
							DefaultPrice = m_oLineItemPricing.Display.TwoStepExtdPrice;
						}
						else
						{
							DefaultPrice = m_oLineItemPricing.Display.CtrExtdPrice;
						}
					}
				}
				// Show the price dependent upon the user
				else if (PriceType == LineItemPriceType.Dealer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						if (TwoStepUser)
						{
							DefaultPrice = m_oLineItemPricing.Display.TwoStepPrice;
						}
						else
						{
							DefaultPrice = m_oLineItemPricing.Display.DlrPrice;
						}
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						if (TwoStepUser)
						{
							DefaultPrice = m_oLineItemPricing.Display.TwoStepExtdPrice;
						}
						else
						{
							DefaultPrice = m_oLineItemPricing.Display.DlrExtdPrice;
						}
					}
				}
				// Enter manufacturer data
				else if (PriceType == LineItemPriceType.Manufacturer)
				{
					if (PriceCategory == LineItemPriceCategory.Price)
					{
						DefaultPrice = m_oLineItemPricing.Display.MfrPrice;
					}
					else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
					{
						DefaultPrice = m_oLineItemPricing.Display.MfrExtdPrice;
					}
				}
			}

			// A special order unit whose pricing has not been set yet
			bool specialOrderBeforePricingSet = LineItem.SpecialOrderUnit && !LineItem.SpecialUnitPricingSet;

            // Check if Customer Price is set as the only rowis being displayed
            // Applies systemwide for online clients - overrided in PP's for each desktop client
			if (SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl)
			{
				// With customer-only display, the manufacturer rows and all list rows are hidden.
				// The dealer row stays only for two-step users, because it then shows the two-step
				// price, and only when the special order pricing is set.
				if (PriceType == LineItemPriceType.Manufacturer || PriceCategory == LineItemPriceCategory.ListPrice)
				{
				    return LineItemPricingDisplayType.NotApplicable;
				}
                if (PriceType == LineItemPriceType.Dealer)
                {
                    if (TwoStepUser == false || specialOrderBeforePricingSet)
                        return LineItemPricingDisplayType.NotApplicable;   
                }
			}

            // Check Always Hide setting for Customer Price and program point OnlyDisplayCustomerPrice in AProgrammingPoints.vb
            if (SharedResources.Settings.AlwaysHideCustomerPriceForQuote && PriceType == LineItemPriceType.Customer)
            {
                // Customer prices hidden for the quote are shown only in one case: customer-only
                // display is on and AllowHideCustomerPricing is off. Every other combination
                // returns "---".
                if (!SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl || (SharedResources.Settings.AppObject.AppConfig != null && SharedResources.Settings.AppObject.AppConfig.AllowHideCustomerPricing))
                {
                    return LineItemPricingDisplayType.NotApplicable;
                }
            }

			// Check to see if Tool Order is set
			if (specialOrderBeforePricingSet && SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.Off)
			{
				if (PriceCategory == LineItemPriceCategory.ListPrice)
					return LineItemPricingDisplayType.TBD;

				if (TwoStep || TwoStepUser)
					return LineItemPricingDisplayType.TBD;
				
                if (SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.On)
					return LineItemPricingDisplayType.TBD;
				
                if (SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.ToolOrderOnly && PriceType != LineItemPriceType.Customer)
					return LineItemPricingDisplayType.TBD;
			}

			// Check to see if we have automatically calculated data
			if (!m_oLineItemPricing.LineItemPricingComplete)
			{
			    var param = new LineItemControlPriceDisplayOverrideParameters(SharedResources.Settings.AppObject, SharedResources.Settings.Quote)
			    {
			        PriceType = PriceType,
			        PriceCategory = PriceCategory,
			        TwoStep = TwoStep,
			        TwoStepUser = TwoStepUser,
			        OnlyDisplayCustomerPrice = SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl,
			        DefaultPrice = DefaultPrice,
			        LineItemPricingObject = m_oLineItemPricing
			    };


                // Gets the program point information
                if (SharedResources.Settings.ProgrammingPoints.LineItemControlPriceDisplayOverride(param))
                {
                    // Enters the default information regardless of whether an under ride was entered
                    DefaultPrice = param.DefaultPrice;

                    // Checks the under ride is to be returned
                    return param.DisplayTypeToReturn;
                }

                // If we have reached here Tbd is the default
				return LineItemPricingDisplayType.TBD;
			}

			// Another default to this
			return LineItemPricingDisplayType.Calculated;
		}

		/// <summary>
		/// Calculates a price given a set of parameters to show its pricing type should show
		/// </summary>
		/// <param name="PriceType"></param>
		/// <param name="PriceCategory"></param>
		/// <param name="TwoStep"></param>
		/// <param name="TwoStepUser"></param>
		/// <param name="DefaultPrice"></param>
		/// <returns></returns>
		private LineItemPricingDisplayType PricingDisplayInformationForLineItemMaster(LineItemPriceType PriceType, LineItemPriceCategory PriceCategory, Boolean TwoStep, Boolean TwoStepUser, ref string DefaultPrice)
		{
			// Enter the calculated data, distinguishing between two steps and normal
			if (PriceType == LineItemPriceType.Customer)
			{
				if (PriceCategory == LineItemPriceCategory.Price)
				{
					if (TwoStep)
					{
						DefaultPrice = m_oLineItemPricing.Display.TwoStepPrice;
					}
					else
					{
						DefaultPrice = m_oLineItemPricing.Display.CtrPrice;
					}
				}
				else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
				{
					if (TwoStep)
					{
						DefaultPrice = m_oLineItemPricing.Display.TwoStepExtdPrice;
					}
					else
					{
						DefaultPrice = m_oLineItemPricing.Display.CtrExtdPrice;
					}
				}
				else if (PriceCategory == LineItemPriceCategory.ListPrice)
				{
					// We don't want to show list pricing in a lim only at this point
                    if (SharedResources.Settings.AppObject.AppConfig != null && SharedResources.Settings.AppObject.AppConfig.ShowCustomerListPriceOnLineItemMaster)
                    {
                        DefaultPrice = m_oLineItemPricing.Display.CtrListPrice;
                    }
                    else
                    {
                        return LineItemPricingDisplayType.NotApplicable;
                    }
				}
			}
			else if (PriceType == LineItemPriceType.Dealer)
			{
				if (PriceCategory == LineItemPriceCategory.Price)
				{
					if (TwoStepUser)
					{
						DefaultPrice = m_oLineItemPricing.Display.TwoStepPrice;
					}
					else
					{
						DefaultPrice = m_oLineItemPricing.Display.DlrPrice;
					}
				}
				else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
				{
					if (TwoStepUser)
					{
						DefaultPrice = m_oLineItemPricing.Display.TwoStepExtdPrice;
					}
					else
					{
						DefaultPrice = m_oLineItemPricing.Display.DlrExtdPrice;
					}
				}
			}
			else if (PriceType == LineItemPriceType.Manufacturer)
			{
				if (PriceCategory == LineItemPriceCategory.Price)
				{
					DefaultPrice = m_oLineItemPricing.Display.MfrPrice;
				}
				else if (PriceCategory == LineItemPriceCategory.ExtendedPrice)
				{
					DefaultPrice = m_oLineItemPricing.Display.MfrExtdPrice;
				}
			}

            // Check if Customer Price is set as the only rowis being displayed
            // Applies systemwide for online clients - overrided in PP's for each desktop client
			if (SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl)
			{
				if (PriceType == LineItemPriceType.Manufacturer || PriceCategory == LineItemPriceCategory.ListPrice)
				{
                    return LineItemPricingDisplayType.NotApplicable;
				}
				else if (PriceType == LineItemPriceType.Dealer)
				{
					if (TwoStepUser == false || m_bSpecialOrderUnitBeforePricingSet)
						return LineItemPricingDisplayType.NotApplicable;
				}
			}

            // Check Always Hide setting for Customer Price and program point OnlyDisplayCustomerPrice in AProgrammingPoints.vb
            if (SharedResources.Settings.AlwaysHideCustomerPriceForQuote && PriceType == LineItemPriceType.Customer)
            {
                if (!SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl || (SharedResources.Settings.AppObject.AppConfig != null && SharedResources.Settings.AppObject.AppConfig.AllowHideCustomerPricing))
                {
                    return LineItemPricingDisplayType.NotApplicable;
                }
            }

			// Check to see if Tool Order is set
			if (m_bSpecialOrderUnitBeforePricingSet && SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD != SpecialOrderBeforePricingSetDisplayTBD.Off)
			{
				if (PriceCategory == LineItemPriceCategory.ListPrice)
					return LineItemPricingDisplayType.TBD;

				if (TwoStep || TwoStepUser)
					return LineItemPricingDisplayType.TBD;

				if (SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.On)
					return LineItemPricingDisplayType.TBD;

				if (SharedResources.Settings.SpecialOrderBeforePricingSetDisplayTBD == SpecialOrderBeforePricingSetDisplayTBD.ToolOrderOnly && PriceType != LineItemPriceType.Customer)
					return LineItemPricingDisplayType.TBD;
			}

			// Check to see if we have tiered pricing set
			if (!m_oLineItemPricing.LineItemMasterPricingComplete)
			{
			    var param = new LineItemControlPriceDisplayOverrideParameters(SharedResources.Settings.AppObject, SharedResources.Settings.Quote)
			    {
			        PriceType = PriceType,
			        PriceCategory = PriceCategory,
			        TwoStep = TwoStep,
			        TwoStepUser = TwoStepUser,
			        OnlyDisplayCustomerPrice = SharedResources.Settings.OnlyDisplayCustomerPriceOnLIControl,
			        DefaultPrice = DefaultPrice,
			        LineItemPricingObject = m_oLineItemPricing
			    };


                // Gets the program point information
                if (SharedResources.Settings.ProgrammingPoints.LineItemMasterControlPriceDisplayOverride(param))
                {
                    // Enters the default information regardless of whether an under ride was entered
                    DefaultPrice = param.DefaultPrice;

                    // Checks the under ride is to be returned
                    return param.DisplayTypeToReturn;
                }

				return LineItemPricingDisplayType.TBD;
			}

			// Another default to this
			return LineItemPricingDisplayType.Calculated;
		}

		/// <summary>
		/// Returns the apropriate string for the display type
		/// </summary>
		/// <param name="DisplayType"></param>
		/// <param name="PriceString"></param>
		/// <returns></returns>
		private string GetPricingString(LineItemPricingDisplayType DisplayType, string PriceString)
		{
			string strToReturn = "";

			if (DisplayType == LineItemPricingDisplayType.NotApplicable)
			{
				strToReturn = "---";
			}
			else if (DisplayType == LineItemPricingDisplayType.TBD)
			{
				// An empty TbdPriceString falls back to "T.B.D.".
				if (!String.IsNullOrEmpty(SharedResources.Settings.AppObject.AppConfig.TbdPriceString))
					strToReturn = SharedResources.Settings.AppObject.AppConfig.TbdPriceString;
				else
					strToReturn = "T.B.D.";
			}
			else if (DisplayType == LineItemPricingDisplayType.Calculated)
			{
				strToReturn = PriceString;
			}

			return strToReturn;
		}

		/// <summary>
		///     Generates the image and caches it
		///     For a Line Item Master.  Uses Custom code to check first the Line Item (child) then the Line Item Master for an image
		/// </summary>
		/// <param name="imageSize"></param>
		private BitmapImage CreateImage(clsLineItemMaster oLIM, int imageSize, bool hideDimensions, bool hideText, int margin)
		{
			bool hasBlankImage = false;
			bool resizeImage = false;
			string importModel = string.Empty;

			// Get the import model from the LIM
			if (SharedResources != null && SharedResources.Settings != null && SharedResources.Settings.AppObject != null)
				importModel = SharedResources.Settings.AppObject.GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor(LineItemMaster);

			// Get whether or not a user wants the image resized to fit
			if (SharedResources.Settings != null && SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null && SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder)
				resizeImage = SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder;

			// The resize flag is set only when AllowLIMDrawingImportForSpecialOrder is on, so it
			// simply mirrors that setting. The shared helper reports a blank drawing through its
			// out parameter, and that result is copied into HasBlankImage on the next line.
			BitmapImage ReturnImage = ZALDETIA.CommonLibrary.UI.ImageHelpers.CreateImage(oLIM, imageSize, hideDimensions, hideText, margin, LineStyle.BackColor, resizeImage, importModel, SharedResources.Settings.UseWireFrameForImage, out hasBlankImage, resizeImage);

			HasBlankImage = hasBlankImage;

			return ReturnImage;
		}

		/// <summary>
		///     Checks whether a LineItem has prime containers to draw
		/// </summary>
		private bool DoesHavePrimeContainters(clsLineItem oLI)
		{
			bool toReturn = false;
			if (oLI.Image != null)
			{
				toReturn = false;
			}
			else if (oLI.SpecialUnitDrawingSet || (SharedResources.Settings != null &&
				 SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null &&
				 SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder && oLI.SpecialUnitDrawingNative != null && oLI.SpecialUnitDrawingNative.Length != 0))
			{
				toReturn = true;
			}
			else if (oLI.SerializedDrawingPrimesNative != null && oLI.SerializedDrawingPrimesNative.Length != 0)
			{
				toReturn = true;
			}
			else
				toReturn = false;

			return toReturn;
		}

		/// <summary>
		///     Checks whether a LineItem Master has prime containers to draw
		/// </summary>
		private bool DoesHavePrimeContainters(clsLineItemMaster oLIM)
		{
			bool toReturn = false;
			if (oLIM.Image != null)
			{
				toReturn = false;
			}
			else if (oLIM.HasSpecialOrderDrawing() || (SharedResources.Settings != null &&
				 SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null &&
				SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder && oLIM.SpecialUnitDrawingNative != null && oLIM.SpecialUnitDrawingNative.Length != 0))
			{
				toReturn = true;
			}
			else if (oLIM.SerializedDrawingPrimesNative != null && oLIM.SerializedDrawingPrimesNative.Length != 0)
			{
				toReturn = true;
			}
			else
				toReturn = false;

			return toReturn;
		}

		/// <summary>
		///     Gets the prime containers of a LineItem
		/// </summary>
		private ArrayList GetPrimeContainters(clsLineItem oLI)
		{
			ArrayList prime = null;

			if (oLI.Image != null)
			{
				return null;
			}
			else if (oLI.SpecialUnitDrawingSet || (SharedResources.Settings != null &&
				SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null &&
				SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder && oLI.SpecialUnitDrawingNative != null && oLI.SpecialUnitDrawingNative.Length != 0))
			{
				prime = new PrimeConverter().ConvertStreamToPrimes(oLI.SpecialUnitDrawing);
			}
			else if (oLI.SerializedDrawingPrimesNative != null && oLI.SerializedDrawingPrimesNative.Length != 0)
			{
				prime = new PrimeConverter().ConvertStreamToPrimes(oLI.SerializedDrawingPrimes);
			}
			else
				return null;

			return prime;
		}

		/// <summary>
		///     Gets the prime containers of a LineItem Master
		/// </summary>
		private ArrayList GetPrimeContainters(clsLineItemMaster oLIM)
		{
			ArrayList prime = null;
			if (oLIM.Image != null)
			{
				return null;
			}
			else if (oLIM.HasSpecialOrderDrawing() || (SharedResources.Settings != null &&
				 SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null &&
				 SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder && oLIM.SpecialUnitDrawingNative != null && oLIM.SpecialUnitDrawingNative.Length != 0))
			{
				prime = new PrimeConverter().ConvertStreamToPrimes(oLIM.SpecialUnitDrawing);
			}
			else if (oLIM.SerializedDrawingPrimesNative != null && oLIM.SerializedDrawingPrimesNative.Length != 0)
			{
				prime = new PrimeConverter().ConvertStreamToPrimes(oLIM.SerializedDrawingPrimes);
			}
			else
				return null;

			return prime;
		}

		/// <summary>
		/// Creates an image for image zoom mode with skip icon.
		/// </summary>
		/// <returns></returns>
		private BitmapImage CreateIconImageForImageZoom()
		{
			return SharedResources.Settings.LineItemAndLineItemMasterImages.GetLineItemImage(LineItemControlImages.ImageZoomSkip);
		}

		/// <summary>
		///     Generates the image for a LineItem
		/// </summary>
		private BitmapImage CreateImage(clsLineItem oLI, int imageSize, bool hideDimensions, bool hideText, int margin)
		{
			BitmapImage image = new BitmapImage();
			image.BeginInit();

			MemoryStream ms = new MemoryStream();
			Bitmap bmp = null;
			string imageCachedOverride = RegionImage.ImageOverRidePath;
			// Reset first so that a stale flag from an earlier image cannot survive, since each
			// branch below sets its own value.
			HasBlankImage = false;

			try
			{
				if (oLI.Image != null)
				{
					bmp = ZALDETIA.CommonLibrary.ImageHelpers.CreateFixedSizeImage(oLI.GetImage(), imageSize, imageSize, LineStyle.BackColor);
				}
				else if (oLI.SpecialUnitDrawingSet || (SharedResources.Settings != null &&
					SharedResources.Settings.AppObject != null && SharedResources.Settings.AppObject.AppConfig != null &&
					 SharedResources.Settings.AppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder && oLI.SpecialUnitDrawingNative != null && oLI.SpecialUnitDrawingNative.Length != 0))
				{
					string importModel = string.Empty;

					// Get the import model from the LIM
					if (SharedResources != null && SharedResources.Settings != null && SharedResources.Settings.AppObject != null)
						importModel = SharedResources.Settings.AppObject.GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor(LineItemMaster);

					// GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor may return
					// null. In that case the current override path is kept for this drawing.
					if (importModel != null)
						RegionImage.ImageOverRidePath = importModel;

					RenderDrawing renderDrawing = new RenderDrawing();
					renderDrawing.RemoveLeadingSpace = true;
					renderDrawing.HideDimensions = hideDimensions;
					renderDrawing.Margin = margin;
					renderDrawing.HideTextPrimes = hideText;
					bmp = new System.Drawing.Bitmap(imageSize, imageSize);

					try
					{
						renderDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(oLI.SpecialUnitDrawing);
						renderDrawing.DrawOnMe(System.Drawing.Graphics.FromImage(bmp), imageSize, imageSize, true, SharedResources.Settings.UseWireFrameForImage);
					}
					catch
					{
					}
					// The drawing is blank when the stream gave no primes or the conversion threw,
					// since the empty catch leaves PrimeContainers unset. That flag feeds
					// HasBlankImage for the view.
					HasBlankImage = (renderDrawing.PrimeContainers == null || renderDrawing.PrimeContainers.Count == 0);
				}
				else if (oLI.SerializedDrawingPrimesNative != null && oLI.SerializedDrawingPrimesNative.Length != 0)
				{
					string importModel = string.Empty;

					// Get the import model from the LIM
					if (SharedResources != null && SharedResources.Settings != null && SharedResources.Settings.AppObject != null)
						importModel = SharedResources.Settings.AppObject.GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor(LineItemMaster);

					if (importModel != null)
						RegionImage.ImageOverRidePath = importModel;

					bmp = new System.Drawing.Bitmap(imageSize, imageSize); ;
					RenderDrawing renderDrawing = new RenderDrawing();
					renderDrawing.RemoveLeadingSpace = true;
					renderDrawing.HideDimensions = hideDimensions;
					renderDrawing.Margin = margin;
					renderDrawing.HideTextPrimes = hideText;

					try
					{
						renderDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(oLI.SerializedDrawingPrimes);
						renderDrawing.DrawOnMe(System.Drawing.Graphics.FromImage(bmp), bmp.Width, bmp.Height, true, SharedResources.Settings.UseWireFrameForImage);
					}
					catch
					{
					}
					HasBlankImage = (renderDrawing.PrimeContainers == null || renderDrawing.PrimeContainers.Count == 0);
				}
				else
				{
					HasBlankImage = true;
					return null;
				}
			}
			finally
			{
				// RegionImage.ImageOverRidePath is static state shared by every renderer. Each
				// branch may point it at the vendor image folder, and it must be restored here
				// even on an early return or exception, or later drawings would load images from
				// the wrong path.
				RegionImage.ImageOverRidePath = imageCachedOverride;
			}

			// This is only reached when one of the drawing branches assigned bmp. The final else
			// branch returns null before this point. Here the PNG bytes in ms become the
			// StreamSource, and Dispose later closes that stream through m_oDisplayImage.
			bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
			ms.Position = 0;
			image.StreamSource = ms;
			image.EndInit();
			// Freezing makes the image read-only so WPF can share it across threads. Once frozen,
			// it cannot be modified.
			image.Freeze();

			return image;
		}
		#endregion

		#region Variables

		private ZALDETIA.CommonLibrary.LineItemDisplayType DisplayType { get; set; }

		// Whether the dirty event has already been raised for this data item
		private bool AlreadySetDirty { get; set; }

		// return image for the line.
		private BitmapImage m_oDisplayImage;

		//// Internal Line Item Pricing calculations
		private LineItemPricing m_oLineItemPricing;

		//// Flag to store whether a LIM has a special order unit whose pricing has not been set yet
		private bool m_bSpecialOrderUnitBeforePricingSet = false;

		// Local Reference of the listview item we are working with
		private WPFLineItemControlListViewItem m_oParentListViewItem;

		private VisibleFlag m_eCustomerPriceRowVisible;

        // Image size to create to display to the user
		const int m_iImageSize = 250;

		//// Vendor image
		BitmapSource m_imgVendorIcon;

		//// Vendor name
		string m_sVendorName;

		//// Vendor ID
		int m_iVendorID = 0;

		#endregion
	}
}
