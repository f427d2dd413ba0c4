namespace ZALDETIA.CommonLibrary.Evaluator
{
	/// <summary>
	/// Implements the  markers used to construct code used to compile the abstract ToString method representation.
	/// </summary>
	public abstract class Language
	{
		/// <summary>
		/// Creates the C# language use statement.
		/// </summary>
		/// <param name="assemblyName">The name of the assembly to use.</param>
		/// <returns>A string of the abstract markup code for the use statement.</returns>
        public abstract string useStatement(string assemblyName);
        /// <summary>
        /// Creates the C# language begin namespace statement.
        /// </summary>
        /// <param name="namespaceName">Name of the namespace.</param>
        /// <returns>A string of the abstract markup code for the begin namespace statement.</returns>
        public abstract string beginNamespace(string namespaceName);
        /// <summary>
        /// Creates the C# language end namespace statement.
        /// </summary>
        /// <param name="namespaceName">Name of the namespace.</param>
        /// <returns>A string of the abstract markup code for the end namespace statement.</returns>
        public abstract string endNamespace(string namespaceName);
        /// <summary>
        /// Creates the C# language begin type statement.
        /// </summary>
        /// <param name="typeName">Name of the type.</param>
        /// <returns>A string of the abstract markup code for the begin type statement.</returns>
        public abstract string beginType(string typeName);
        /// <summary>
        /// Creates the C# language end type statement.
        /// </summary>
        /// <param name="typeName">Name of the type.</param>
        /// <returns>A string of the abstract markup code for the end type statement.</returns>
        public abstract string endType(string typeName);
    }
}
