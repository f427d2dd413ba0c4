/*
 * Holds quote header errors: QuoteHeaderError pairs an ErrorTypes value with a message, and
 * QuoteHeaderErrorList is an untyped ArrayList whose indexer casts entries back to
 * QuoteHeaderError.
 */
using System.Collections;


namespace ZALDETIA.CommonLibrary
{
    public class QuoteHeaderError
    {
        #region private member variables

        private ErrorTypes errortype;
        private string errormessage;

        #endregion

        #region public methods

        /// <summary>
        /// Defaults to ErrorTypes.Error with an empty message, so an error built without setting
        /// either property still reads as an error.
        /// </summary>
        public QuoteHeaderError()
        {
            errortype = ErrorTypes.Error;
            errormessage = "";
        }

        public ErrorTypes ErrorType
        {
            get { return errortype; }
            set { errortype = value; }
        }

        public string ErrorMessage
        {
            get { return errormessage; }
            set { errormessage = value; }
        }

        #endregion

        #region Static methods

        /// <summary>
        /// Creates a Quote Error but avoids the setter creation
        /// </summary>
        /// <param name="errorMessage"></param>
        /// <param name="errorType"></param>
        /// <returns></returns>
        public static QuoteHeaderError CreateQuoteHeaderError(string errorMessage, ErrorTypes errorType)
        {
            return new QuoteHeaderError()
                       {
                           ErrorMessage = errorMessage,
                           ErrorType = errorType
                       };
        }

        #endregion
    }

    public class QuoteHeaderErrorList : ArrayList
    {
        public QuoteHeaderErrorList()
        {
        }

        /// <summary>
        /// Hides the ArrayList indexer with a typed one; Add still accepts any object, so a
        /// non-QuoteHeaderError entry makes this getter throw InvalidCastException.
        /// </summary>
        public new QuoteHeaderError this[int indexin]
        {
            get { return (QuoteHeaderError) base[indexin]; }
            set { base[indexin] = value; }
        }
    }
}
