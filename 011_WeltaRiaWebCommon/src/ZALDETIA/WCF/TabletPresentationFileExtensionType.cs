/*
 * Enum of tablet presentation file extensions, numbered from 1, so pdf is 1, ppt is 2 and gif is
 * 18.
 */
namespace ZALDETIA.WCF
{
    public enum TabletPresentationFileExtensionType
    {
        pdf = 1,
        ppt,
        pptx,
        rtf,
        key,
        numbers,
        pages,
        xls,
        xlsx,
        doc,
        docx,
        mov,
        mp4,
        m4v,
        png,
        jpg,
        jpeg,
        gif
    }
}
