using System;
using System.CodeDom.Compiler;

namespace ZALDETIA.CommonLibrary.Evaluator
{

    /// <summary>
    /// Exception caused by errors in compilation.
    /// </summary>
    public class CompilationException : Exception
    {

        /// <summary>
        /// Gets the errors given during code compilation.
        /// </summary>
        /// <value>The errors.</value>
        public CompilerErrorCollection Errors
        {
            get { return errors; }
        }
        private CompilerErrorCollection errors;
        private string source;

        // override toString:
        public override string ToString()
        {
            // This replaces the default text entirely. Message and stack trace are not included:
            // only each compiler error on its own line, followed by the source when one was given.
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i < this.errors.Count; i++)
            {
                sb.AppendFormat("{0}{1}", this.errors[i].ToString(), Environment.NewLine);
            }
            if (this.source != null)
            {
                sb.Append(this.source); // this.source already ends with a new line.
            }
            return sb.ToString();
        }

        public CompilationException(CompilerErrorCollection resultErrors)
        {
            // The errors are copied, so later changes to the compiler's collection do not alter
            // the exception.
            this.errors = new CompilerErrorCollection(resultErrors);
        }
        public CompilationException(CompilerErrorCollection resultErrors, string resultSource)
        {
            this.errors = new CompilerErrorCollection(resultErrors);
            source = resultSource;
        }
    }
}
