/*
 * Contract for a configurator tab. It exposes its window group and data access, and it can be
 * refreshed, destroyed, and given or cleared styles.
 */
#region using Directives

using System.Windows;
using System.Windows.Controls;

#endregion

namespace WeltaRia.DECGraphic
{
	public interface IUXConfiguratorTab
	{

        #region Public Properties

        AWindowGroup WindowGroup { get; set; }
        WeltaRia.Data.IAppDataAccess AppDataAccess { get; set; }

		#endregion
		#region Public Methods
        void Destroy ();
        void Refresh ();
		void SetStyles(ResourceDictionary Styles);
		void ClearStyles();
		#endregion
	}
}
