/*
 * Defines four choices: skip or restore, for one item or all.
 */
namespace ZALDETIA.QuoteManagement {
    public enum RestoreSkipResult {
	Skip = 0,
	SkipAll = 1,
	Restore = 2,
	RestoreAll = 3
    }
}
