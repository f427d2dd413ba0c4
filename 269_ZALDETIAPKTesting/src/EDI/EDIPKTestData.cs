/*
 * Holds one record read from an EDI file: a name, brand ID, total price, unit text and comment,
 * which the import turns into a stored PK test.
 */
namespace ZALDETIA.PKTesting.EDI {

public class EDIPKTestData {

    #region Public Properties

    public string Name { get; set; }
    public int    BrandID { get; set; }
    public float  TotalPrice { get; set; }
    public string Unit { get; set; }
    public string Comment { get; set; }

    #endregion
    #region Constructors

    public EDIPKTestData() : this(string.Empty, -1, 0.0f, string.Empty, string.Empty) { }

    public EDIPKTestData(string sName, int iBrandID, float fPrice, string sUnit, string sComment) {
        this.BrandID = iBrandID;
        this.Name = sName;
        this.TotalPrice = fPrice;
        this.Unit = sUnit;
        this.Comment = sComment;
    }

    #endregion
    #region Public Methods

    /// <summary>
    /// Copies all five properties into a fresh instance, so setting properties on the copy leaves
    /// this record unchanged.
    /// </summary>
    public EDIPKTestData Clone() {
        return new EDIPKTestData() { BrandID = this.BrandID, Name = this.Name, TotalPrice = this.TotalPrice, Unit = this.Unit, Comment = this.Comment };
    }

    #endregion

}
}
