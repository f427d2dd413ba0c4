/*
 * Signature for handlers of a click on a differs element.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    public delegate void DiffersClickedEventHandler(object sender, DiffersClickedEventArgs e);
}
