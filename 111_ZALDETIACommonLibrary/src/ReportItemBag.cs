/*
 * Stores string values under string keys as ReportItemBagItem pairs in an ArrayList, searched
 * linearly on every read and write through the indexer. Reading an absent key gives an empty
 * string. Writing either replaces the value of the matching pair or appends a new pair.
 */
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary
{
    public class ReportItemBag
    {
        #region Constructors
        public ReportItemBag()
        {
            m_oInternalList = new ArrayList();
        }
        #endregion Constructors
        #region Public Methods
        /// <summary>
        /// Keys are compared with ==, which is ordinal and case-sensitive, so Total and total are
        /// separate entries. A missing key returns the empty string, which cannot be told apart
        /// from a key stored with an empty value.
        /// </summary>
        public string this[ string key ]
        {
            get {
                string sReturnValue = "";
                for (int i = 0; i < m_oInternalList.Count; i++)
                {
                    ReportItemBagItem oRIBI = (ReportItemBagItem)m_oInternalList[i];
                    if (oRIBI.Name == key)
                    {
                        sReturnValue = oRIBI.Value;
                        break;
                    }
                }
                return sReturnValue;
            }
            set
            {
                // Overwrites the first pair with a matching name and appends only when none
                // exists, so each key is stored at most once.
                String value2 = value;
                bool bFound = false;
                for (int i = 0; i < m_oInternalList.Count; i++)
                {
                    ReportItemBagItem oRIBI = (ReportItemBagItem)m_oInternalList[i];
                    if (oRIBI.Name == key)
                    {
                        oRIBI.Value = value2;
                        bFound = true;
                        break;
                    }
                }
                if (!bFound) //Key not found, add new one
                {
                    ReportItemBagItem oRIBI = new ReportItemBagItem();
                    oRIBI.Name = key;
                    oRIBI.Value = value2;
                    m_oInternalList.Add(oRIBI);
                }       
            }
        }
        #endregion Public Methods
        #region Variables
        /// <summary>
        /// Only ReportItemBagItem objects are added, which the casts in the indexer depend on.
        /// </summary>
        private ArrayList m_oInternalList;
        #endregion Variables
    }
    public class ReportItemBagItem
    {
        #region Constructors
        /// <summary>
        /// Name and Value start as empty strings rather than null.
        /// </summary>
        public ReportItemBagItem()
        {
            m_sName = "";
            m_sValue = "";
        }
        #endregion Constructors
        #region Properties
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        public string Value
        {
            get { return m_sValue; }
            set { m_sValue = value; }
        }
        #endregion
        #region Variables
        private string m_sName;
        private string m_sValue;
        #endregion Variables
    }
}
