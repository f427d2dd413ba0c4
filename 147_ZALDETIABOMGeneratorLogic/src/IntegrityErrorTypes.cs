/*
 * Lists integrity check outcomes, with OK as 0 and each error numbered after it.
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum IntegrityErrorTypes
    {
        OK = 0,
        GlobalFlagsTableMissing,
        CannotEstablishConnection,
        DatabaseDoesNotExist,
        SystemTableMissing,
        TableMissing,
        TableNotValid
    }
}
