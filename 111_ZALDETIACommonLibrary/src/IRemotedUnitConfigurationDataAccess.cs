/*
 * Callers get configuration bytes by Guid, plus an out FixXML flag.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public interface IRemotedUnitConfigurationDataAccess
    {
        byte[] GetUnitConfiguration(Guid LineItemMasterID, out bool FixXML);
    }
}
