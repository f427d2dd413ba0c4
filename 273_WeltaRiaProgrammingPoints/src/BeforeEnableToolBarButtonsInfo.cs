using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Lets a hook adjust which toolbar buttons are enabled, disabled or shown before they are
    /// applied.
    /// </summary>
    public class BeforeEnableToolBarButtonsInfo : BaseQuoteProgrammingPointParams
    {
        public BeforeEnableToolBarButtonsInfo(List<ToolBarButtonTypesForPP> buttonsToDisable, List<ToolBarButtonTypesForPP> buttonsToEnable, List<ToolBarButtonTypesForPP> enabledButtons, clsQuotation quote, clsApplicationObject appObject, bool isDirty, bool canClickOrder)
            : base(appObject, quote)
        {
            ButtonsToDisable = buttonsToDisable;
            ButtonsToEnable = buttonsToEnable;
            EnabledButtons = enabledButtons;
            IsDirty = isDirty;
            // Passed in from the caller; the hook can change this to control whether Order can be
            // clicked.
            CanClickOrder = canClickOrder;
        }

        // These are the buttons that the application logic wants to disable
        public List<ToolBarButtonTypesForPP> ButtonsToDisable { get; set; }

        // These are the buttons that the application logic wants to enable
        public List<ToolBarButtonTypesForPP> ButtonsToEnable { get; set; }

        // These are the buttons that the application logic has already enabled
        public List<ToolBarButtonTypesForPP> EnabledButtons { get; set; }

        /// <summary>
        /// Not set in the constructor, so it is null unless a hook assigns a dictionary.
        /// </summary>
        public Dictionary<ToolBarButtonTypesForPP, bool> ButtonsVisibility { get; set; }

        public bool IsDirty { get; set; }

        public bool CanClickOrder { get; set; }
    }
}
