using System;
using System.CodeDom.Compiler;
using System.Reflection;

namespace ZALDETIA.CommonLibrary.Evaluator
{
	/// <summary>
	/// Contains information and capabilities for compiling and instantiating generated type.
	/// </summary>
	/// <seealso cref="Type"/>
	/// <seealso cref="ICodeCompiler.CompileAssemblyFromSource"/>
	/// <seealso cref="CSCodeProvider"/>
	public class TypeResults
	{
        /// <summary>
        /// Instantiate an object of the type specified by this TypeResults object.
        /// </summary>
        /// <param name="parameters">Optional Parameters that are passed to the construcotr
        /// of the object being instantited, if they match.</param>
        /// <returns>The instantiated object</returns>
        public object Instantiate(params object[] parameters)
        {
            // Activator picks the constructor that matches the argument types. No match throws a
            // MissingMethodException, and a null type throws an ArgumentNullException.
            return Activator.CreateInstance( type,parameters);
        }

        /// <summary>
        /// Gets the <see cref="CompilerErrorCollection"/> that contains warning messages generated from the compilation of the <see cref="CodeDomProvider" />.
        /// </summary>
        /// <value>
        ///  The <see cref="CompilerErrorCollection"/> that contains warning messages
        /// generated from the compilation of the <see cref="CodeDomProvider" />
        /// </value>
        public CompilerErrorCollection Warnings
        { get { return assemblyResults.Warnings;}}

        /// <summary>
        /// The <see cref="Type"/> representing the member/property generated class.
        /// </summary>
        /// <value>The <see cref="Type"/> referencing the generated class.</value>
        public Type Type
        { get { return type; }}

        private Type type;

        private AssemblyResults assemblyResults;
        /// <summary>
        /// Retrieves the method of the generated type using the reflection technique.
        /// </summary>
        /// <param name="name">The method name to invoke.</param>
        /// <returns>method results object.</returns>
        public MethodResults GetMethod(string name)
        {
            // Only public methods are searched. An overloaded name throws an
            // AmbiguousMatchException; use the overload with parameter types. An unknown name
            // yields a MethodResults whose Method is null.
            return new MethodResults(type.GetMethod(name) , this);
        }
        /// <summary>
        /// Retrieves the method of the generated type using the reflection technique.
        /// </summary>
        /// <param name="name">The method name to invoke.</param>
        /// <param name="paramTypes">The method parameter types to use, to overload methods.</param>
        /// <returns>Method results object.</returns>
        public MethodResults GetMethod(string name, params Type[] paramTypes)
        {
            // The exact parameter types select one overload. For example, typeof(int) picks M(int)
            // over M(string).
            return new MethodResults(type.GetMethod(name, paramTypes), this);
        }

        /// <summary>
        /// typeReference may be null when the type lookup did not throw. It is stored without a
        /// check.
        /// </summary>
        protected internal TypeResults(Type typeReference, AssemblyResults compiledAssembly)
        {
            type = typeReference;
            assemblyResults = compiledAssembly;
        }

	}
}
