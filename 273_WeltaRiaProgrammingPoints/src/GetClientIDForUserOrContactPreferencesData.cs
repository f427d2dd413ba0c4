/*
 * Carries a client GUID alongside the application object. The ID is writable, so code receiving
 * the object can replace it on the same instance.
 */
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class GetClientIDForUserOrContactPreferencesData : BaseProgrammingPointParams
    {
        private Guid m_oClientID;

        public GetClientIDForUserOrContactPreferencesData(ZALDETIA.ApplicationObject.clsApplicationObject appObject, Guid clientID)
            : base(appObject)
        {
            m_oClientID = clientID;
        }

        public Guid ClientID
        {
            get { return m_oClientID; }
            set { m_oClientID = value; }
        }
    }
}
