/*
 * Carries the data for a grid copy or paste event: the grid object, the kind of grid control it
 * is, and which copy or paste operation applies. The parameterless constructor leaves all three at
 * their defaults; the other sets each from its arguments.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class GridCopyPasteEventArgs : EventArgs
    {
        #region Properties
        public GridControlTypes GridControlType { get; set; }
        public object GridControl { get; set; }
        public GridCopyPasteFunctionTypes FuntionType { get; set; }
        #endregion

        #region Constructors

        public GridCopyPasteEventArgs()
            : base()
        { }

        public GridCopyPasteEventArgs(object Grid, GridControlTypes ControlType, GridCopyPasteFunctionTypes CopyPasteFuntionType)
        {
            this.GridControl = Grid;
            this.GridControlType = ControlType;
            this.FuntionType = CopyPasteFuntionType;
        }
        #endregion
    }
}
