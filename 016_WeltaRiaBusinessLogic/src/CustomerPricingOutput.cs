/*
 * Holds the results of a pricing request. These include the total price and savings, applied and
 * tiered promotions with their end date, validity and error state, tree nodes for the output
 * display, and customer price modifiers in total and per line. It has no logic of its own beyond
 * its field defaults.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using WeltaRia.BusinessLogic;

namespace WeltaRia.BusinessLogic
{
    /// <summary>Contains the results from a pricing request</summary>
    public class CustomerPricingOutput
    {
        private AppliedCustomerPromotionList m_oPromotions;
        private CustomerPriceItemList m_oTieredPromotions = new CustomerPriceItemList();
        /// <summary>
        /// DateTime.MaxValue is the value when no promotion end date has been set.
        /// </summary>
        private DateTime m_dtPromotionEndDate = DateTime.MaxValue;

        public DateTime PromotionEndDate
        {
            get { return m_dtPromotionEndDate; }
            set { m_dtPromotionEndDate = value; }
        }

        public AppliedCustomerPromotionList Promotions
        {
            get { return m_oPromotions; }
            set { m_oPromotions = value; }
        }

        public CustomerPriceItemList TieredPromotions
        {
            get { return m_oTieredPromotions; }
            set { m_oTieredPromotions = value; }
        }

        /// <summary>
        /// Defaults to 0 until set.
        /// </summary>
        public double TotalSavings { get; set; }

        private List<MainTreeNode> _nodes = new List<MainTreeNode>();

        /// <summary>
        /// The property has no setter, so the list reference is fixed, but nodes are added to it
        /// directly.
        /// </summary>
        public List<MainTreeNode> Nodes
        {
            get { return _nodes; }
        }

        private double _totalPrice;

        public double TotalPrice
        {
            get { return _totalPrice; }
            set { _totalPrice = value; }
        }

        /// <summary>
        /// Pricing starts as valid and stays so unless set otherwise.
        /// </summary>
        private bool _pricingValid = true;

        public bool PricingValid
        {
            get { return _pricingValid; }
            set { _pricingValid = value; }
        }

        private bool m_bIsTBDPrice;

        public bool IsTBDPrice
        {
            get { return m_bIsTBDPrice; }
            set { m_bIsTBDPrice = value; }
        }

        private string _errorMessage;
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }
        // Customer specific
        public Dictionary<clsNameValueVisible, clsNameValueVisible> PriceMods { get; set; }

        /// <summary>
        /// Starts null, as do PriceMods and Promotions, until assigned.
        /// </summary>
        public List<PriceModsPerLine> CustomerPriceModsPerLine { get; set; }
    }

    /// <summary>This is a class used to render the tree control on the output spreadsheet</summary>
    public class Node
    {
        public string Text { get; set; }

    }

    public class MainTreeNode : Node
    {
        public List<MainTreeNode> Nodes { get; set; }
        public string Name { get; set; }

        /// <summary>
        /// Creates an empty child list, so children can be added without a null check.
        /// </summary>
        public MainTreeNode(string text, string name)
        {
            this.Text = text;
            this.Name = name;
            this.Nodes = new List<MainTreeNode>();
        }
    }

    public class PriceModsPerLine
    {
        public string LineNumber { get; set; }
        public clsNameValueVisibleList CustomerPriceMods { get; set; }

        /// <summary>
        /// Starts with an empty modifier list for the given line.
        /// </summary>
        public PriceModsPerLine(string lineNumber)
        {
            this.LineNumber = lineNumber;
            this.CustomerPriceMods = new clsNameValueVisibleList();
        }
    }
}
