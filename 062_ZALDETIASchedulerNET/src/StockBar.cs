/*
 * Describes a stock bar by ID, length, cost and quantity, and can copy itself; it derives from
 * MarshalByRefObject, so code across an application domain boundary reaches it through a proxy.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class StockBar : MarshalByRefObject
    {
        private string m_sID;
        private double m_dLength;
        private double m_dCost;
        private int    m_iQuantity;

        /// <summary>
        /// The default and two-argument constructors set quantity to -1, and SetMaxQuantity resets
        /// it to that same value; only the four-argument constructor or the setter stores another
        /// quantity.
        /// </summary>
        public StockBar()
        {
            m_sID     = string.Empty;
            m_dLength = 0;
            m_dCost   = 0;
            m_iQuantity = -1;
        }

        public StockBar(string ID, double Length)
        {
            m_sID     = ID;
            m_dLength = Length;
            m_dCost   = 0;
            m_iQuantity = -1;
        }

        public StockBar(string ID, double Length, double Cost, int Quantity)
        {
            m_sID     = ID;
            m_dLength = Length;
            m_dCost   = Cost;
            m_iQuantity = Quantity;
        }

        public void SetMaxQuantity()
        {
            m_iQuantity = -1;
        }

        public string ID
        {
            get { return m_sID; }
            set { m_sID = value; }
        }

        public double Length
        {
            get { return m_dLength; }
            set { m_dLength = value; }
        }

        public double Cost
        {
            get { return m_dCost; }
            set { m_dCost = value; }
        }

        public int Quantity
        {
            get { return m_iQuantity; }
            set { m_iQuantity = value; }
        }

        /// <summary>
        /// Copies all four values through the four-argument constructor, so a quantity of -1 is
        /// kept as is.
        /// </summary>
        public StockBar CloneMe()
        {
            return new StockBar(ID, Length, Cost, Quantity);
        }
    }
}
