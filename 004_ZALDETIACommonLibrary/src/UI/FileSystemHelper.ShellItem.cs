// The rest of FileSystemHelper, used by ImageHelpers: the shell item interface that SHCreateItemFromParsingName
// hands back.
using System;
using System.Runtime.InteropServices;

namespace ZALDETIA.CommonLibrary.UI
{
    public static partial class FileSystemHelper
    {
        /// <summary>
        /// Only handed on: ImageHelpers casts it to IShellItemImageFactory, so none of its own methods is declared.
        /// </summary>
        [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid(IID_IShellItem2_STR)]
        internal interface IShellItem2
        {
        }
    }
}
