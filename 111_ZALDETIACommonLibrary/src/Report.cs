/*
 * Plain data holder for a report's identifier and names, displayed through NameDesc.
 */
namespace ZALDETIA.CommonLibrary
{
    public class Report
    {
        public System.Guid ID;
        public string Name;
        public string NameDesc;
        public string Desc;

        public override string ToString()
        {
            return NameDesc;
        }
    }
}
