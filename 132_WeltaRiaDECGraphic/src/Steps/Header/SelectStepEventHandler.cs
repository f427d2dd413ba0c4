/*
 * Signature for handlers notified when a step is selected in the header.
 */
using WeltaRia.DECGraphic.Steps;

namespace WeltaRia.DECGraphic.Steps.Header
{
    public delegate void SelectStepEventHandler(object sender, SelectStepEventArgs e);
}
