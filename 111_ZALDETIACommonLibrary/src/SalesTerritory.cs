// SalesTerritory, used by 106: a row of the SalesTerritories table.
namespace ZALDETIA.CommonLibrary
{
    public class SalesTerritory
    {
        public int ID { get; set; }
        public string Name { get; set; } = string.Empty;
    }
}
