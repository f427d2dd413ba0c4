using System.Reflection;

namespace ZALDETIA.CommonLibrary.Evaluator
{
	/// <summary>
	/// Determines the existence and capacity to invoke methods related to a Method of a generated class.
	/// </summary>
	public class MethodResults
	{
        /// <summary>
        /// Invokes the method represented by the structure used in the locative type global variable method.  
        /// </summary>
        /// <remarks>
        /// Invokes the class's method requested using the reflection technique.  The class is
        /// instantiated anew for the class.	
        /// <para>The second argument is 
        /// <see cref="MethodInfo"/> class object to launch to open the target object.</para>
        /// </remarks>
        /// <param name="parameters">This array always has the same length as the number of parameters in the formal parameter list of the method to be invoked, and the elements of this array may be automatically unpacked</param>
        public object Invoke(params object[] parameters)
        {
            // A new instance is created with the parameterless constructor on every call, so no
            // instance state carries over between calls. Reflection wraps exceptions thrown by the
            // method in a TargetInvocationException. A null method throws here.
            return method.Invoke(typeResults.Instantiate(), parameters);
        }

        /// <summary>
        /// Gets the warnings generated from the compilation of the <see cref="CodeDomProvider" />
        /// </summary>
        /// <value>
        /// The <see cref="CompilerErrorCollection"/> that contains warning messages
        /// generated from the compilation of the <see cref="CodeDomProvider" />
        /// </value>
        public System.CodeDom.Compiler.CompilerErrorCollection Warnings
        { get { return typeResults.Warnings; } }

        /// <summary>
        /// The <see cref="MethodInfo"/> representing the global membership function of the class emitted by the provider.
        /// </summary>
        /// <value>
        /// The <see cref="MethodInfo"/> referencing the global membership function of the class emitted by the provider.
        /// </value>
        public MethodInfo Method
        {
            get { return method; }
        }
        private MethodInfo method;

        /// <summary>
        /// methodReference is stored as given and may be null when the name was not found.
        /// </summary>
        protected internal MethodResults(MethodInfo methodReference, TypeResults compiledType)
        {
            typeResults = compiledType;
            method = methodReference;
        }

        private TypeResults typeResults;
	}
}
