namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// EDML的字典常量
    /// </summary>
    public class CoreConstants
    {
        #region 常量...

        /// <summary>
        /// 关键词*运行其后的对象即对当前目标对象的引用
        /// </summary>
        public const string CurrentTargetCode = "[CURRENT]";

        /// <summary>
        /// XML解析出错的消息
        /// </summary>
        public const string XMLParseError = "Error occured while parsing XML document";

        #endregion
    }
}
