// The rest of FileSystemHelper, used by the report viewer and the fax form to name a PDF after the quote.
namespace ZALDETIA.CommonLibrary.UI
{
    public static partial class FileSystemHelper
    {
        /// <summary>
        /// The name with each character a file name may not hold replaced by '_'; null gives an empty name.
        /// </summary>
        public static string CreateSafeFileSystemName(string name)
        {
            char[] invalidChars = System.IO.Path.GetInvalidFileNameChars();
            char[] chars = (name ?? string.Empty).ToCharArray();
            for (int i = 0; i < chars.Length; i++)
            {
                if (System.Array.IndexOf(invalidChars, chars[i]) >= 0)
                    chars[i] = '_';
            }
            return new string(chars);
        }
    }
}
