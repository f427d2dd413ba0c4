/*
 * Enum of four branding levels, numbered from User as 0 to Default as 3.
 */
namespace ZALDETIA.WCF
{
    public enum BrandingLevel
    {
        User,
        Client,
        Enterprise,
        Default
    }
}
