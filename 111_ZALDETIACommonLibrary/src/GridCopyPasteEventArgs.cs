/*
 * Event data for a grid copy or paste: the grid object, its control kind and the requested
 * function, filled by the three-argument constructor or by the setters.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
  public class GridCopyPasteEventArgs : EventArgs
  {
    public GridControlTypes GridControlType { get; set; }

    public object GridControl { get; set;  }

    public GridCopyPasteFunctionTypes FuntionType { get; set; }

    public GridCopyPasteEventArgs()
    {
    }

    public GridCopyPasteEventArgs(object Grid, GridControlTypes ControlType, GridCopyPasteFunctionTypes CopyPasteFuntionType)
    {  
      GridControl = Grid;
      GridControlType = ControlType;
      FuntionType = CopyPasteFuntionType;
    }
  }


}
