/*
 * Abstract EDML element base for elements that turn into CodeDOM type members. GenerateMemeber is
 * virtual, and the base version returns a new empty collection rather than null.
 */
using System;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 基于EDML的抽象构造成员对象基类
    ///<summary>
    [Serializable]
    public abstract class AMemberableTELDATORElement : AEDMLElement , ICodeMemberable
    {
        #region 构造函数...

        /// <summary>
        /// 初始化对象
        /// </summary>
        public AMemberableTELDATORElement()
        {
        }

        #endregion

        #region 公有方法...

        /// <summary>
        /// 构造成员
        /// </summary>
        /// <returns>构造成员</returns>
        public virtual CodeTypeMemberCollection GenerateMemeber()
        {
            // A new collection per call lets a caller add to the result without affecting any
            // other call's result.
            CodeTypeMemberCollection MemberCollection = new CodeTypeMemberCollection();

            return MemberCollection;
        }

        #endregion

    }
}
