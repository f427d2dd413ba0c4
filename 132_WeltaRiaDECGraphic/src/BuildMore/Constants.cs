/*
 * Holds the string keys of the text box, text block, header, comment and duplicate-row data
 * templates. A template is found only if its resource key matches one of these strings exactly.
 */
namespace WeltaRia.DECGraphic.BuildMore
{
    public static class Constants
    {
        public const string TextBoxDataTemplate = "dataTemplateTextBoxCell";
        public const string TextBlockDataTemplate = "dataTemplateTextBlockCell";
        public const string HeaderTextBlockDataTemplate = "dataTemplateTextBlockHeader";
        public const string CommentDataTemplate = "dataTemplateCommentCell";
        public const string DuplicateRowButtonDataTemplate = "dataTemplateDuplicateRowButton";
        public const string DuplicateHeaderTextBlockDataTemplate = "dataTemplateDuplicateTextBlockHeader";
    }
}
