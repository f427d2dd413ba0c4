using System;
using System.IO;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.IInvoiceCreator
{
    /// <summary>
    /// Helper class to provide extra functions for InvoiceCreator
    /// </summary>
    public class InvoiceCreatorHelper
    {
        /// <summary>
        /// The private constructor blocks instances, so the static method is reached only through
        /// the class name.
        /// </summary>
        private InvoiceCreatorHelper() { }

        /// <summary>
        /// Returns a stream for writing quote package data to a physical file
        /// </summary>
        /// <param name="FileInfoObject">The FileInfo object for which to get the stream</param>
        /// <returns></returns>
        public static Stream GetReportSaveToFileStream(FileInfo FileInfoObject)
        {
            // FileMode.Create truncates an existing file, so a repeated save overwrites earlier
            // output.
            Stream output = new FileStream(FileInfoObject.FullName, FileMode.Create);
            // The extension check ignores case, so ".ENC" also gets the encrypting wrapper.
            if (FileInfoObject.Extension.ToLower().Equals(".enc"))
            {
                Encryption encrypter = new Encryption();
                // The encrypting stream wraps the file stream and replaces it, so the caller
                // writes and disposes only the wrapper.
                output = encrypter.GetEncryptionWriterStream(output);
            }

            return output;
        }
    }
}
