using System;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Represents method that handles a PageUp event.
    /// </summary>
    public delegate void PageUpEventHandler(object sender, EventArgs e);
}
