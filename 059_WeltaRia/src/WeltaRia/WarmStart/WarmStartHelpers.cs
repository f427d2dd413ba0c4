using System;
using System.Linq;
using System.IO;
using System.Reflection;
using ZALDETIA.CommonLibrary.Brands;
using System.Runtime.CompilerServices;

namespace WeltaRia.WarmStart
{
    internal static class WarmStartHelpers
    {
        ///<summary>
        /// The OS always locks loaded dlls for exclusive access. AFAICT, this is 
        /// is why .NET downstream does not cache native images loaded by this method correctly.
        /// Note: App.config is still locked, but other logic does not cache the path to system.configuration therefore
        /// this workaround only needs to apply to the main DLLs that hold NGens
        ///</summary>
        /// <param name="fileName">path to read</param>
        public static void ReadFileWithOutLocking(string fileName)
        {
            // FileShare.ReadWrite lets the open succeed while another process has the file open
            // for writing, and lets it keep writing during this read. FileMode.Open throws to the
            // caller if the file is missing.
            using (FileStream fileStream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                using (BinaryReader streamReader = new BinaryReader(fileStream))
                {
                    // The bytes are read only to pull the file through the operating system cache.
                    // Nothing keeps them.
                    ReadAllBytes(streamReader);
                }
            }
        }

        ///<summary>
        /// Read all bytes from a file instead of returning them
        ///</summary>
        /// <param name="reader">The reader we are reading from</param>
        private static int ReadAllBytes(BinaryReader reader)
        {
            // Reads go in 4096-byte chunks, so memory use stays at one buffer whatever the file
            // size.
            const int bufferSize = 4096;
            var buffer = new byte[bufferSize];
            int count;
            int countRead;
            // The loop ends only on a read that returns 0, which marks end of stream. A short read
            // does not stop it.
            do
            {
                count = reader.Read(buffer, 0, buffer.Length);
                countRead = count;
            } while (count != 0);
            return countRead;
        }

        ///<summary>
        /// Translate a brandname to a brand from the brandlist
        ///</summary>
        /// <param name="brandName">The brandname to search for</param>
        /// <param name="brands">The brandlist to search</param>
        /// <returns>The found brand. Can be null</returns>
        public static Brand GetBrand(string brandName, BrandList brands)
        {
            // A null or empty name does not search by name. It returns whatever Find(0) gives.
            if (string.IsNullOrEmpty(brandName))
            {
                return brands.Find(0);
            }
            // The comparison is ordinal and case-sensitive. If several brands share a BackendName,
            // the first one wins.
            foreach (Brand found in brands)
            {
                if (found.BackendName == brandName)
                {
                    return found;
                }
            }
            return null;
        }

        ///<summary>
        /// Jit the given assembly and all types in it
        /// https://github.com/MicrosoftArchive/mngen/blob/master/mNgen/PrepareAssembly.cs
        ///</summary>
        /// <param name="assembly">The assembly</param>
        /// <param name="cancelToken">Handle to the overaching request for cancellation</param>
        /// <param name="logger">Handle to the classes logger</param>
        /// <param name="category">The logging category to use</param>
        /// <returns>If all went well or not</returns>
        public static WarmStartResults PreJitMethods(Assembly assembly, WarmStartCancelWrapper cancelToken, IWarmStartLogger logger, string category)
        {
            // GetTypes is outside the try, so a type that cannot load throws to the caller instead
            // of giving an Error result.
            foreach (Type type in assembly.GetTypes())
            {
                // Cancellation reports Unknown rather than Success, so callers can tell a partial
                // run from a full one.
                if (cancelToken.IsCancellationRequested)
                {
                    return WarmStartResults.Unknown;
                }
                try
                {
                    if (logger.Level >= System.Diagnostics.TraceLevel.Verbose)
                    {
                        logger.Debug($"Processing Type {type}", category);
                    }
                    PreJitMethods(type, cancelToken);
                }
                catch (System.Threading.ThreadAbortException)
                {
                    // An abort is rethrown so it is not turned into an Error result.
                    throw;
                }
                catch (Exception ex)
                {
                    // The first type that fails stops the whole assembly. Later types are not
                    // prepared.
                    logger.Error(ex.ToString(), category);
                    return WarmStartResults.Error;
                }
            }
            return WarmStartResults.Success;
        }

        ///<summary>
        /// Jit the given type and all methods it has
        /// https://github.com/MicrosoftArchive/mngen/blob/master/mNgen/PrepareAssembly.cs
        ///</summary>
        /// <param name="type">The type to jit</param>
        /// <param name="cancelToken">Handle to the overaching request for cancellation</param>
        private static void PreJitMethods(Type type, WarmStartCancelWrapper cancelToken)
        {
            // DeclaredOnly keeps inherited methods from being prepared again for every derived
            // type.
            foreach (MethodInfo methodInfo in type.GetMethods(BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
            {
                if (cancelToken.IsCancellationRequested)
                {
                    return;
                }
                // PrepareMethod needs concrete type arguments, so open generic code is skipped.
                // Abstract methods have no body to compile.
                if (methodInfo.IsAbstract || methodInfo.ContainsGenericParameters || methodInfo.IsGenericMethod || methodInfo.IsGenericMethodDefinition)
                {
                    continue;
                }
                RuntimeHelpers.PrepareMethod(methodInfo.MethodHandle);
            }
            foreach (ConstructorInfo ctor in type.GetConstructors(BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
            {
                if (cancelToken.IsCancellationRequested)
                {
                    return;
                }
                if (ctor.IsAbstract || ctor.ContainsGenericParameters || ctor.IsGenericMethod || ctor.IsGenericMethodDefinition)
                {
                    continue;
                }
                RuntimeHelpers.PrepareMethod(ctor.MethodHandle);
            }

            return;
        }
    }
}
