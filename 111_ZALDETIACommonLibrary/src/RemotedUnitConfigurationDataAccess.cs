/*
 * Gets a line item master's unit configuration from a .NET Remoting TCP endpoint instead of a
 * database. It then passes the returned bytes to UnitConfigurationHelper for optional fixing and
 * conversion to native or XML. The remote proxy is created once in the constructor from the
 * configuration's address, port and server name. Before each call, SetContext stores the static
 * Token and EncryptionKey in the CallContext under those names. These statics are shared by all
 * instances and need to be set before the first call.
 */
using System;
using System.Net;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Messaging;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Hashing;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class RemotedUnitConfigurationDataAccess : IUnitConfigurationDataAccess
    {
        private int m_iSchemaVersion;
        private string m_sConnectionString;
        private IRemotedUnitConfigurationDataAccess m_oDataAccess;
        private static object m_oContextLocker = "locker";
        private static long m_iToken;
        private static byte[] m_btEncryptionKey;

        public RemotedUnitConfigurationDataAccess(FENMERORemotingConfiguration config)
        {
            this.m_oDataAccess = this.CreateRemoteComponent(config.IPAddress, config.PortNumber, config.ServerName);
        }

        public int SchemaVersion { get { return m_iSchemaVersion; } set { m_iSchemaVersion = value; } }
        public string DatabaseLocation { get { return m_sConnectionString; } set { m_sConnectionString = value; } }
        public bool EnablePOFunctionality { get; set; }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
        }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, LoadForCanceledLines);
        }

        public string UnitConfiguration(clsLineItemMaster LineItemMaster)
        {
            bool bNeedsFix;
            return (string)ObtainUnitConfiguration(LineItemMaster, false, true, out bNeedsFix, false);
        }

        private object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, bool AsZipped, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            // set initial default state...
            string sUnitConfigXML = string.Empty;
            byte[] btUnitConfigNative = null;
            NeedFixUnitConfig = false;

            if (this.m_oDataAccess != null)
            {
                this.SetContext();

                bool bNeedsFix = false;
                // The server reports whether a fix is needed, and fixing runs only when both the
                // server and the caller ask for it. oLIDList is null, so any fix is checked
                // against the master's own line items.
                UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(m_oDataAccess.GetUnitConfiguration(LineItemMaster.LineItemMasterID, out bNeedsFix), LineItemMaster, null, (AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML), (bNeedsFix && FixUnitConfigIfAppropriate), out sUnitConfigXML, out btUnitConfigNative, this.EnablePOFunctionality, LoadForCanceledLines);
                // Example: the server says a fix is needed and data comes back. A caller that
                // passed false gets true, and a caller that passed true gets false.
                NeedFixUnitConfig = (!FixUnitConfigIfAppropriate && bNeedsFix && ((btUnitConfigNative != null && btUnitConfigNative.Length > 0) || !string.IsNullOrEmpty(sUnitConfigXML)));
            }
            if (AsZipped)
            {
                return btUnitConfigNative;
            }
            else
            {
                return sUnitConfigXML;
            }
        }

        /// <summary>
        /// Write-only; SetContext is its only reader, so a value set here applies to later calls on
        /// every instance.
        /// </summary>
        public static long Token
        {
            set
            {
                m_iToken = value;
            }
        }

        /// <summary>
        /// Write-only and shared by all instances, like Token; SetContext reads it on each call.
        /// </summary>
        public static byte[] EncryptionKey
        {
            set
            {
                m_btEncryptionKey = value;
            }
        }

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
            return (IRemotedUnitConfigurationDataAccess)Activator.GetObject(typeof(IRemotedUnitConfigurationDataAccess), "tcp://" + IPAddress + ":" + TCPPort.ToString() + "/" + ServerName);
        }
    }
}
