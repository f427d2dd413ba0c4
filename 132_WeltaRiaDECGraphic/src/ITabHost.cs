#region using Directives

using System.Collections.Generic;
using System.Windows;

#endregion

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Defines the behaviors requried by my config ux controls tab host components.
    /// </summary>
    public interface ITabHost
    {
        /// <summary>
        /// Adds a new tab to the host based on the specific tab type.
        /// </summary>
        void AddTab(string TabName, GraphicDecDefaultTabOptions TabType);

        /// <summary>
        /// Chooses the tab that is shown first.
        /// </summary>
        void InitializeStartTab(GraphicDecDefaultTabOptions TabType);
        /// <summary>
        /// Gets an IEnumerable containing the tab's constituent UX components.
        /// </summary>
        IEnumerable<IUXConfiguratorTab> GetConstituentTabs();
        
        /// <summary>
        /// Gets a reference to the constituent tab
        /// </summary>
        IUXConfiguratorTab GetCurrentTab();

        /// <summary>
        /// Tears down the host and its tabs; the host is not used afterwards.
        /// </summary>
        void Destroy();

        /// <summary>
        /// Sets the style attributes for the tab host.
        /// </summary>
        void SetStyles(ResourceDictionary Styles);

        /// <summary>
        /// Clears the style attributes for the tab host.
        /// </summary>
        void ClearStyles();
    }
}
