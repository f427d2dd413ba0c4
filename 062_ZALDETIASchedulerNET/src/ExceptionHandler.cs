/*
 * Defines five exception classes that implement IException and a static helper that shows them to
 * the user. Each constructor fixes an ExceptionTypes value and stores a source string given by the
 * caller. ErrorSource, ErrorMsg and InnerExcept expose the base Exception's Source, Message and
 * InnerException. GeneralException instead wraps another exception and reads those values from it.
 * No constructor passes a message or inner exception to the base class. ShowException chooses a
 * fixed user message from the type, appends ErrorSource, and shows the text in ZALDETIABox with
 * the type and source as the title.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Its type is fixed to ViewNotReady, which ShowException turns into a "try again later"
    /// message.
    /// </summary>
    public class ViewNotReadyException : Exception, IException
    {
        private ExceptionTypes m_eType;
        private string m_sSource;

        public ViewNotReadyException(string source)
        {
            this.m_eType = ExceptionTypes.ViewNotReady;
            this.m_sSource = source;
        }

        public ExceptionTypes ExceptionType {
            get { return this.m_eType; }
            // The setter can change the type after construction, and that changes the message
            // ShowException chooses.
            set { this.m_eType = value; }
        }
        public string ExceptionSource
        {
            get { return this.m_sSource; }
            set { this.m_sSource = value; }
        }
        public string ErrorSource
        {
            // This is the base Exception's own Source, not the string given to the constructor;
            // that string is returned by ExceptionSource.
            get { return Source; }
        }
        public string ErrorMsg
        {
            get { return Message; }
        }
        public Exception InnerExcept
        {
            // Always null here, because the constructor passes no inner exception to the base
            // class.
            get { return InnerException; }
        }

    }

    /// <summary>
    /// Its type is fixed to UserNotPermitted, and it is otherwise built the same way as
    /// ViewNotReadyException.
    /// </summary>
    public class UserNotPermittedException : Exception, IException
    {
        private ExceptionTypes m_eType;
        private string m_sSource;

        public UserNotPermittedException(string source)
        {
            this.m_eType = ExceptionTypes.UserNotPermitted;
            this.m_sSource = source;
        }

        public ExceptionTypes ExceptionType
        {
            get { return this.m_eType; }
            set { this.m_eType = value; }
        }
        public string ExceptionSource
        {
            get { return this.m_sSource; }
            set { this.m_sSource = value; }
        }
        public string ErrorSource
        {
            get { return Source; }
        }
        public string ErrorMsg
        {
            get { return Message; }
        }
        public Exception InnerExcept
        {
            get { return InnerException; }
        }

    }

    /// <summary>
    /// Its type is fixed to LockViolation, which ShowException reports as a locked item that needs
    /// refreshing.
    /// </summary>
    public class LockViolationException : Exception, IException
    {
        private ExceptionTypes m_eType;
        private string m_sSource;

        public LockViolationException(string source)
        {
            this.m_eType = ExceptionTypes.LockViolation;
            this.m_sSource = source;
        }

        public ExceptionTypes ExceptionType
        {
            get { return this.m_eType; }
            set { this.m_eType = value; }
        }
        public string ExceptionSource
        {
            get { return this.m_sSource; }
            set { this.m_sSource = value; }
        }
        public string ErrorSource
        {
            get { return Source; }
        }
        public string ErrorMsg
        {
            get { return Message; }
        }
        public Exception InnerExcept
        {
            get { return InnerException; }
        }

    }

    public class GeneralException : Exception, IException
    {
        /// <summary>
        /// The wrapped exception; ErrorSource, ErrorMsg, StackTrace and InnerExcept all read from
        /// it.
        /// </summary>
        private Exception m_oException;
        private ExceptionTypes m_eType;
        private string m_sSource;
        /// <summary>
        /// The wrapped exception is kept in a field, not passed to the base constructor. A null
        /// argument makes the IException getters throw when they are read.
        /// </summary>
        public GeneralException(string source, Exception exception)
        {
            this.m_oException = exception;
            this.m_eType = ExceptionTypes.General;
            this.m_sSource = source;
        }
        #region IException Members

        public ExceptionTypes ExceptionType
        {
            get { return this.m_eType; }
            set { this.m_eType = value; }
        }

        public string ExceptionSource
        {
            get { return this.m_sSource; }
            set { this.m_sSource = value; }
        }

        public string ErrorSource
        {
            // Returns the Source of the wrapped exception, so ShowException's Details line names
            // where the original error came from.
            get { return this.m_oException.Source; }
        }

        public string ErrorMsg
        {
            get { return this.m_oException.Message; }
        }
        /// <summary>
        /// Declared without override, this property hides Exception.StackTrace. Through a
        /// GeneralException reference it returns the wrapped trace; through an Exception reference
        /// it returns this object's own trace.
        /// </summary>
        public string StackTrace
        {
            get { return this.m_oException.StackTrace; }
        }
        public Exception InnerExcept
        {
            // Returns the wrapped exception's inner exception, not the wrapped exception itself.
            get { return this.m_oException.InnerException; }
        }
        #endregion
    }

    /// <summary>
    /// Its type is fixed to Network, and it is otherwise built the same way as
    /// ViewNotReadyException.
    /// </summary>
    public class NetworkException : Exception, IException
    {
        private ExceptionTypes m_eType;
        private string m_sSource;
        public NetworkException(string source)
        {
            this.m_eType = ExceptionTypes.Network;
            this.m_sSource = source;
        }
        #region IException Members

        public ExceptionTypes ExceptionType
        {
            get { return this.m_eType; }
            set { this.m_eType = value; }
        }

        public string ExceptionSource
        {
            get { return this.m_sSource; }
            set { this.m_sSource = value; }
        }

        public string ErrorSource
        {
            get { return Source; }
        }

        public string ErrorMsg
        {
            get { return Message; }
        }
        public Exception InnerExcept
        {
            get { return this.InnerException; }
        }

        #endregion
    }


    //==========================================================================
    public class ExceptionHandler
    {
        /// <summary>
        /// The private constructor blocks instances, so ShowException is only called as a static
        /// method.
        /// </summary>
        private ExceptionHandler() { }

        //==========================================================================
        public static void ShowException(IException exception)
        {
            // Starts empty, so an ExceptionTypes value not handled in the switch shows only the
            // Details line.
            string sMessage = "";
            switch (exception.ExceptionType)
            {
                case ExceptionTypes.General:
                    sMessage = "General Error! Please contact support or try again later.";
                    break;
                case ExceptionTypes.Network:
                    sMessage = "General Network Error! Please contact support or try again later.";
                    break;
                case ExceptionTypes.ViewNotReady:
                    sMessage = "The view is not ready! Please try again later.";
                    break;
                case ExceptionTypes.UserNotPermitted:
                    sMessage = "You do not have permission to access this functionality!";
                    break;
                case ExceptionTypes.LockViolation:
                    sMessage = "This item has been locked! Please refresh the item.";
                    break;
            }
            // Always appended, even when ErrorSource is null; "\n" puts it on its own line below
            // the message.
            sMessage += "\nDetails: " + exception.ErrorSource;
            // The title joins the enum name and the caller's source, for example "Network - "
            // followed by the string passed to the constructor.
            ZALDETIABox.Show(sMessage, exception.ExceptionType.ToString() + " - " + exception.ExceptionSource);
        }
    }
}
