// Stand-in for the script engine host (a whole engine, not rebuilt): the runtime takes the code of one moniker from
// its code provider and loads the compiled assembly; it compiles no script source. Written from the callers in this suite.
using System;
using System.Reflection;

namespace Microsoft.Vsa
{
    /// <summary>An engine that could not load the code of its moniker.</summary>
    public class VsaException : Exception
    {
        public VsaException(string message) : base(message) { }
    }
}

namespace Microsoft.Vsa.Hosting
{
    /// <summary>Stores and hands out the source and the compiled code of each moniker.</summary>
    public interface ICodeProvider : IDisposable
    {
        void PutSourceCode(string moniker, string sourceCode);
        void PutBinaryCode(string moniker, byte[] binaryCode);
        string GetSourceCode(string moniker);
        byte[] GetBinaryCode(string moniker);
        void DeleteSourceCode(string moniker);
        void DeleteBinaryCode(string moniker);
    }

    /// <summary>Runs the code of one moniker (one product knowledge library of one version).</summary>
    public class Runtime
    {
        private ICodeProvider codeProvider;

        public Runtime(string version, string moniker)
        {
            Version = version;
            Moniker = moniker;
        }

        public string Version { get; }
        public string Moniker { get; }
        public bool ClientDebug { get; set; }
        public string RootNamespace { get; set; }
        public Assembly EngineAssembly { get; private set; }

        public void SetCodeProviderLocal(ICodeProvider provider)
        {
            codeProvider = provider;
        }

        /// <summary>Gets the engine ready to run; the state argument is not used.</summary>
        public void Load(object state)
        {
            if (codeProvider == null)
                throw new VsaException("No code provider is set for " + Moniker);
        }

        /// <summary>Loads the compiled code that the code provider holds for the moniker.</summary>
        public void Run()
        {
            byte[] binary = codeProvider.GetBinaryCode(Moniker);
            if (binary == null || binary.Length == 0)
                throw new VsaException("No compiled code for " + Moniker);
            EngineAssembly = Assembly.Load(binary);
        }
    }
}
