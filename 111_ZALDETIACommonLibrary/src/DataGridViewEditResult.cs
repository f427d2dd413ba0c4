/*
 * Two outcomes of a grid edit: Cancel is 0, Commit 1.
 */
using System.Windows;
using System.Windows.Forms;
using System.Windows.Interop;

namespace ZALDETIA.CommonLibrary
{
    public enum DataGridViewEditResult
    {
        Cancel,
        Commit
    }
}
