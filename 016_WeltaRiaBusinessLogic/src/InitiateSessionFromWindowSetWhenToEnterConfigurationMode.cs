/*
 * Two conditions, valued 0 and 1, for entering configuration mode.
 */
namespace WeltaRia.BusinessLogic
{
    public enum InitiateSessionFromWindowSetWhenToEnterConfigurationMode
    {
        NoUserChoicesForLayoutQuestions = 0,
        NoUnansweredLayoutQuestions = 1
    }
}
