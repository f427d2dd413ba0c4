/*
 * Checks a candidate password against five fixed rules: minimum length, a special character, a
 * digit, an upper-case letter and a lower-case letter. Each rule is an independent regex or length
 * test. ValidateStandardPasswordRequirements runs all five in a set order and collects one
 * localized message per failed rule, so the caller sees every failure at once rather than only the
 * first.
 */
using System.Text;
using System.Text.RegularExpressions;
using CommonLibraryResources;

namespace ZALDETIA.CommonLibrary.HelperClasses
{
    public static class PasswordRequirementHelper
    {
        public static bool HasSpecialCharacter(string PasswordToCheck)
        {
            // Alternation of single escaped punctuation characters plus \s, so any whitespace also
            // counts as special; hyphen and underscore are not in the list, so "Abcdefg1-" fails
            // this check.
            Regex theRegex = new Regex(@"\`|\~|\!|\@|\#|\$|\%|\^|\&|\*|\(|\)|\+|\=|\[|\{|\]|\}|\||\\|\'|\<|\,|\.|\>|\?|\/|\""|\;|\:|\s");

            return theRegex.IsMatch(PasswordToCheck);
        }

        public static bool HasUpperCaseCharacter(string PasswordToCheck)
        {
            // ASCII range only and no IgnoreCase option, so an accented capital such as 'É' does
            // not satisfy this rule.
            Regex theRegex = new Regex(@"[A-Z]");

            return theRegex.IsMatch(PasswordToCheck);
        }

        public static bool HasLowerCaseCharacter(string PasswordToCheck)
        {
            Regex theRegex = new Regex(@"[a-z]");

            return theRegex.IsMatch(PasswordToCheck);
        }

        public static bool HasNumericCharacter(string PasswordToCheck)
        {
            Regex theRegex = new Regex(@"[0-9]");

            return theRegex.IsMatch(PasswordToCheck);
        }

        /// <summary>
        /// Counts UTF-16 code units; a null password throws here, before any regex check runs.
        /// </summary>
        public static bool HasRequiredLength(string PasswordToCheck, int RequiredLength = 8)
        {
            return PasswordToCheck.Length >= RequiredLength;
        }

        /// <summary>
        /// Standard password requirements:
        /// Must be 8 characters or longer
        /// Must have atleast one special character
        /// Must have atleast one Uppercase letter
        /// Must have atleast one Lowercase letter
        /// Must have atleast one Numeric Value
        /// </summary>
        /// <param name="PasswordToCheck"></param>
        /// <param name="ErrorMessage"></param>
        /// <returns></returns>
        public static bool ValidateStandardPasswordRequirements(string PasswordToCheck, out string ErrorMessage)
        {
            StringBuilder sbErrors = new StringBuilder();
            // Stays true only if no rule fails; ErrorMessage is empty on success, and each message
            // ends with a newline. For "abc": length 3 < 8, no special character, no digit and no
            // capital give four lines in that order, while the lower-case rule passes.
            bool bIsValid = true;

            if (!HasRequiredLength(PasswordToCheck))
            {
                sbErrors.AppendLine(Strings.ThePasswordMustBeAtLeast8CharactersLong);
                bIsValid = false;
            }

            if (!HasSpecialCharacter(PasswordToCheck))
            {
                sbErrors.AppendLine(Strings.ThePasswordMustContainAtLeastOneSpecialCharacter);
                bIsValid = false;
            }

            if (!HasNumericCharacter(PasswordToCheck))
            {
                sbErrors.AppendLine(Strings.ThePasswordMustContainAtLeastOneNumber);
                bIsValid = false;
            }

            if (!HasUpperCaseCharacter(PasswordToCheck))
            {
                sbErrors.AppendLine(Strings.ThePasswordMustContainAtLeastOneUpperCaseLetter);
                bIsValid = false;
            }

            if (!HasLowerCaseCharacter(PasswordToCheck))
            {
                sbErrors.AppendLine(Strings.ThePasswordMustContainAtLeastOneLowerCaseLetter);
                bIsValid = false;
            }

            ErrorMessage = sbErrors.ToString();
            return bIsValid;
        }
    }
}
