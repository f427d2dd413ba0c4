using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using WeltaRia.Data;
using System;
using System.Data.SqlClient;
using System.Text;
using System.Windows;
using System.Windows.Forms;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Checks every limitation the window group calculates and fails the rule once for each
    /// limitation with no source reference.
    /// </summary>
    public class ConfigurationHasNoLimitationWithoutSource : ARunPKConformanceRule
    {
        public override PKEnvironment Environment { get; set; }
        public override PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Throws because this check only makes sense when a window group is open.
        /// </summary>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            //This override will normally be called when no parent configuration has been opened in P+
            //For the scope of this conformance rule, this override should never be used
            //If this conformance rule goes beyond the configuration level, then it will be necessary to override Conforms(out string message, out int failedRecordCount) and clear child configuration's database caches then open them in memory
            throw new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext);
        }

        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            StringBuilder messageBuilder = new StringBuilder();

            // The two flags passed to CalcAllLimitations decide which limitations are gathered, so
            // changing them changes what this rule inspects.
            foreach (Limitations limitation in windowGroup.CalcAllLimitations(true, false))
            {
                if (limitation.ReferenceToSource == null)
                {
                    ++failedRecordCount;

                    // The header is written only before the first failing limitation, so a passing
                    // group returns an empty message.
                    if (messageBuilder.Length == 0)
                    {
                        messageBuilder.AppendLine(Strings.TheFollowingLimitationsHaveNoSourceReference);
                        messageBuilder.AppendLine();
                    }

                    // The extra newline leaves a blank line between limitation messages.
                    messageBuilder.AppendLine(limitation.Message + System.Environment.NewLine);
                }
            }

            message = messageBuilder.ToString();
            return failedRecordCount == 0;
        }
    }
}
