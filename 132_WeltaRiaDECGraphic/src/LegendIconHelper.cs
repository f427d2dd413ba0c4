using System;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    internal class LegendIconHelper
    {
        /// <summary>
        /// Simple static method to get a custom tool tip of a given icon. For most icons, you shouldn't get a tooltip - it uses
        /// the legend text as a tool tip. This would apply for the default icons used for choice groups (revert to default
        /// answers, new answers available, etc.)
        /// </summary>
        /// <param name="iconType">The icon type.</param>
        /// <param name="appConfig">The app configuration.</param>
        /// <returns>An empty string, is the default case.</returns>
        public static string GetCustomToolTipForIcon(LegendIcons iconType, ParadigmPlusAppConfig appConfig)
        {
            if (appConfig == null)
            {
                throw new ArgumentNullException("appConfig");
            }

            // Check the icon type first. This function can be expanded for any icon, but default icon currently needs could
            // need a custom tool tip (DefaultIconTooltip), but could also use the legend text (DefaultIconLegendText)
            if (iconType == LegendIcons.QuestionHasDefaultedAnswer)
            {
                // Return the tooltip, if it's not set, return string.empty.
                return string.IsNullOrWhiteSpace(appConfig.DefaultIconTooltip) ? string.Empty : appConfig.DefaultIconTooltip;
            }

            return string.Empty;
        }

        /// <summary>
        /// Simple static method to get the custom legend text for a given icon. Some special circumstances (see arguments)
        /// raise a need for custom icon legend text. This would apply for the default icons used for choice groups (revert 
        /// to default answers, new answers available, etc.)
        /// </summary>
        /// <param name="iconType">The icon type.</param>
        /// <param name="appConfig">The app configuration.</param>
        /// <returns>An empty string, is the default case.</returns>
        public static string GetCustomLegendTextForIcon(LegendIcons iconType, ParadigmPlusAppConfig appConfig)
        {
            if (appConfig == null)
            {
                throw new ArgumentNullException("appConfig");
            }

            if (iconType == LegendIcons.QuestionHasDefaultedAnswer)
            {
                return string.IsNullOrWhiteSpace(appConfig.DefaultIconLegendText) ? string.Empty : appConfig.DefaultIconLegendText;
            }

            return string.Empty;
        }
    }
}
