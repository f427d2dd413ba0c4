// WindowStoreData: missing from the first commit; written from its callers (057 GetWindowStoreOptions fills it from the WindowStores table).
namespace WeltaRia.WebCommon
{
    public class WindowStoreData
    {
        public int WindowStoreID { get; set; }
        public string WindowStoreName { get; set; }
        public string WindowStoreNumber { get; set; }
        public string City { get; set; }
    }
}
