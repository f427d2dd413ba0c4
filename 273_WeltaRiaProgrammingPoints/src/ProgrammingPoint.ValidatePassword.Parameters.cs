using System;

using ZALDETIA.ApplicationConfiguration;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking <see cref="CommonProgrammingPointID.ValidatePassword"/> programming point.
    /// </summary>
    public class ValidatePasswordParameters
    {
        /// <summary>
        /// Password to be validated.
        /// </summary>
        public string PasswordToValidate { get; set; }
        /// <summary>
        /// Application configuration object to get additional check parameters from.
        /// </summary>
        public clsApplicationConfiguration AppConfig { get; set; }
        /// <summary>
        /// Error message to be set by the programming point if validation was unsuccessful.
        /// </summary>
        public string ErrorMessage { get; set; }
        /// <summary>
        /// Flag set by the programming point to indicate if the <see cref="PasswordToValidate"/> is valid.
        /// </summary>
        public bool IsValid { get; set; }

        /// <summary>
        /// Constructs the parameters object.
        /// </summary>
        /// <param name="passwordToValidate">Password to be validated.</param>
        /// <param name="appConfig">Application configuration object to get additional check parameters from.</param>
        public ValidatePasswordParameters(string passwordToValidate, clsApplicationConfiguration appConfig)
        {
            // The password is kept as given, null included, and is not trimmed or altered.
            this.PasswordToValidate = passwordToValidate;
            this.AppConfig = appConfig;
            // The password starts as valid with no error, so a hook that does nothing accepts it.
            // A hook must set IsValid to false to reject a password.
            this.ErrorMessage = String.Empty;
            this.IsValid = true;
        }
    }
}
