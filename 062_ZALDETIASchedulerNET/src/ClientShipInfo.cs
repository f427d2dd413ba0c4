/*
 * Pairs a client's Guid ID with a name and a ship state string.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class ClientShipInfo
    {
        private Guid m_gID;
        private string m_sName;
        private string m_sShipState;

        /// <summary>
        /// ID starts as Guid.Empty and both strings as empty, so a new instance returns no null
        /// until a setter assigns one.
        /// </summary>
        public ClientShipInfo()
        {
            m_gID = Guid.Empty;
            m_sName = "";
            m_sShipState = "";
        }

        public Guid ID
        {
            get { return m_gID; }
            set { m_gID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public string ShipState
        {
            get { return m_sShipState; }
            set { m_sShipState = value; }
        }
    }
}
