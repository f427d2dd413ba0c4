using System.Windows.Forms;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Holds a message about a problem encountered when executing a command to display
    /// a user-form with error messages
    /// </summary>
    public class ErrorCmdObject
    {
        /// <summary>
        /// Holds the default constructor
        /// </summary>
        public ErrorCmdObject()
        {
            // Starts as an empty string rather than null, so the message can be shown or appended
            // without a null check.
            this.Message = "";
            this.CloseWindow = false;
        }

        /// <summary>
        /// Gets and sets the message
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// Gets and sets whether or not to close the
        /// window once the message has been closed
        /// </summary>
        public bool CloseWindow { get; set; }
    }
}
