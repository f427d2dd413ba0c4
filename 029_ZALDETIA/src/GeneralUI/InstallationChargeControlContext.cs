// InstallationChargeControlContext, used by ctlInstallationChargesControl, which sets itself up for one of these
// (Initialize, SetControlContext, UpdateToolStripButtons).
namespace ZALDETIA.GeneralUI
{
    public enum InstallationChargeControlContext
    {
        /// <summary>Managing the shared charges (empty client): add, edit, delete, copy, categories.</summary>
        Normal,
        /// <summary>The charges of a quote: categories of the quote's client, quantity columns, overrides.</summary>
        Quote,
        /// <summary>The charges of one client (the control's ClientID).</summary>
        Client
    }
}
