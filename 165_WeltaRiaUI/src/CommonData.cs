// CommonData, used by MullControlB's mull panel.
namespace WeltaRia.UI
{
	/// <summary>Texts the configurator's panels share.</summary>
	internal static class CommonData
	{
		/// <summary>The title of the mull panel's category.</summary>
		public static string MullFolderTitle { get { return WeltaRia.BusinessLogic.Resources.Strings.Mull; } }
	}
}
