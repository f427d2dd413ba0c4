// FaxEmailMethods: how a fax queue entry is sent; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxEmailMethods
    {
        // Named by 104 (frmSendETA) and 214 (formNewClient, a client's invoice method); numbered as POFaxEmailMethods.
        Fax = 0,
        Email = 1,
        EDIInvoice = 4
    }
}
