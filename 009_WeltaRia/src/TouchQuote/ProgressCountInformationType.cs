/*
 * Kinds of operation a progress count can describe, from loading to synchronizing.
 */
namespace WeltaRia.TouchQuote
{
    internal enum ProgressCountInformationType
    {
        LoadProject,
        SaveLocally,
        UploadDirtyToServer,
        SynchronizeProjectsAndQuotesFromServer,
        SynchronizePresentations
    }
}
