/*
 * Abstract EDML element base for elements that turn into CodeDOM expressions. GenerateExpression
 * is virtual, and the base version returns a new empty collection rather than null.
 */
using System;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 基于EDML的抽象构造表达式对象基类
    ///<summary>
    [Serializable]
    public abstract class AExpressionableTELDATORElement : AEDMLElement , ICodeExpressionable
    {

        #region 公有构造方法...

        /// <summary>
        /// 初始化对象
        /// </summary>
        public AExpressionableTELDATORElement()
        {
        }

        #endregion

        #region 公有方法...

        /// <summary>
        /// 构造表达式
        /// </summary>
        /// <returns>构造表达式</returns>
        public virtual CodeExpressionCollection GenerateExpression()
        {
            // A new collection per call lets a caller add to the result without affecting any
            // other call's result.
            CodeExpressionCollection ExpressionCollection = new CodeExpressionCollection();

            return ExpressionCollection;
        }

        #endregion

    }
}
