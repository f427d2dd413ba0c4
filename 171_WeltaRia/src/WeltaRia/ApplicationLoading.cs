/*
 * Shows a splash form on its own background STA thread so that the caller's thread keeps working,
 * then closes it from any thread. ShowSplashScreen packs its arguments into a ThreadData and
 * starts the thread in ShowForm. ShowForm builds the form, stores it in the static field and runs
 * a message loop on it. The form's HandleCreated event sets s_oFormReady. CloseForm waits on that
 * event, then, under s_HandleLockObject, sends CloseMe to the splash thread and clears the static
 * fields. OnClosing refuses every close that CloseMe did not start.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class ApplicationLoading : System.Windows.Forms.Form
    {
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private static ApplicationLoading m_oApplicationLoading = null;
        private static Thread m_oThread = null;
        private static object s_HandleLockObject = new object();
        /// <summary>
        /// Starts unset. ShowSplashScreen resets it and the form's HandleCreated handler sets it,
        /// so CloseForm blocks until the window exists.
        /// </summary>
        private static ManualResetEvent s_oFormReady = new ManualResetEvent(false);
        private HelpProvider hpHelpProvider;
        private string m_sAppName;
        private DateTime m_dtStartTime;
		/// <summary>
		/// Set only by CloseMe. While it is false, OnClosing cancels every close.
		/// </summary>
		private bool m_bClosing = false;
		private CultureInfo m_oCurrentCulture;

        #region Windows Form Designer generated code

#pragma warning disable IDE1006 // Naming Styles
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlPicture;
        private System.Windows.Forms.PictureBox pictureBoxSplash;
        private System.Windows.Forms.Panel pnlMessage;
        private System.Windows.Forms.Label lblMessage;
#pragma warning restore IDE1006 // Naming Styles

        #endregion

        public ApplicationLoading(Icon icon, string appName, bool defaultImage, CultureInfo currentCulture)
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = ApplicationLoading.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, ApplicationLoading.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.m_sAppName = appName;
            this.m_oCurrentCulture = currentCulture;
            this.m_dtStartTime = DateTime.Now;
            // The resource string is formatted with the application name as its single argument.
            this.lblMessage.Text = string.Format(SplashResources.Strings.PleaseWaitLoadingSplashText, this.m_sAppName);
            this.Icon = icon;

			//Loading the splash screen
			string sSplashScreenFile = typeof(clsApplicationConfiguration).Assembly.Location;
			// Keeps the assembly's directory by dropping the file name after the last separator (a backslash on Windows).
			sSplashScreenFile = sSplashScreenFile.Substring(0, sSplashScreenFile.LastIndexOf(Path.DirectorySeparatorChar));
			// The flag chooses between two translated images. The translated path is appended
			// straight to the directory, so the file is found only if that path begins with a
			// separator. If the chosen file is missing, the picture box keeps whatever image the
			// designer resources gave it.
			if (defaultImage)
			{
				if (File.Exists(sSplashScreenFile + TranslationHelper.GetTranslatedImagePath("Application-Registered-Symbol.gif", m_oCurrentCulture)))
				{
					sSplashScreenFile += TranslationHelper.GetTranslatedImagePath("Application-Registered-Symbol.gif", m_oCurrentCulture);
					this.pictureBoxSplash.Image = Image.FromFile(sSplashScreenFile);
				}
            }
            else
            {
                if (File.Exists(sSplashScreenFile + TranslationHelper.GetTranslatedImagePath("Application-No-Paradigm.gif", m_oCurrentCulture)))
                {
					sSplashScreenFile += TranslationHelper.GetTranslatedImagePath("Application-No-Paradigm.gif", m_oCurrentCulture);
                    this.pictureBoxSplash.Image = Image.FromFile(sSplashScreenFile);
                }
            }

            if (s_HandleLockObject == null)
            {
                s_HandleLockObject = new object();
            }
        }

        public static void CloseForm()
        {
            // Waits until the splash thread has created the form and its window handle.
            if (m_oThread != null)
            {
                s_oFormReady.WaitOne();
            }

            // Serializes closing so that two callers cannot both run CloseMe on the same instance.
            lock (s_HandleLockObject)
            {
                if (m_oApplicationLoading != null && !m_oApplicationLoading.IsDisposed)
                {
                    // True when called from any thread other than the splash thread that owns the
                    // form's handle.
                    if (m_oApplicationLoading.InvokeRequired)
                    {
                        NoParmDelegate cb = new NoParmDelegate(m_oApplicationLoading.CloseMe);
						// Invoke needs a window handle. Without one, the form has already closed.
						if (m_oApplicationLoading.IsHandleCreated)
						{
							try
							{
								// Invoke blocks until CloseMe, including its delay, has run on the
								// splash thread.
								m_oApplicationLoading.Invoke(cb);
							}
							catch { 
								//Sometimes, when working remotely, m_oApplicationLoading isn't null and isn't disposed, but doesn't have a Handle created
							}
						}
                    }
                    else
                    {
                        m_oApplicationLoading.CloseMe();
                    }
				}
            }

			// Clearing both fields lets a later ShowSplashScreen start a new splash.
			m_oThread = null;
			m_oApplicationLoading = null;
        }

        public static void ShowSplashScreen(Icon icon, string appName, bool defaultImage)
        {
            // Returns early while a form is recorded, so a second call does not start a second
            // splash over the first.
            if (m_oApplicationLoading != null)
            {
                return;
            }

            // Resets the event so that CloseForm waits for the new form's handle and does not see
            // a signal left from an earlier splash.
            s_oFormReady.Reset();
            m_oThread = new Thread(new ParameterizedThreadStart(ApplicationLoading.ShowForm));
            // Copies the caller's UI culture so that the form's resources load in the same
            // language.
            m_oThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            m_oThread.Name = "ApplicationInit";
            // A background thread does not keep the process alive if the splash is never closed.
            m_oThread.IsBackground = true;
            // Windows Forms needs a single-threaded apartment for the thread that runs its message
            // loop.
            m_oThread.SetApartmentState(ApartmentState.STA);
			m_oThread.Start(new ThreadData(icon, appName, defaultImage, Application.CurrentCulture));
		}

		// This is a threaded function and so must remain public
		public void CloseMe()
		{
			TimeSpan tsTotal = DateTime.Now - this.m_dtStartTime;
			// Keeps a quickly closed splash visible. For example, 200 ms after start it sleeps
			// 1500 - 200 = 1300 ms, about 1.5 s in all. Under 500 ms, Milliseconds equals
			// TotalMilliseconds.
			if (tsTotal.TotalMilliseconds < 500)
			{
				//Add wait so there isn't an annoying quick flash
				Thread.Sleep(1500 - tsTotal.Milliseconds);
			}

			// Must be set before Close, or OnClosing cancels the close.
			m_bClosing = true;
			this.Close();
		}

		private static void ShowForm(object threadData)
		{
			ThreadData thrData = (ThreadData)threadData;
			// The form is built on this thread so that its handle, and its Invoke target, belong
			// to the splash thread.
			m_oApplicationLoading = new ApplicationLoading(thrData.AppIcon, thrData.AppName, thrData.DefaultImage, thrData.CurrentCulture);
			m_oApplicationLoading.HandleCreated += (s, e) => s_oFormReady.Set();
			m_oApplicationLoading.Shown += (s, e) =>
			{
				// Hack to get form to be in foreground, for some reason TopMost = true isn't working, so its necessary to do this twice and then swap 
				// back once form shown
				m_oApplicationLoading.TopMost = true;
				m_oApplicationLoading.TopMost = false;
				// Puts the window at the top of the z-order and shows it without moving or
				// resizing it.
				UIHelper.SetWindowPos(m_oApplicationLoading.Handle, UIHelper.HWND.Top, 0, 0, 0, 0,
					UIHelper.SWP.NOMOVE | UIHelper.SWP.NOSIZE | UIHelper.SWP.SHOWWINDOW);
			};
			// Blocks this thread in a message loop until the form closes.
			Application.Run(m_oApplicationLoading);
		}

		#region Overides

		/// <summary>
		/// Cancels user-started closes such as Alt+F4, so only CloseMe can end the splash.
		/// </summary>
		protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
		{
			if (!m_bClosing)
			{
				//allow only closing from within the class
				e.Cancel = true;
			}
			else
			{
				base.OnClosing(e);
			}
		}

		protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
		private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApplicationLoading));
            this.pnlPicture = new System.Windows.Forms.Panel();
            this.pictureBoxSplash = new System.Windows.Forms.PictureBox();
            this.pnlMessage = new System.Windows.Forms.Panel();
            this.lblMessage = new System.Windows.Forms.Label();
            this.pnlPicture.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSplash)).BeginInit();
            this.pnlMessage.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPicture
            // 
            this.pnlPicture.Controls.Add(this.pictureBoxSplash);
            resources.ApplyResources(this.pnlPicture, "pnlPicture");
            this.pnlPicture.Name = "pnlPicture";
            // 
            // pictureBoxSplash
            // 
            resources.ApplyResources(this.pictureBoxSplash, "pictureBoxSplash");
            this.pictureBoxSplash.Name = "pictureBoxSplash";
            this.pictureBoxSplash.TabStop = false;
            // 
            // pnlMessage
            // 
            this.pnlMessage.Controls.Add(this.lblMessage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Name = "pnlMessage";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // ApplicationLoading
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.pnlMessage);
            this.Controls.Add(this.pnlPicture);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApplicationLoading";
            this.pnlPicture.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSplash)).EndInit();
            this.pnlMessage.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private delegate void NoParmDelegate();
        /// <summary>
        /// Carries the four constructor arguments through ParameterizedThreadStart's single object
        /// parameter.
        /// </summary>
        private class ThreadData
        {
            public Icon AppIcon;
            public string AppName;
            public bool DefaultImage;
            public CultureInfo CurrentCulture;

            public ThreadData(Icon icon, string appName, bool defaultImage, CultureInfo currentCulture)
            {
                this.AppIcon = icon;
                this.AppName = appName;
                this.DefaultImage = defaultImage;
                this.CurrentCulture = currentCulture;
            }
        }
    }
}
