using System;
using System.Windows.Forms;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Automation.Peers;
using System.Windows.Automation.Provider;

namespace ZALDETIA.Authenticate
{
    /// <summary>
    /// Summary description for AuthControlWPF.
    /// </summary>
    public class AuthControlWPF : System.Windows.Forms.Integration.ElementHost, IAuthControl
    {
        /// <summary>
        /// Clicked if the person cancels.
        /// </summary>
        public event System.EventHandler Cancel;

        /// <summary>
        /// Clicked if the person has indicated that they forgot their password.
        /// </summary>
        public event System.EventHandler ForgotPassword;

        /// <summary>
        /// Clicked if the person logs on.
        /// </summary>
        public event System.EventHandler Login;

        /// <summary>
        /// Created at field initialisation so it already exists when the constructor hosts it and
        /// hooks its events. This wrapper disposes it.
        /// </summary>
        protected ucAuthControl _ucAuthControl = new ucAuthControl();


        #region Constructors
        public AuthControlWPF()
            : base()
        {
            //Host the WPF authentication control
            this.Child = _ucAuthControl;

            //Set up the event handlers so the raw WPF events can be
            //surfaced through the WinForms wrapper interface
            _ucAuthControl.Cancel += new System.EventHandler(_ucAuthControl_Cancel);
            _ucAuthControl.ForgotPassword += new System.EventHandler(_ucAuthControl_ForgotPassword);
            _ucAuthControl.Login += new System.EventHandler(_ucAuthControl_Login);

            // WPF sizes are device-independent units of 1/96 inch, so 468 x 153 is that many
            // pixels at 96 DPI and more on higher DPI. The host element's own size is not set
            // here.
            _ucAuthControl.Width = 468;
            _ucAuthControl.Height = 153;

        }

        #endregion

        /// <summary>
        /// Informs the hosting windows form what object processes 
        /// the accept key; usually Enter
        /// </summary>
        public IButtonControl AcceptAction
        {
            // Every member below forwards to the hosted control. The wrapper keeps no state of its
            // own.
            get { return _ucAuthControl.AcceptAction; }
        }

        /// <summary>
        /// Informs the hosting windows form what object processes the cancel action
        /// </summary>
        public IButtonControl CancelAction
        {
            get { return _ucAuthControl.CancelAction; }
        }

        public bool EnableCancel
        {
            get { return _ucAuthControl.EnableCancel; }
            set { _ucAuthControl.EnableCancel = value; }
        }

        public bool LocalMode
        {
            get { return _ucAuthControl.LocalMode; }
            set { _ucAuthControl.LocalMode = value; }
        }

        public string Password
        {
            get { return _ucAuthControl.Password; }
            set { _ucAuthControl.Password = value; }
        }

        public byte[] HashedPassword
        {
            get { return _ucAuthControl.HashedPassword; }
            set { _ucAuthControl.HashedPassword = value; }
        }

        /// <summary>
        /// Interface requirement. Needed by Authenticate class, since it has no
        /// way of getting the salt otherwise
        /// </summary>
        public byte[] Salt
        {
            get { return _ucAuthControl.Salt; }
            set { _ucAuthControl.Salt = value; }
        }

        public bool ShowForgotPasswordLink
        {
            get { return _ucAuthControl.ShowForgotPasswordLink; }
            set { _ucAuthControl.ShowForgotPasswordLink = value; }
        }

        public bool UseRemotingServer
        {
            get { return _ucAuthControl.UseRemotingServer; }
            set { _ucAuthControl.UseRemotingServer = value; }
        }

        public string UserName
        {
            get { return _ucAuthControl.UserName; }
            set { _ucAuthControl.UserName = value; }
        }

        /// <summary>
        /// Hide the local mode checkbox
        /// </summary>
        public void DisableLocalMode()
        {
            _ucAuthControl.DisableLocalMode();
        }

        /// <summary>
        /// Hide the vendor logo
        /// </summary>
        public void HideFENMEROLogo()
        {
            _ucAuthControl.HideFENMEROLogo();
        }

        /// <summary>
        /// Show the User Remoting Server checkbox ?
        /// </summary>
        public void ShowUseRemotingServer(bool Status)
        {
            _ucAuthControl.ShowUseRemotingServer(Status);
        }

        #region Wrapper event handlers

        //these events are handled by the event implementations above.
        private void _ucAuthControl_Login(object sender, EventArgs e)
        {
            // The inner control's sender is passed on unchanged, so handlers see the hosted
            // control rather than this wrapper as sender.
            if (Login != null)
            {
                Login(sender, e);
            }
        }

        private void _ucAuthControl_ForgotPassword(object sender, EventArgs e)
        {
            if (ForgotPassword != null)
            {
                ForgotPassword(sender, e);
            }
        }

        private void _ucAuthControl_Cancel(object sender, EventArgs e)
        {
            if (Cancel != null)
            {
                Cancel(sender, e);
            }
        }

        #endregion

        #region Cleanup

        //unhook events on disposal.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // A new delegate over the same target and method compares equal, so these lines
                // detach the handlers added in the constructor.
                _ucAuthControl.Cancel -= new System.EventHandler(_ucAuthControl_Cancel);
                _ucAuthControl.ForgotPassword -= new System.EventHandler(_ucAuthControl_ForgotPassword);
                _ucAuthControl.Login -= new System.EventHandler(_ucAuthControl_Login);
                // Disposed only after its events are detached, so none reaches this wrapper while
                // it is torn down.
                _ucAuthControl.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region IAuthControl Members

        /// <summary>
        /// Forwards to Control.Name, the same as the classic control does.
        /// </summary>
        string IAuthControl.Name
        {
            get
            {
                return this.Name;
            }
            set
            {
                this.Name = value;
            }
        }

        #endregion
    }

    /// <summary>
    /// Adapts a WPF button to the Windows Forms IButtonControl contract so a Windows Forms host can
    /// drive it as its accept or cancel button.
    /// </summary>
    internal class ButtonAction : System.Windows.Forms.IButtonControl
    {
        private System.Windows.Controls.Button _button;
        private ButtonActionTypes _type;

        public ButtonAction(System.Windows.Controls.Button button, ButtonActionTypes type)
        {
            _button = button;
            _type = type;
        }

        public System.Windows.Forms.DialogResult DialogResult
        {
            get
            {
                switch (_type)
                {
                    case ButtonActionTypes.Ok:
                        return System.Windows.Forms.DialogResult.OK;

                    case ButtonActionTypes.Cancel:
                        // Reading this has a side effect: for a Cancel action it marks the WPF
                        // button IsCancel, so the button only becomes the WPF cancel button after
                        // the first read.
                        _button.IsCancel = true;
                        return System.Windows.Forms.DialogResult.Cancel;

                    default:
                        // Any other action type reports Ignore.
                        return System.Windows.Forms.DialogResult.Ignore;
                }
            }
            // Assignments are discarded. The result always comes from the action type given at
            // construction.
            set
            {

            }
        }

        public void NotifyDefault(bool value)
        {
            // The form calls this when the button becomes or stops being its default, and the
            // value maps straight onto WPF IsDefault.
            _button.IsDefault = value;
        }

        public void PerformClick()
        {
            // Get the UI Automation invoke pattern for control.       
            ButtonAutomationPeer peer = new ButtonAutomationPeer(_button);
            // Going through the automation peer raises Click the way a real press would, rather
            // than calling handlers directly.
            IInvokeProvider invokeProv =
                peer.GetPattern(PatternInterface.Invoke)
                as IInvokeProvider;

            // Invoke the control.       
            invokeProv.Invoke();
        }
    }
}
