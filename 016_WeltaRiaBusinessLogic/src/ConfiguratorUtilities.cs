using System;
using System.Linq;
using System.Text;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Result from Windowdoor.InitializeSessionFromWindowSetId method
    /// </summary>
    public class InitiateSessionFromWindowSetIDResultStatic
    {
        /// <summary>
        /// Gets error message corresponding to the result of the method that indicates result for a Windowdoor.InitializeSessionFromWindowSetId method call.
        /// </summary>
        /// <param name="result">Result for a Windowdoor.InitializeSessionFromWindowSetId method call.</param>
        /// <returns>An error message corresponding to the result of the initialization API.</returns>
        public static string GetErrorMessage(InitiateSessionFromWindowSetIDResult result)
        {
            string message;

            // Success maps to null, so a caller can treat any non-null result as a failure
            // message. Every other known result gets its own resource string.
            switch (result)
            {
                case InitiateSessionFromWindowSetIDResult.Success:
                    message = null;                    
                    break;
                case InitiateSessionFromWindowSetIDResult.InvalidBrand:
                    message = Strings.InitiateSessionFromWindowSetInvalidBrand;
                    break;
                case InitiateSessionFromWindowSetIDResult.InvalidWindowSet:
                    message = Strings.InitiateSessionFromWindowSetInvalidWindowSet;
                    break;
                case InitiateSessionFromWindowSetIDResult.WindowSetNotPresentInProductTree:
                    message = Strings.InitiateSessionFromWindowSetWindowSetNotInProductTree;
                    break;
                case InitiateSessionFromWindowSetIDResult.CouldNotSetSpecifiedNumberWide:
                    message = Strings.InitiateSessionFromWindowSetCouldNotApplyNumberWide;
                    break;
                case InitiateSessionFromWindowSetIDResult.CouldNotAnswerAllLayoutQuestions:
                    message = Strings.InitiateSessionFromWindowSetCouldNotDefaultLayoutQuestions;
                    break;
                // Any result value not listed here, including values added to the enum later, gets
                // the generic error text instead of null.
                default:
                    message = Strings.AnUnexpectedErrorOccurred;
                    break;
            }

            return message;
        }
    }

    /// <summary>
    /// Configurator code related to representing attributes.
    /// </summary>
    public class ConfigurationAttribute
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public AttributeTypes Type { get; set; }
        public UnitTypes UnitType { get; set; }
        public int WindowsetId { get; set; }
        public int WindowIndex { get; set; }
        public string SubUnitName { get; set; }
        public SubUnitTypes SubUnitType { get; set; }
        public int GrillePatternGlassIndex { get; set; }

        /// <summary>
        /// Returns a <see cref="System.String"/> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="System.String"/> that represents this instance.
        /// </returns>
        public override string ToString()
        {
            // Only the name/value pair, the attribute type and the unit type are shown. The
            // windowset, window index, sub-unit and grille fields are left out. Each entry is
            // followed by a line break, so the text ends with a newline.
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("{0} = {1}", Name, Value));
            sb.AppendLine(string.Format("Type: {0}", Type));
            sb.AppendLine(string.Format("Unit type: {0}", UnitType));

            return sb.ToString();
        }
    }



}
