using ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{
    /// <summary>
    /// None is the default value, used before the dialog has returned a result.
    /// </summary>
    public enum DecDialogResults
    {
        None,
        Cancel,
        Accept,
        AcceptNew,
        AcceptCopy,
        SwitchConfigurator,
        // Named by 059's window and door configurator (appended).
        FormAccepted = 6,
        // Named by the DEC screens (appended).
        OK = 9
    }

    public interface IDecInterface
    {
        #region design change code

        /// <summary>
        /// This property is used for designchange.  It is used when ending DECDoorHardwareMode and switching to DECDesignChangeMode.  At this point there is no Configuration in
        /// Cosmos for design change.  The only way Cosmos knows what door we are attempting to modify is the selected quickcode which is why it is passed in.
        /// </summary>
        string QuickCodeForSwitch { get; }

        /// <summary>
        /// This property is used for designchange.  It is used when ending DECDoorHardwareMode and switching to DECDesignChangeMode.  At this point there is no Configuration in
        /// Cosmos for design change.  The only way Cosmos knows what door we are attempting to modify is the selected search tab quickcode
        /// </summary>  
        ConfiguratorTypes TypeForSwitch { get; }

        /// <summary>
        /// These two are set-only, so the dialog's buttons are shown or hidden from outside and
        /// cannot be read back.
        /// </summary>
        bool PartsButtonVisible { set; }

        bool AcceptNewVisible { set; }


        #endregion

        /// <summary>
        /// Retrives the result preference value from the dialog.
        /// </summary>
        DecDialogResults DecDialogResult { get; }

        /// <summary>
        /// Retrieves the value of this configurators Grille preferences, after being set in DEC.
        /// </summary>
        int GrillePrefsUsed { get; }

        /// <summary>
        /// Retrieves the value of this configurators Window preferences, after being set in DEC.
        /// </summary>
        int WindowPrefsUsed { get; }

        /// <summary>
        /// Retrieves the value of this configurators Wrap preferences, after being set in DEC.
        /// </summary>
        int WrapPrefsUsed { get; }
    }
}
