namespace ZALDETIA.ApplicationConfiguration
{
    public class ClientSearchField
    {
        /// <summary>
        /// Create new client search field with default values
        /// </summary>
        public ClientSearchField()
        {
            //Set the defaults
            this.Name = "";
            // Zero is the order used when the configuration gives none.
            this.SearchOrder = 0;
            this.ResultOrder = 0;
        }

        public ClientSearchColumn ClientSearchColumns { get; internal set; }
        public string Name { get; internal set; }
        /// <summary>
        /// Order that this field will be used during lookup.
        /// </summary>
        public int SearchOrder { get; internal set; }
        /// <summary>
        /// Order that this field is used to sort search results
        /// </summary>
        public int ResultOrder { get; internal set; }


    }
}
