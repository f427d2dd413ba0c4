/*
 * Defines the two choices when confirming an overwrite: skip it or overwrite.
 */
#region Using Directives

using System.Windows.Forms;

using ZALDETIA.TELDATORCore;

#endregion

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    public enum OverrideConfirmationDialogResults
    {
        Skip, Overwrite
    }
}
