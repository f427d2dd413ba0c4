using System;
using System.CodeDom.Compiler;
using System.Reflection;

namespace ZALDETIA.CommonLibrary.Evaluator
{
	/// <summary>
	/// Represents an assembly compiled from source code referenced by a <see cref="CSCodeProvider"/> object.
	/// </summary>
	public class AssemblyResults 
	{
        /// <summary>
        /// Attempts to return a <see cref="TypeResults"/> from the compiled assembly with the specified
        /// name that is qualified by its namespace.
        /// </summary>
        /// <remarks>
        /// If you compile multiple source codes into a single object, you can retrieve a reference to each 
        /// generated class implementing this method multiple times. Each time you reference the 
        /// assembly with this method, it will return a new instance of the class that you are attempting
        /// to obtain.
        /// </remarks>
        /// <param name="typeName">
        /// The namespace-qualified name of the <see cref="Type"/> to
        /// locate in the <see cref="AssemblyResults"/> object.
        /// </param>
        /// <param name="throwOnError">
        ///   <para>
        ///     <see langword="true"/> to throw any exceptions that occur. 
        ///   </para>
        ///   <para>
        ///     <see langword="false"/> to ignore any exceptions that occur. 
        ///   </para>
        /// </param>
        /// <returns>
        /// A <see cref="TypeResults"/> containing information about the specified Type 
        /// or <see langword="null"/> 
        /// if <paramref name="throwOnError"/> is <see langword="false"/> and typeName is not found.
        /// </returns>
        public TypeResults GetType(string typeName, bool throwOnError)
        {
            // A new TypeResults is created on each call. If throwOnError is false and the name is
            // not found, the returned TypeResults wraps a null Type, and Instantiate or GetMethod
            // on it then fail.
            return new TypeResults(assembly.GetType(typeName, throwOnError), this);
        }

        /// <summary>
        /// Gets the <see cref="Assembly"/> generated after successful code compilation taken from the <see cref="CodeDomProvider" />.
        /// </summary>
        /// <value>
        /// An <see cref="Assembly"/> class object generated from successful code compilation taken from the <see cref="CodeDomProvider" />
        /// </value>
        public Assembly Assembly
        {get{return assembly;}}
		private Assembly assembly;

        /// <summary>
        /// Gets the warnings generated from the compilation of the <see cref="CodeDomProvider" />
        /// </summary>
        /// <value>
        /// The <see cref="CompilerErrorCollection"/> that contains warning messages
        /// generated from the compilation of the <see cref="CodeDomProvider" />
        /// </value>
        public CompilerErrorCollection Warnings
        {get{return warnings;}}
		private CompilerErrorCollection warnings;

        /// <summary>
        /// Note that this constructor will throw errors if the results contain compiler errors
        /// </summary>
        /// <param name="fullResults"></param>
		protected internal AssemblyResults(CompilerResults fullResults)
		{
			// CompilerResults.Errors holds both errors and warnings. HasErrors is checked before
			// CompiledAssembly is read, so an object is never built around a failed compilation.
			if (fullResults.Errors.HasErrors)
			{
				throw new CompilationException(fullResults.Errors);
			}
			this.assembly = fullResults.CompiledAssembly;
			// Past the HasErrors check, this collection holds only warnings. It is the compiler's
			// collection, not a copy.
			this.warnings = fullResults.Errors;
		}
		/// <summary>
		/// Same as the constructor above, but the source text is passed on so
		/// CompilationException.ToString can append it.
		/// </summary>
		protected internal AssemblyResults(CompilerResults fullResults, string resultSource)
		{
			if (fullResults.Errors.HasErrors)
			{
				throw new CompilationException(fullResults.Errors, resultSource);
			}
			this.assembly = fullResults.CompiledAssembly;
			this.warnings = fullResults.Errors;
		}
    }
}
