/*
 * Kinds of node in the project tree, such as project, quote name and archives.
 */
namespace WeltaRia
{
    public enum ZALDETIAProjectTreeNodeType
    {
        Project,
        ProjectName,
        QuoteName,
        ProjectStatic,
        InformationNode,
        DummyQuote,
        Archives
    }
}
