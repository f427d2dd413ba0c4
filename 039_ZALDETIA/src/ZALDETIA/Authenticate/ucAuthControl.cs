/*
 * Enums naming the authentication mode and the OK/Cancel button role.
 */
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.Authenticate
{
    public enum AuthenticationType
    {
        Remote,
        Local
    }

    internal enum ButtonActionTypes
    {
        Ok,
        Cancel
    }
}
