/*
 * Signature for handlers that receive the Limitations object a message came from.
 */
namespace WeltaRia.DECGraphic
{
    public delegate void MessageEventHandlerWPF(Limitations MessageSource);
}
