/*
 * Signature for answer-selection handlers that return a bool. With several subscribers, the caller
 * sees only the last handler's return value.
 */
namespace WeltaRia.DECGraphic
{
    public delegate bool SelectAnswerEventHandler(object sender, SelectAnswerEventArgs e);
}
