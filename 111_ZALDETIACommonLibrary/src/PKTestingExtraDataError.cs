/*
 * Describes one difference in a named field between a previous and a current value, with value
 * equality so equal errors can be matched or de-duplicated in hashed collections.
 */
using WeltaRia.WebCommon;
using System;
using System.Linq;
using System.Text;

namespace ZALDETIA.CommonLibrary
{
    public class PKTestingExtraDataError
    {
        public PKTestingExtraDataError ()
        {
        }
        public PKTestingExtraDataError(PKTestingExtraDataErrorTypes errorType, string field, string previousValue, string currentValue)
        {
            this.ErrorType = errorType;
            this.FieldName = field;
            this.PreviousValue = previousValue;
            this.CurrentValue = currentValue;
        }

        public PKTestingExtraDataErrorTypes ErrorType { get; set; }

        public string FieldName { get; set; }

        public string PreviousValue { get; set; }

        public string CurrentValue { get; set; }


        /// <summary>
        /// Joins the ErrorType name and each non-empty string, each followed by "@#$", and hashes
        /// the result; for Width changing from 10 to 12 it hashes the type name plus
        /// "@#$Width@#$10@#$12@#$". Null and empty strings add nothing, so they hash alike and
        /// hashes stay equal whenever Equals is true.
        /// </summary>
        public override int GetHashCode()
        {
            StringBuilder sb = new StringBuilder();
            String delmiter = "@#$";

            sb.Append(this.ErrorType.ToString() + delmiter);
            if (!String.IsNullOrEmpty(this.FieldName))
                sb.Append(this.FieldName + delmiter);
            if (!String.IsNullOrEmpty(this.PreviousValue))
                sb.Append(this.PreviousValue + delmiter);
            if (!String.IsNullOrEmpty(this.CurrentValue))
                sb.Append(this.CurrentValue + delmiter);

            return sb.ToString().GetHashCode();
        }

        public override bool Equals(object obj)
        {
            var errorObject = obj as PKTestingExtraDataError;
            if (errorObject != null)
            {
                // Strings are compared with ==, so the match is ordinal and case-sensitive, and
                // null differs from empty.
                if (this.FieldName == errorObject.FieldName
                    && this.ErrorType == errorObject.ErrorType
                    && this.PreviousValue == errorObject.PreviousValue
                    && this.CurrentValue == errorObject.CurrentValue)
                    return true;
                else
                    return false;
            }
            else return false;
        }
        
    }
}
