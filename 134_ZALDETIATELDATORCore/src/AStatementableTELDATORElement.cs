/*
 * Abstract EDML element base for elements that turn into CodeDOM statements. GenerateStatement is
 * virtual, and the base version returns a new empty collection rather than null.
 */
using System;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 基于EDML的抽象构造语句对象基类
    ///<summary>
    [Serializable]
    public abstract class AStatementableTELDATORElement : AEDMLElement, ICodeStatementable
    {

        #region 公有构造方法...

        /// <summary>
        /// 初始化对象
        /// </summary>
        public AStatementableTELDATORElement()
        {
        }

        #endregion

        #region 公有方法...

        /// <summary>
        /// 构造语句
        /// </summary>
        /// <returns>构造语句</returns>
        public virtual CodeStatementCollection GenerateStatement()
        {
            // A new collection per call lets a caller add to the result without affecting any
            // other call's result.
            CodeStatementCollection StatementCollection = new CodeStatementCollection();

            return StatementCollection;
        }

        #endregion

    }
}
