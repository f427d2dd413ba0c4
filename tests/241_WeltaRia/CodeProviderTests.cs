/*
 * Stores the bytes of the assembly that holds WeltaRia.CodeProvider under a moniker. The hosting
 * Runtime is then given the provider's version and moniker and loads and runs that code through
 * it. The loaded assembly's name is therefore known to be "CodeProvider". The provider throws
 * ArgumentOutOfRangeException for a moniker it never stored.
 */
using System;
using System.IO;
using Xunit;

namespace Suite.Tests
{
    public class CodeProviderTests
    {
        [Fact]
        public void TheEngineLoadsThePKLibraryThatTheCodeProviderStoredForItsMoniker()
        {
            // A GUID-named path under the temp folder keeps runs apart; it is used as both of the
            // provider's paths.
            string basePath = Path.Combine(Path.GetTempPath(), "pk-" + Guid.NewGuid().ToString("N"));
            const string moniker = "com.asicode://paradigmplus//Common";
            byte[] library = File.ReadAllBytes(typeof(WeltaRia.CodeProvider).Assembly.Location);
            using (var provider = new WeltaRia.CodeProvider(basePath, null, basePath))
            {
                provider.PutBinaryCode(moniker, library);
                // Without version data the moniker stays as it is and the version is the fixed tag.
                Assert.Equal(moniker, provider.GetMoniker(moniker));
                var engine = new Microsoft.Vsa.Hosting.Runtime(provider.GetPKVersion(moniker), provider.GetMoniker(moniker));
                engine.SetCodeProviderLocal(provider);
                engine.Load(null);
                engine.Run();
                Assert.Equal("CodeProvider", engine.EngineAssembly.GetName().Name);
                Assert.Throws<ArgumentOutOfRangeException>(() => provider.GetBinaryCode("com.asicode://paradigmplus//Unknown"));
            }
            // Every temp entry whose name starts with basePath's name is removed, files and
            // folders alike, whatever the provider created there.
            foreach (string left in Directory.GetFileSystemEntries(Path.GetTempPath(), Path.GetFileName(basePath) + "*"))
                if (Directory.Exists(left)) Directory.Delete(left, true); else File.Delete(left);
        }
    }
}
