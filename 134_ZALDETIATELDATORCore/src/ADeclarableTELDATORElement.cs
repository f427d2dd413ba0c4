/*
 * Abstract EDML element base for elements that produce CodeDOM type declarations. The obsolete
 * parameterless overload forwards to the parameterized one with null, and the base parameterized
 * version returns a new empty collection.
 */
using System;
using System.CodeDom;

using WeltaRia;

namespace ZALDETIA.TELDATORCore
{
    ///<summary>
    /// 基于EDML的抽象构造声明对象基类
    ///<summary>
    [Serializable]
    public abstract class ADeclarableTELDATORElement : AEDMLElement, ICodeDeclarable
    {

       #region 公有构造方法...

        /// <summary>
        /// 初始化对象
        /// </summary>
        public ADeclarableTELDATORElement()
        {
        }

        #endregion
        
        #region 公有方法...

        /// <summary>
        /// 构造声明
        /// </summary>
        /// <returns>构造声明</returns>

        [Obsolete]
        public virtual CodeTypeDeclarationCollection GenerateDeclaration()
        {
            // Because of this forwarding, an override of the parameterized overload also serves
            // this call and receives null Parameters.
            return this.GenerateDeclaration(null);
        }

        public virtual CodeTypeDeclarationCollection GenerateDeclaration(ScriptGenerationParameters Parameters)
        {
            CodeTypeDeclarationCollection DeclarationCollection = new CodeTypeDeclarationCollection();

            return DeclarationCollection;
        }

        #endregion
       
    }
}
