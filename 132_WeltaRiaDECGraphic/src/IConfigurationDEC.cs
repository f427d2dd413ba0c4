/*
 * Reports a form's acceptance as a nullable flag, which allows a third, unset state.
 */
namespace WeltaRia.DECGraphic
{
    public interface IConfigurationDEC
    {
        bool? FormWasAccepted { get; }
    }
}
