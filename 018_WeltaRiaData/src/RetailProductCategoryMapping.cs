/*
 * A record that ties a category ID to a window set ID and a tree ID.
 */
namespace WeltaRia.Data
{
    public class RetailProductCategoryMapping
    {
        public int CategoryID { get; set; }
        public int WindowSetID { get; set; }
        public int TreeID { get; set; }
    }
}
