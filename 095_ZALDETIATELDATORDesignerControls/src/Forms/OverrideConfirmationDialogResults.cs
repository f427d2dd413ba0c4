#region Using Directives

using System.Windows.Forms;

using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Description;
using ZALDETIA.TELDATORCore.Settings;
using ZALDETIA.TELDATORCore.Objects;
using ZALDETIA.TELDATORCore.Base;
using ZALDETIA.TELDATORCore.Creators;
using ZALDETIA.TELDATORCore.Parsers;
using ZALDETIA.TELDATORCore.Compilers;
using ZALDETIA.TELDATORCore.Instructions;
using ZALDETIA.TELDATORCore.File;
using ZALDETIA.TELDATORCore.Modules;
using ZALDETIA.TELDATORCore.AttachedModules;
using ZALDETIA.TELDATORCore.Actions;
using ZALDETIA.TELDATORCore.Special.Nano;
using ZALDETIA.TELDATORCore.Exceptions;

#endregion

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// Answer to a file-overwrite prompt; Skip keeps the existing file, Overwrite replaces it.
    /// </summary>
    public enum OverrideConfirmationDialogResults
    {
        Skip, Overwrite
    }
}
