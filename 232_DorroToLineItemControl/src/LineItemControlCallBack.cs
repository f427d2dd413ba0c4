namespace DorroTo.LineItemControl
{
    using System.Windows;

    using ZALDETIA.CommonLibrary.Quotation;

    /// <summary>
    /// Delegate List
    /// </summary>
    /// <param name="clearExistingControls">Clear Controls</param>
    public delegate void RefreshLineEventHandler(bool clearExistingControls);

    /// <summary>
    /// Delegate
    /// </summary>
    /// <param name="sender">Line item whose child lines are refreshed</param>
    /// <param name="clearExistingControls">clear controls</param>
    public delegate void RefreshChildLinesEventHandler(LineItemDisplayData sender, bool clearExistingControls);
    
    /// <summary>
    /// customerCostComposite value changed event to LineItemControl object
    /// </summary>
    /// <param name="lineItemMaster">Line Item Mater</param>
    public delegate void ChangeChildLineVisiblePropertyEventHandler(clsLineItemMaster lineItemMaster);

    /// <summary>
    /// Delegate for money edited
    /// </summary>
    /// <param name="lineitemMaster">Master line item</param>
    /// <param name="lineItem">line item</param>
    /// <param name="editType">the type of edit that occurred</param>
    /// <param name="newData">data about the edit</param>
    public delegate void LineItemEditEventHandler(clsLineItemMaster lineitemMaster, 
                                                  clsLineItem lineItem, 
                                                  LineItemEditType editType, 
                                                  LineItemEditedData newData);

    /// <summary>
    /// Delegate for line item selected
    /// </summary>
    /// <param name="lineitemMaster">Master line item</param>
    /// <param name="lineItem">line item</param>
    public delegate void LineItemSelectedEventHandler(clsLineItemMaster lineitemMaster, 
                                                      clsLineItem lineItem);

    /// <summary>
    /// Delegate for line item control enter
    /// </summary>
    /// <param name="source">Sender</param>
    /// <param name="e">Event args</param>
    public delegate void LineItemControlEnterEventHandler(object source, DragEventArgs e);

    /// <summary>
    /// Delegate for the Icon Click Event
    /// </summary>
    /// <param name="iconInformation">iCon Information</param>
    public delegate void LineItemIconClickEventHandler(IconInformation iconInformation);

    /// <summary>
    /// Delegate for the button click event
    /// </summary>
    /// <param name="buttonInformation">button information based on the information passed</param>
    public delegate void LineItemButtonClickEventHandler(CellInformationButtons buttonInformation);

    /// <summary>
    /// Called by a line item control when the drag and drop property of the LineItemMaster has been changed, 
    /// used when a custom control is required
    /// </summary>
    /// <param name="sender">caller</param>
    /// <param name="enable">enable or disable drag and drop</param>
    public delegate void LineItemSetDragAndDropAllowedEventHandler(LineItemDisplayData sender, bool enable);

    /// <summary>
    /// Called when the user selects an editable control for data entry
    /// </summary>
    /// <param name="sender">The caller</param>
    /// <param name="editInProgress">True to set controls as being edited</param>
    public delegate void LineItemControlUserEditEventHandler(LineItemDisplayData sender, bool editInProgress);

    /// <summary>
    /// Called when a selected drag over/drop event on the control occurs
    /// </summary>
    /// <param name="selectedLineItemDisplayDataItems">Selected items to move</param>
    /// <param name="targetLineItemMaster">Line item control to move items to</param>
    /// <param name="e">Info about the event</param>
    public delegate void LineItemSelectedDragEventHandler(LineItemDisplayDataList selectedLineItemDisplayDataItems,
                                                          clsLineItemMaster targetLineItemMaster,
                                                          ProcessDropEventArgs<LineItemDisplayDataList> e);

    /// <summary>
    /// Called when a user is selecting the item
    /// </summary>
    /// <param name="selected">Line Item Control selected</param>
    public delegate void LineItemUserSelectedEventHandler(LineItemDisplayData selected);

    /// <summary>
    /// Method with no parameters and return type is void
    /// </summary>
    public delegate void NoParamDelegate();

    /// <summary>
    /// Delegate for calling the SetSelectedItem method from LineItemControl
    /// </summary>
    public delegate void SetSelectedItemDelegate();
}
