/*
 * Holds a brand ID, a configurator ID and a version number, all fixed at construction. It renders
 * them as one pipe-joined string, which ToString builds on its first call and then keeps.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace DorroTo.LineItemControl
{
    public class PKAvailableVars
    {
        string m_sToString;
        #region props
        public int BrandID { get; private set; }
        public Guid ConfiguratorID { get; private set; }
        public int PKVersion { get; private set; }
        #endregion
        public PKAvailableVars (int brandID, Guid configuratorID, int pkVersion)
        {
            this.BrandID = brandID;
            this.ConfiguratorID = configuratorID;
            this.PKVersion = pkVersion;
        }

        public override string ToString()
        {
            // Caching holds because the properties have private setters and only the constructor
            // sets them. Example: brand 3 and version 2 give "3|", then the GUID, then "|2".
            if (m_sToString == null)
            {
                m_sToString = this.BrandID.ToString() + "|" + this.ConfiguratorID.ToString() + "|" + this.PKVersion.ToString();
            }
            return m_sToString;
        }
    }
}
