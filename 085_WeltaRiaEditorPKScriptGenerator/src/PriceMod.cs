/*
 * A plain data holder for a price modifier: an ID, a name, a PriceModTypes value, a temporary
 * flag, a min/max range and a default quantity. The read-only string views turn a zero bound into
 * an empty string. ToString returns the name, so a list of these shows the name.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class PriceMod
    {
        private Int32 m_iID;
        private string m_sName;
        private PriceModTypes m_eType;
        private bool m_bTemp;
        private double m_dMin;
        private double m_dMax;

        /// <summary>
        /// New instances are temporary, have an unbounded range from double.MinValue to
        /// double.MaxValue, type NotSet, ID 0 and an empty name. DefaultQuantity starts at -1, not
        /// 0.
        /// </summary>
        public PriceMod()
        {
            m_bTemp = true;
            m_dMax = double.MaxValue;
            m_dMin = double.MinValue;
            m_eType = PriceModTypes.NotSet;
            m_iID = 0;
            m_sName = string.Empty;
            DefaultQuantity = -1;
        }

        #region Public Members
        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }
        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }
        public PriceModTypes Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }
        public bool Temporary
        {
            get
            {
                return m_bTemp;
            }
            set
            {
                m_bTemp = value;
            }
        }
        public double MinValue
        {
            get
            {
                return m_dMin;
            }
            set
            {
                m_dMin = value;
            }
        }
        public double MaxValue
        {
            get
            {
                return m_dMax;
            }
            set
            {
                m_dMax = value;
            }
        }

        /// <summary>
        /// A bound of exactly 0 gives an empty string. Any other value, including the unbounded
        /// default, is formatted with double.ToString using the current culture.
        /// </summary>
        public string MinStringValue
        {
            get
            {
                if (m_dMin == 0)
                    return string.Empty;
                return m_dMin.ToString();
            }
        }
        public string MaxStringValue
        {
            get
            {
                if (m_dMax == 0)
                    return string.Empty;
                return m_dMax.ToString();
            }
        }
        public float DefaultQuantity { get; set; }
        #endregion
        public override string ToString()
        {
            return m_sName;
        }

        #region Private Members
        /// <summary>
        /// Puts a space before each upper-case letter except the first character, so "PriceModType"
        /// becomes "Price Mod Type". An empty input returns an empty string.
        /// </summary>
        private string FormatString(string sValue)
        {
            string sReturn = "";
            char[] CharArray = sValue.ToCharArray();
            sReturn = "";

            foreach (char c in CharArray)
            {
                if ((sReturn.Length > 0) && Char.IsUpper(c)) sReturn += " ";
                sReturn += c;
            }

            return sReturn;
        }
        #endregion
    }
}
