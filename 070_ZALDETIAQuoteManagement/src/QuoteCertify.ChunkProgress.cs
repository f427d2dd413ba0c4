// The handlers of the server's chunk progress that the quote actions subscribe to while they talk to the server: each
// moves the action's progress dialog (dah_TB) on its own thread, as RestoreQuotesFromSQLArchive's do; a "disable
// cancel" turns the dialog's Cancel button off.
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.QuoteManagement
{
    public partial class QuoteCertify
    {
        private void OnChunkCount(int ChunkCount) { if (dah_TB != null) ZALDETIAProgressCallback4Invoker.SetCurrentValue(dah_TB, ChunkCount); }

        private void OnChunkMaxCount(int MaxChunkCount) { if (dah_TB != null) ZALDETIAProgressCallback4Invoker.SetMax(dah_TB, MaxChunkCount); }

        private void OnChunkDisableCancel(bool Disabled) { if (dah_TB != null) ZALDETIAProgressCallback4Invoker.CancelButtonEnable(dah_TB, !Disabled); }

        private void OnSetText(string Text) { if (dah_TB != null) ZALDETIAProgressCallback4Invoker.SetLabelValue(dah_TB, Text); }
    }
}
