/*
 * Plain data records for cached tree nodes and their alternate descriptions. They have no
 * behaviour beyond defaults set at construction. CachedTreeNode guarantees non-null names and info
 * text and gives each node its own two InfoLinkDefaults.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.Data
{
    /// <summary>
    /// Nullable IDs let an absent tree or window set differ from ID zero. TreeID is a property,
    /// while the other three members are public fields.
    /// </summary>
    internal class AlternateDescriptions
    {
        public int? TreeID { get; set; }
        public string AlternateNodeName;
        public int? WindowSetID;
        public string AlternateWSName;
    }

    //This class mirrors the one in BrandConfig but provide fewer methods that are required.
    internal class CachedTreeNode
    {
        /// <summary>
        /// Both names, ShortInfo and LongInfo start empty rather than null. Tag, ImageLocation,
        /// QuestionName and Icon are left null.
        /// </summary>
        public CachedTreeNode()
        {
            RawName = TranslatedName = string.Empty;
            ShortInfo = string.Empty;
            LongInfo = string.Empty;

            // Each node gets its own pair of InfoLinkDefaults objects, so changing one node's link
            // defaults never affects another node.
            QuestionInfoLink = new InfoLinkDefaults();
            AnswerInfoLink = new InfoLinkDefaults();
        }

        public int TreeID { get; set; }
        public int ParentID { get; set; }
        public string Tag { get; set; }
        public int TokenNodeID { get; set; }
        public string RawName { get; set; }
        public string TranslatedName { get; set; }
        public int TreeOrder { get; set; }
        public Byte[] Icon { get; set; }
        public string ShortInfo { get; set; }
        public string LongInfo { get; set; }
        public string ImageLocation { get; set; }
        public string QuestionName { get; set; }  //Question collection name provided by XAD-11353
        public InfoLinkDefaults QuestionInfoLink { get; set; }
        public InfoLinkDefaults AnswerInfoLink { get; set; }
    }
}
