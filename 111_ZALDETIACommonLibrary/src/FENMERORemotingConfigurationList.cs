/*
 * Builds the set of remote server configurations from XML whose root is RemoteServers, turning
 * each child node into a FENMERORemotingConfiguration. After loading, a lone server is marked as
 * the default. ValidateSettings then checks the IDs and the default and stores the first problem
 * it finds in ConfigurationErrorMessage. GetActiveConfig picks a server for a user's ID and
 * returns null whenever validation failed. Outside code can only read the list, and its list
 * interface passes straight through to the inner list.
 */
using System;
using System.Xml;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class FENMERORemotingConfigurationList : IReadOnlyList<FENMERORemotingConfiguration>
    {

        string m_sConfigurationErrorMessage;
        List<FENMERORemotingConfiguration> m_oConfigurations;

        public FENMERORemotingConfigurationList()
        {
            // A null message means valid, so the parameterless constructor gives an empty, valid
            // list.
            this.m_sConfigurationErrorMessage = null;
            this.m_oConfigurations = new List<FENMERORemotingConfiguration>();
        }

        public FENMERORemotingConfigurationList(string sXML)
            : this()
        {
            XmlDocument oXml = new XmlDocument();
            oXml.LoadXml(sXML);

            // The path is relative to the document, so RemoteServers must be the root element.
            // Otherwise no servers are loaded and the list stays empty.
            XmlNode oServerNode = oXml.SelectSingleNode("RemoteServers");
            if (oServerNode != null)
            {
                foreach (XmlNode oNode in oServerNode.ChildNodes)
                {
                    // Each configuration starts from the defaults and is overridden by its own
                    // child elements.
                    FENMERORemotingConfiguration oConfig = new FENMERORemotingConfiguration(oNode);
                    this.m_oConfigurations.Add(oConfig);
                }
            }

            // With exactly one server, it becomes the default whatever its DefaultServer element
            // said, so requests for ID 0 still find it.
            if (this.m_oConfigurations.Count == 1)
            {
                this.m_oConfigurations[0].DefaultServer = true;
            }
            // Runs once all servers are added. An empty RemoteServers element gives no error, but
            // GetActiveConfig then returns null for every ID.
            ValidateSettings();
        }

        /// <summary>
        /// ID 0 returns the first enabled server marked as default, -1 returns null, and any other
        /// ID returns the first enabled server with that ID. Any validation error makes the result
        /// null, as does a match that is disabled. Example: with server 1 (default, disabled) and
        /// server 2 (enabled), ID 0 gives null and ID 2 gives server 2.
        /// </summary>
        public FENMERORemotingConfiguration GetActiveConfig(int UserServerID)
        {
            FENMERORemotingConfiguration activeConfig = null;
            if (UserServerID == 0)
            {
                if (this.m_sConfigurationErrorMessage == null)
                {
                    foreach (FENMERORemotingConfiguration config in this)
                    {
                        if (config.DefaultServer && config.Enabled)
                        {
                            activeConfig = config;
                            break;
                        }
                    }
                }

            }
            else if (UserServerID == -1)
            {
                activeConfig = null;
            }
            else
            {

                if (this.m_sConfigurationErrorMessage == null)
                {
                    foreach (FENMERORemotingConfiguration config in this)
                    {
                        if (config.ServerID == UserServerID && config.Enabled)
                        {
                            activeConfig = config;
                            break;
                        }
                    }
                }
                else
                {
                    activeConfig = null;
                }
            }

            return (activeConfig);
        }
        #region IReadOnlyList
        //***************************************************************************
        // Implement the Class IReadOnlyList 
        // To simplify and save time we will use the logic in the core framework
        //***************************************************************************
        /// <summary>
        /// Indexer 
        /// </summary>
        /// <param name="index">Index to return</param>
        /// <returns>Returns Requested Class</returns>
        public FENMERORemotingConfiguration this[int index]
        {
            get
            {
                return (this.m_oConfigurations[index]);
            }
        }

        /// <summary>
        /// Check Count Setting
        /// </summary>
        public int Count
        {
            get
            {
                return (this.m_oConfigurations.Count);
            }
        }

        /// <summary>
        /// Get the Enumerator
        /// </summary>
        public IEnumerator<FENMERORemotingConfiguration> GetEnumerator()
        {
            return (this.m_oConfigurations.GetEnumerator());
        }

        /// <summary>
        /// Non Generic version of IEnumerable
        /// </summary>
        /// <returns>Returns Enumerator</returns>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return (this.m_oConfigurations.GetEnumerator());
        }

        #endregion IReadOnlyList

        private void ValidateSettings()
        {
            // Resets the message first, so each call starts out valid.
            this.m_sConfigurationErrorMessage = null;
            if (this.m_oConfigurations.Count > 1)
            {
                Dictionary<int, int> dctIDs = new Dictionary<int, int>();
                foreach (FENMERORemotingConfiguration config in this)
                {
                    // With several servers, each ID must be neither DEFAULT_SERVER nor NO_SERVER
                    // and must be unique, and the loop stops at the first problem. Example: IDs 1
                    // and 1 produce the duplicate message on the second server.
                    if (config.ServerID == FENMERORemotingConfiguration.DEFAULT_SERVER || config.ServerID == FENMERORemotingConfiguration.NO_SERVER)
                    {
                        this.m_sConfigurationErrorMessage = "ERROR - Remoting ServerID is not set correctly.  The ServerID node must be set to a value greater than 0.";
                    }
                    else
                    {
                        if (!dctIDs.ContainsKey(config.ServerID))
                        {
                            dctIDs.Add(config.ServerID, config.ServerID);
                        }
                        else
                        {
                            this.m_sConfigurationErrorMessage = "ERROR - Remoting ServerID is not set correctly.  The ServerID node must be set if you have 2 or more servers defined in the config file.";
                        }
                    }
                    if (this.m_sConfigurationErrorMessage != null)
                    {
                        break;
                    }
                }

                // A default is required only once the IDs pass. More than one default is allowed,
                // and GetActiveConfig takes the first.
                if (this.m_sConfigurationErrorMessage == null || this.m_sConfigurationErrorMessage.Length == 0)
                {
                    // verify there is a default server
                    bool bDefaultFound = false;
                    foreach (FENMERORemotingConfiguration config in this)
                    {
                        if (config.DefaultServer)
                        {
                            bDefaultFound = true;
                            break;
                        }
                    }
                    if (!bDefaultFound)
                    {
                        this.m_sConfigurationErrorMessage = "ERROR - More than 1 remoting server is defined, but no server is set as the default. Set the 'DefaultServer' node to true for the server that users should use by default in the configuration file.";
                    }
                }
            }
            else if (this.m_oConfigurations.Count == 1)
            {
                // A single server only needs a usable ID, because the constructor has already made
                // it the default.
                if (this.m_oConfigurations[0].ServerID == FENMERORemotingConfiguration.DEFAULT_SERVER || this.m_oConfigurations[0].ServerID == FENMERORemotingConfiguration.NO_SERVER)
                {

                    this.m_sConfigurationErrorMessage = "ERROR - Remoting ServerID is not set correctly.  The ServerID node must be set to a value greater than 0.";
                }
            }
        }

        public string ConfigurationErrorMessage
        {
            get
            {
                return this.m_sConfigurationErrorMessage;
            }
        }
    }
}
