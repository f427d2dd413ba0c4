/*
 * Lists the sources an attachment can come from: all, quote or line.
 */
namespace ZALDETIA.GeneralUI {
    public enum AttachmentSourceType {

        All,

        Quote,

        Line,
    }
}
