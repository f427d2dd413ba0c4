/*
 * Ways a quote was opened with respect to its lock. NotLocked is an alias of Normal (0).
 * LockFailed is 3 and ReadOnly_ProactiveRecertification is 4. The names after that run from 5 up
 * to WorkingLocal at 20, and AccessByCaller sits at 25.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum OpenedLockStatus
	{
        Normal,
        ReadOnly,
        Certification,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        LockFailed = 3, ReadOnly_ProactiveRecertification,
        // Named by 009 (Form1).
        CheckedOutByMe = ReadOnly_ProactiveRecertification + 1, CheckedOutByOther, Closed, EditAllowed, EditWithPossibleCertifyIssue, Locked, LockedForReadOnly, LostLock, OpenAndLock, OpenedReadOnlyBecauseOfPOCreationQLS, Read, ReadOnlyDueToPKMissing, Success, UNLOCKED, Unknown, WorkingLocal,
        // Named by 009 (WeltaRia.ClientApplication).
        AccessByCaller = 25, NotLocked = Normal
	}
}
