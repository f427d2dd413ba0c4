/*
 * Loads unit configuration through a .NET Remoting proxy over TCP. Before each remote call, the
 * static token and encryption key set through SetStaticProps are copied into CallContext. The
 * returned bytes are always passed through UnitConfigurationHelper, which produces the zipped
 * native form or the string form.
 */
using System;
using System.Runtime.Remoting.Messaging;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;

namespace FENMERO.UnitConfigurationDataAccess
{
   public class RemotedUnitConfigurationDataAccess : IUnitConfigurationDataAccess
   {
      /// <summary>
      /// Activator.GetObject only builds a proxy, so the server is first contacted on the first
      /// GetUnitConfiguration call.
      /// </summary>
      public RemotedUnitConfigurationDataAccess(FENMERORemotingConfiguration config, RemotedUnitConfigurationDataAccessConfiguration configuration)
      {
         m_oDataAccess = CreateRemoteComponent(config.IPAddress, config.PortNumber, config.ServerName);
         this._configuration = configuration;
      }
      private readonly RemotedUnitConfigurationDataAccessConfiguration _configuration;
      private readonly IRemotedUnitConfigurationDataAccess m_oDataAccess;

      public string DatabaseLocation
      {
         // This returns the configured connection string even though the data itself comes from
         // the remote server.
         get { return _configuration.ConnectionString; }
      }
      public bool EnablePOFunctionality
      {
         get { return _configuration.EnablePOFunctionality; }
      }

      public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
      {
         return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig,false);

      }

      public byte[] UnitConfigurationNative(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig,bool LoadForCanceledLines)
      {
          return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, LoadForCanceledLines);
      }

      public string UnitConfiguration(clsLineItemMaster LineItemMaster)
      {
         bool NotUsed;
         return (string)ObtainUnitConfiguration(LineItemMaster, false, true, out NotUsed,false);
      }

      /// <summary>
      /// When the proxy is null, this returns an empty string or null bytes. No line item ID list
      /// is sent to the helper, and a fix is applied only when the data came from a hash code and
      /// the caller asked for it.
      /// </summary>
      private object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, bool AsZipped, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig,bool LoadForCanceledLines)
      {
         string strUnitConfig = string.Empty;
         byte[] btUnitConfigNative = null;
         NeedFixUnitConfig = false;
         if (m_oDataAccess != null)
         {

   
               // The token and key must be in CallContext before the remote call so they travel
               // with it.
               SetContext();
               bool FromHashCode;
               UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(
                  m_oDataAccess.GetUnitConfiguration(LineItemMaster.LineItemMasterID, out FromHashCode),
                  LineItemMaster,
                  null,
                  AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML,
                  FromHashCode && FixUnitConfigIfAppropriate,
                  out strUnitConfig,
                  out btUnitConfigNative,
                  EnablePOFunctionality, LoadForCanceledLines
                  );
               // True only when the data came from a hash code, no fix was requested, and the
               // helper produced data in either form.
               NeedFixUnitConfig = (!FixUnitConfigIfAppropriate) && FromHashCode && ((btUnitConfigNative != null) && (btUnitConfigNative.Length > 0) || !string.IsNullOrEmpty(strUnitConfig));


         }

         if (AsZipped)
            return btUnitConfigNative;
         else
            return strUnitConfig;
      }
      /// <summary>
      /// These values are shared by every instance. Until this is called, each remote call carries
      /// a token of 0 and a null key.
      /// </summary>
      public static void SetStaticProps(long token, byte[] encryptionKey)
      {
         lock (m_oContextLocker)
         {
            m_iToken = token;
            m_btEncryptionKey = encryptionKey;
         }
      }
      /// <summary>
      /// One lock guards both writes and SetContext, so the token and key are always read as a
      /// matching pair.
      /// </summary>
      private static object m_oContextLocker = new object();
      private static long m_iToken;
      private static byte[] m_btEncryptionKey;
      private void SetContext()
      {
         lock (m_oContextLocker)
         {
            CallContext.SetData("Token", m_iToken);
            CallContext.SetData("EncryptionKey", m_btEncryptionKey);
         }
      }
      private IRemotedUnitConfigurationDataAccess CreateRemoteComponent(string IPAddress, int TCPPort, string ServerName)
      {
         return (IRemotedUnitConfigurationDataAccess)Activator.GetObject(typeof(IRemotedUnitConfigurationDataAccess),
            "tcp://" + IPAddress + ":" + TCPPort.ToString() + "/" + ServerName);
      }
   }
}
