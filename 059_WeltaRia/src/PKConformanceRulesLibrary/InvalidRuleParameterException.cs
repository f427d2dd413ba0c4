using System;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Thrown by a conformance rule whose parameters fail its ValidateParameters check; the message lists the bad
    /// parameters.
    /// </summary>
    public class InvalidRuleParameterException : Exception
    {
        public InvalidRuleParameterException(string message)
            : base(message)
        {
        }
    }
}
