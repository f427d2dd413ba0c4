/*
 * Signature for handlers that receive the message control raising the message.
 */
namespace WeltaRia.DECGraphic
{
    public delegate void MessageControlEventHandlerWPF(MessageControlWPF MessageSource);
}
