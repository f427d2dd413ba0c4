/*
 * A list of parsed EDI records that raises MaxListCount after any Add or AddRange leaves it
 * holding at least ListCountMax items, so an owner can save and clear it in batches.
 */
using System.Collections.Generic;

namespace ZALDETIA.PKTesting.EDI {

public class EDIPKTestDataList : List<EDIPKTestData> {

    #region Events

    public delegate void OnMaxListCount();

    public event OnMaxListCount MaxListCount;

    #endregion
    #region Public Properties

    public int ListCountMax { get; set; }

    #endregion
    #region Constructors

    public EDIPKTestDataList() : base() {
        this.ListCountMax = int.MaxValue;
    }

    #endregion
    #region Public Methods

    public EDIPKTestDataList Clone() {
        EDIPKTestDataList oClone = new EDIPKTestDataList();

        foreach (EDIPKTestData oData in this) {
            oClone.Add(oData.Clone());
        }

        return oClone;
    }

    /// <summary>
    /// Hides List.Add with new rather than overriding it, so adds made through a plain List
    /// reference skip the size check.
    /// </summary>
    public new void Add(EDIPKTestData value) {
        base.Add(value);

        this.CheckMaxListCount();
    }

    public new void AddRange(IEnumerable<EDIPKTestData> collection) {
        base.AddRange(collection);

        this.CheckMaxListCount();
    }

    #endregion
    #region Private Methods

    /// <summary>
    /// Checked once per call, after the insert: an AddRange of 120 items into an empty list with a
    /// limit of 50 fires the event once, with all 120 present.
    /// </summary>
    private void CheckMaxListCount() {
        if (this.Count >= this.ListCountMax) {
            if (this.MaxListCount != null) {
                this.MaxListCount();
            }
        }
    }

    #endregion

}
}
