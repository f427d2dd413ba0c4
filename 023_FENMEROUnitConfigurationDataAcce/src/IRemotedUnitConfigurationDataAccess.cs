/*
 * Declares the remote call that returns a line item master's configuration bytes along with a
 * flag.
 */
namespace FENMERO.UnitConfigurationDataAccess
{
   using System;

   public interface IRemotedUnitConfigurationDataAccess
   {
      /// <summary>
      /// Callers treat the out flag as meaning that the bytes came from a hash code.
      /// </summary>
      byte[] GetUnitConfiguration(Guid LineItemMasterID,out bool FixXML);
   }
}
