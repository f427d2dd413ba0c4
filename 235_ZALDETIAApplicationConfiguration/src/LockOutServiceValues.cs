using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// A collection of LockOutServiceValue 
    /// </summary>
    public class LockOutServiceValues : IEnumerable<LockOutServiceValue>
    {
        private List<LockOutServiceValue> m_oValues;

        /// <summary>
        /// Constructor
        /// </summary>
        public LockOutServiceValues()
        {
            m_oValues = new List<LockOutServiceValue>();
        }

        /// <summary>
        /// for deserializing
        /// </summary>
        internal LockOutServiceValues(XmlNode LockOutServiceValues)
            : this()
        {
            // A null node or one with another name gives an empty collection.
            if ((LockOutServiceValues != null) && (LockOutServiceValues.Name.ToLower() == "lockoutservicevalues"))
            {
                foreach (XmlNode n in LockOutServiceValues.ChildNodes)
                {
                    // Each child is loaded even if it is not a LockOutServiceValue element. Such a
                    // child adds an entry with only defaults: null Name and zero dates.
                    LockOutServiceValue temp = new LockOutServiceValue();
                    temp.LoadSerialization(n);
                    m_oValues.Add(temp);
                }
            }
        }

        /// <summary>
        /// Retrieve a LockOutServiceValue by name. If there are
        /// multiples by that name, just the first one is returned.
        /// </summary>
        /// <param name="Name"></param>
        /// <returns>null if the name is not found</returns>
        public LockOutServiceValue RetrieveByName(string Name)
        {
            LockOutServiceValue foundValue = null;

            foreach (LockOutServiceValue serviceValue in m_oValues)
            {
                // Comparison is ordinal and case-sensitive. The first match is returned in
                // configuration order.
                if(serviceValue.Name == Name)
                {
                    foundValue = serviceValue;
                    break;
                }
            }
            return foundValue;
        }

        /// <summary>
        /// Retrieve a LockOutServiceValue by quick code. If there are
        /// multiples by that quick code, just the first one is returned.
        /// </summary>
        /// <param name="QuickCode"></param>
        /// <returns>null if quick code is not found</returns>

        public LockOutServiceValue RetrieveByQuickCode(string QuickCode)
        {
            LockOutServiceValue foundValue = null;

            foreach(LockOutServiceValue serviceValue in m_oValues)
            {
                if(serviceValue.NCPQuickCode == QuickCode)
                {
                    foundValue = serviceValue;
                    break;
                }
            }
            return foundValue;
        }

        #region IEnumerable<LockOutServiceValue> Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return ((IEnumerable<LockOutServiceValue>)m_oValues).GetEnumerator();
        }

        public IEnumerator<LockOutServiceValue> GetEnumerator()
        {
            return ((IEnumerable<LockOutServiceValue>)m_oValues).GetEnumerator();
        }

        #endregion
    }
}
