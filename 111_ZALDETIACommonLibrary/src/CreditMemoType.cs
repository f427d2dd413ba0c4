/*
 * Pairs a credit memo type's Guid with its display name; a new instance starts with Guid.Empty and
 * an empty name.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;

    public class CreditMemoType
    {
        private Guid m_ID;
        private string m_Name;

        public CreditMemoType()
        {
            m_ID = Guid.Empty;
            m_Name = String.Empty;
        }

        public Guid ID
        {
            get { return m_ID; }
            set { m_ID = value; }
        }

        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }
    }
}
