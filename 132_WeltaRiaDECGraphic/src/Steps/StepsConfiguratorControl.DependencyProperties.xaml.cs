#region Using Directives
using System.Windows;
#endregion // Using Directives

namespace WeltaRia.DECGraphic.Steps
{
	#region StepsConfiguratorControl
	/// <summary>
	/// The main portion of the Steps configurator is handled by StepsConfiguratorControl which is a class extending UserControl.
	/// 
	/// In order to not clutter the code file too much this class has been broken into partial write-ups for easier maintenance. 
	/// 
	/// </summary>
	public partial class StepsConfiguratorControl
	{
		#region Dependency Properties
		/// <summary>
		/// Dependency property backing IsSubconfigurator so it can be bound to
		/// </summary>
		public static readonly DependencyProperty IsSubconfiguratorProperty = DependencyProperty.Register("IsSubconfigurator", typeof(bool), typeof(StepsConfiguratorControl));

		/// <summary>
		/// Dependency property backing BehindSubconfigurator so it can be bound to
		/// </summary>
		public static readonly DependencyProperty BehindSubconfiguratorProperty = DependencyProperty.Register("BehindSubconfigurator", typeof(bool), typeof(StepsConfiguratorControl));
		#endregion // Dependency Properties
	}
	#endregion // StepsConfiguratorControl
}
