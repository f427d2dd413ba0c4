/*
 * Pairs a BOMExceptionType with the name shown for it.
 */
using CommonLibraryResources;

namespace ZALDETIA.CommonLibrary
{
    public class BomExceptionName
    {
        public string ExceptionTypeDisplayName { get; set; }

        public BOMExceptionType ExceptionType { get; set; }
    }
}
