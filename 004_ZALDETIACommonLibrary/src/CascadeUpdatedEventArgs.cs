using System;
namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// EventArgs for the event returned by <see cref="CascadeHelper"/>
    /// when the user modifies the drop down values.
    /// </summary>
    public class CascadeUpdatedEventArgs : EventArgs
    {

    }
}
