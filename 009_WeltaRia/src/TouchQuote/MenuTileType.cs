/*
 * Kinds of menu tile, from the project list through help to logout.
 */
namespace WeltaRia.TouchQuote
{
    internal enum MenuTileType
    {
        ProjectList,
        ProjectInformation,
        Project,
        Quote,
        ToggleLinePrices,        
        PresentationMode,
        QuickLinks,
        CenterPoint,
        Help,
        Logout
    }
}
