/*
 * Declares three question kinds: Width, Height, and Other for everything else.
 */
namespace WeltaRia.XMLCustomImport
{
    public enum QuestionTypes
    {
        Width = 0,
        Height = 1,
        Other = 2
    }
}
