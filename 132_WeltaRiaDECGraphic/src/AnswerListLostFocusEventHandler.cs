/*
 * Signature for handlers called when an answer list loses focus, carrying plain EventArgs.
 */
using System;
using WeltaRia.DECGraphic;

namespace WeltaRia.DECGraphic
{
	public delegate void AnswerListLostFocusEventHandler(
		object sender, EventArgs e);
}
