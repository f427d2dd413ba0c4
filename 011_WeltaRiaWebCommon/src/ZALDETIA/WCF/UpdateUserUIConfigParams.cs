// UpdateUserUIConfigParams, used by 106 and 072: a user's colors and logos of the tablet quoting, at the level of the
// row they come from.
using System;

namespace ZALDETIA.WCF
{
    public class UpdateUserUIConfigParams
    {
        public string titlebarcolor { get; set; }
        public string activebuttoncolor { get; set; }
        public string titlebarlogo { get; set; }
        public string watermarklogo { get; set; }

        /// <summary>
        /// A configuration row for a user is the user's, else one for a client is the client's, else it is the enterprise's.
        /// </summary>
        public static BrandingLevel GetBrandingLevelFromDBRowClientAndUser(Guid? userID, Guid? clientID)
        {
            if (userID.HasValue)
                return BrandingLevel.User;
            return clientID.HasValue ? BrandingLevel.Client : BrandingLevel.Enterprise;
        }

        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadInto(xml, this);
        }
    }
}
