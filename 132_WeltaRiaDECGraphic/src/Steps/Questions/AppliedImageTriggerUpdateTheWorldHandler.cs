/*
 * Signature for handlers of an applied image trigger's update event, carrying plain EventArgs.
 */
using System;

namespace WeltaRia.DECGraphic.Steps.Questions
{
    public delegate void AppliedImageTriggerUpdateTheWorldHandler(object sender, EventArgs e);
}
