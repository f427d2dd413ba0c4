using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// Hanldes the PreviewAnswerDrawingClick event.
	/// </summary>
	public delegate void PreviewAnswerDrawingEventHandler(
		object sender, PreviewAnswerDrawingEventArgs e);
}
