namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Manufacturer Cost Information
    /// </summary>
    public struct CtrCustomPrice
    {
        /// <summary>
        /// calculated to total discount if show mode is discount
        /// </summary>
        public double TotalDiscount;

        /// <summary>
        /// calculate the total cost
        /// </summary>
        public double TotalCost;

        /// <summary>
        /// calculated to total markup if show mode is markup
        /// </summary>
        public double TotalMarkup;

        /// <summary>
        /// calculated to total sales tax for manufacturer
        /// </summary>
        public double TotalSalesTax;

        /// <summary>
        /// calculated to total labor for manufacturer
        /// </summary>
        public double TotalLaborCharge;

        /// <summary>
        /// calculated to total freight for manufacturer
        /// </summary>
        public double TotalFreightCharge;

        /// <summary>
        /// has discount or not, if false not showing the Total discount, else showing
        /// </summary>
        public bool HasDiscount;
    }
    
    /// <summary>
    /// Dealer Cost Information
    /// </summary>
    public struct DlrCustomPrice
    {
        /// <summary>
        /// calculate the total cost
        /// </summary>
        public double TotalCost;

        /// <summary>
        /// calculated to total sales tax1 for dealer
        /// </summary>
        public double TotalSalesTax1;

        /// <summary>
        /// calculated to total sales tax2 for dealer
        /// </summary>
        public double TotalSalesTax2;

        /// <summary>
        /// calculated to total handling charge for dealer
        /// </summary>
        public double TotalHandlingCharge;

        /// <summary>
        /// calculated to total freight charge for dealer
        /// </summary>
        public double TotalFreightCharge;

        /// <summary>
        /// calculated to total misc charge for dealer
        /// </summary>
        public double TotalMiscCharge;

        /// <summary>
        /// calculated to total surtax for dealer
        /// </summary>
        public decimal TotalSurTax;

        /// <summary>
        /// calculated to total Surtax limit for dealer
        /// </summary>
        public decimal TotalSurTaxLimit;
    }
}
