/*
 * Names two kinds of cell, edit and image, as enum values.
 */
using System.Windows.Forms;

namespace ZALDETIA {
	#region Classes

    public enum CellTypes {
        EditCell,
        ImageCell
    };

	#endregion

}
