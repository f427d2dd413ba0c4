using System.CodeDom;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// Class represents an object capable of generating code declaration code statements.
    /// </summary>
    public interface ICodeDeclarable
    {
        /// <summary>
        /// Method returns an array of CodeTypeDeclarations which may be used to declare a new
        /// class or collection of classes.
        /// </summary>
        /// <returns>CodeTypeDeclarationCollection of class declaration(s).</returns>
        CodeTypeDeclarationCollection GenerateDeclaration();

        /// <summary>
        /// Method returns an array of CodeTypeDeclarations which may be used to declare a new
        /// class or collection of classes.
        /// </summary>
        /// <param name="ScriptGenerationParameters">Generation parameters.</param>
        /// <returns>CodeTypeDeclarationCollection of class declaration(s).</returns>
        CodeTypeDeclarationCollection GenerateDeclaration(WeltaRia.ScriptGenerationParameters ScriptGenerationParameters);
    }


    /// <summary>
    /// Class represents an object capable of generating code expression code statements.
    /// </summary>
    public interface ICodeExpressionable
    {
        /// <summary>
        /// Method returns an array of code expressions representing the construct.
        /// </summary>
        /// <returns>CodeExpressionCollection of expression(s).</returns>
        CodeExpressionCollection GenerateExpression();
    }


    /// <summary>
    /// Class represents an object capable of generating code member code statements.
    /// </summary>
    public interface ICodeMemberable
    {
        /// <summary>
        /// Method returns an array of type member statements.
        /// </summary>
        /// <returns>CodeTypeMemberCollection of member(s).</returns>
        CodeTypeMemberCollection GenerateMemeber();
    }


    /// <summary>
    /// Class represents an object capable of generating code statements.
    /// </summary>
    public interface ICodeStatementable
    {
        /// <summary>
        /// Method returns an array of statements.
        /// </summary>
        /// <returns>CodeStatementCollection of statement(s).</returns>
        CodeStatementCollection GenerateStatement();
    }
}
