using System;
using System.Windows.Forms;

namespace ZALDETIA.Authenticate
{
    /// <summary>
    /// This interface is to be implemented by each class
    /// that will function as an authentication control for its
    /// implementor. Clients can then display an authentication control
    /// Of their choosing in, for example a wizard page, or a plain window.
    /// </summary>
    public interface IAuthControl : IDisposable
    {
        /// <summary>
        /// Activated when the user clicks the cancel button
        /// </summary>
        event EventHandler Cancel;
        /// <summary>
        /// Occurs when the user clicks the "forgot password" link
        /// </summary>
        event EventHandler ForgotPassword;
        /// <summary>
        /// Occurs when the user clicks the "login" button
        /// </summary>
        event EventHandler Login;

        /// <summary>
        /// Get/set name of control
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// Props to set control to control behavior.
        /// Enables/Disables the cancel button
        /// </summary>
        bool EnableCancel { get; set; }

        /// <summary>
        /// Sets/gets whether local mode is checked
        /// When local mode is checked, user authentication
        /// will be against the credentials stored in the local
        /// star system database rather than FENMERO services
        /// </summary>
        bool LocalMode { get; set; }

        /// <summary>
        /// Get/Set password
        /// </summary>
        string Password { get; set; }

        /// <summary>
        /// Props to set control to control behavior.
        /// Shows the a label that can be clicked to have a
        /// password recovery dialog pop up.
        /// The client has the responsibility of creating that
        /// dialog. The mechanism for resetting the password is up to
        /// the client App.
        /// </summary>
        bool ShowForgotPasswordLink { get; set; }

        /// <summary>
        /// Get/Set whether local mode is checked or remote mode is checked
        /// this is to give a way to visualize whether the user is checked.
        /// Ultimately, remote mode authentication is the arbiter of authentication
        /// </summary>

        bool UseRemotingServer { get; set; }
        /// <summary>
        /// Get/Set the username
        /// </summary>

        string UserName { get; set; }

        /// <summary>
        /// Disables the local mode check box
        /// </summary>
        void DisableLocalMode();
        /// <summary>
        /// hides the FENMERO logo
        /// </summary>
        void HideFENMEROLogo();
        /// <summary>
        /// shows the remoting server status
        /// </summary>
        /// <param name="Status">
        /// 
        ///     <c>true</c> if visuals to displau remoting server status, 
        ///                 status of server, and location is to shown
        /// <c>false</c> if that information is not to be shown
        /// </param>
        void ShowUseRemotingServer(bool Status);


        /// <summary>
        /// Client can set accept button action to
        /// add their own behavior to when ok button is
        /// clicked.
        /// </summary>
        IButtonControl AcceptAction { get; }

        /// <summary>
        /// Client can set cancel button action
        /// to add their own behavior.
        /// </summary>
        IButtonControl CancelAction { get; }

        /// <summary>
        /// Gets the byte array of the salt for the password
        /// </summary>
        /// <remarks>
        /// Use to salt password of user
        /// when comparing with or 
        /// inserting into 'password' field of user1 table.
        /// </remarks>
        byte[] Salt { get; set; }


        /// <summary>
        /// Stores the HashedPassword byte array of the 
        /// </summary>
        /// <remarks>Used in validating the user against the user1 database table </remarks>
        byte[] HashedPassword { get; set; }

    }
}
