/*
 * Pairs an info link URL with a brand ID, both as public mutable fields.
 */
namespace WeltaRia.DECGraphic
{
    public class InfoLinkInfo
    {
        public string InfoLinkURL;
        public int BrandID;

        public InfoLinkInfo(string InfoLinkURL, int brandID)
        {
            this.InfoLinkURL = InfoLinkURL;
            BrandID = brandID;
        }
    }
}
