/*
 * Declares one parameterless cancel member, DoCancel, that implementers must provide.
 */
using WeltaRia;

namespace WeltaRia
{
    public interface IAssessmentConfigurator
    {
        void DoCancel();
    }
}
