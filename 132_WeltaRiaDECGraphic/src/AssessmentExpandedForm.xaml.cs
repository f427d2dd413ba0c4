/*
 * Modal window that hosts the expanded assessment control for one line item. It takes the parent
 * window's width, and on first render it moves to the parent's left edge, centred vertically on
 * the parent.
 */
using System.Windows;
using System.Windows.Interop;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic
{
    using Window = System.Windows.Window;
	/// <summary>
	/// Interaction logic for AssessmentExpandedForm.xaml
	/// </summary>
	public partial class AssessmentExpandedForm : ZALDETIA.CommonLibrary.WPFWindowWrapper
	{
		Window m_oParentWindow;

		public AssessmentExpandedForm(Window ParentWindow, System.Collections.Generic.List<AssessmentTileViewModel> tileData, ResourceDictionary styles, clsLineItemMaster LIM, clsLineItem LI, CombinedProductSelectionAndDECConfiguration Configuration)
		{
			this.InitializeComponent();
			Title = "TouchQuote Assessment";
			m_oParentWindow = ParentWindow;
			Width = ParentWindow.ActualWidth;
			// Passing this form as the parent makes it the owner of image dialogs opened from its
			// tiles.
			assessmentControl.LoadData(tileData, LIM, LI, Configuration, styles, this);
		}

		/// <summary>
		/// ContentRendered can fire more than once, so positioning runs only the first time.
		/// </summary>
		bool m_ContentRendered = false;
		private void WPFWindowWrapper_ContentRendered(object sender, System.EventArgs e)
		{
			if (!m_ContentRendered)
			{
				m_ContentRendered = true;
				ZALDETIA.CommonLibrary.UIHelper.RECT oParentWindowRect;
				ZALDETIA.CommonLibrary.UIHelper.GetWindowRect(new WindowInteropHelper(m_oParentWindow).Handle, out oParentWindowRect);
				// The rectangle is treated as device pixels and converted to device-independent
				// units, which Left and Top use.
				System.Windows.Point oParentTopLeft = PresentationSource.FromVisual(m_oParentWindow).CompositionTarget.TransformFromDevice.Transform(new System.Windows.Point(oParentWindowRect.Left, oParentWindowRect.Top));
				Left = oParentTopLeft.X;
				// Centres vertically: a parent 800 high and a form 500 high give the parent's top
				// plus 150.
				Top = oParentTopLeft.Y + (m_oParentWindow.ActualHeight - ActualHeight) / 2;
			}
		}
	}
}
