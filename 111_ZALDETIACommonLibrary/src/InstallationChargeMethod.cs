// How line-level installation charges are worked out.
namespace ZALDETIA.CommonLibrary
{
    public enum InstallationChargeMethod
    {
        /// <summary>
        /// Members after FlatRate take the next integers in order, so PerLine is 1 and
        /// WITHIN_LINE_ITEM is 15; inserting a member renumbers every one after it.
        /// </summary>
        FlatRate = 0,
        PerLine,
        Absolute,
        Relative,
        Client,
        LabelGroup,
        LabelClient,
        CustomModule,
        OptIn,
        OptOut,
        DealerCharges,
        ClientCharges,
        TaskVsBOMVendor,
        TaskVsClient,
        WITHIN_INSTALLATION_CHARGE_CODE,
        WITHIN_LINE_ITEM
    }
}
