/*
 * Wait dialog that runs a caller-supplied Thread. Initialize stores the thread and the text, the
 * Load handler starts the thread, and a WinForms timer polls it and closes the dialog once it has
 * finished. Initialize must therefore come before ShowDialog, and the thread must still be
 * unstarted when the form loads. Cancel and Terminate both abort the thread if it is alive and set
 * DialogResult to Cancel; only Cancel sets CancelClicked, so callers can tell the two apart.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAThreadBox : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.Timer timer1;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnCancel;
        private System.Threading.Thread oT;
        /// <summary>
        /// When true, Load starts the thread with m_oData, which requires a thread created with a
        /// parameterized start delegate.
        /// </summary>
        bool m_bHaveData;
        object m_oData;
        bool m_bCancelClicked = false;
		
		public ZALDETIAThreadBox()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            #region Help Provider
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            #endregion     

        }
        

		/// <summary>
		/// The Initialize function stores some important objects associated
		/// with the thread, and sets the dialog up for display.
		/// </summary>
        public void Initialize(System.Threading.Thread t, string sMessage, string sCaption)
        {
            Initialize(t, sMessage, sCaption, false);
        }

        
		/// <summary>
		/// The Initialize function stores some important objects associated
		/// with the thread, and sets the dialog up for display.
		/// </summary>
        public void Initialize(System.Threading.Thread t, string sMessage, string sCaption, bool bCancelBtn)
        {
            oT = t;
            this.Text = sCaption;
            label1.Text = sMessage;
            btnCancel.Visible = bCancelBtn;

            // Without a cancel button, the client area is cut off at the button's top edge so the
            // empty button row disappears.
            if (btnCancel.Visible == false && bCancelBtn == false)
            {
                ClientSize = new Size(ClientSize.Width, btnCancel.Top);
            }
        }


        /// <summary>
        /// Initializes the ThreadBox with a custom 'data' argument
        /// </summary>
        public void Initialize(System.Threading.Thread t, string sMessage, string sCaption, bool bCancelBtn, object data)
        {
            this.Initialize(t, sMessage, sCaption, bCancelBtn);
            // Set after the base Initialize, which leaves any previous data flag untouched.
            m_bHaveData = true;
            m_oData = data;
        }

        public delegate void SetThreadBoxInData(object data, ZALDETIAThreadBox ThreadedDialog);


        /// <summary>
		/// The Terminate function shuts off a running thread and
		/// removes the wait dialog.
		/// </summary>
		public void Terminate()
		{
			// Setting DialogResult closes a modal dialog; CancelClicked stays false, marking this
			// as a programmatic stop.
			AbortWork();
			base.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		}


		/// <summary>
		/// Abort a background thread
		/// </summary>
        private void AbortWork()
        {
            if (oT != null)
            {
                if (oT.IsAlive == true)
                {
                    oT.Abort();
                }
            }

        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        public delegate void UpdateStatusMessageDelegate(string messageText);

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAThreadBox));
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.label1 = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // timer1
            // 
            this.timer1.Enabled = true;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // ZALDETIAThreadBox
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "ZALDETIAThreadBox";
            this.Load += new System.EventHandler(this.ZALDETIAThreadBox_Load);
            this.ResumeLayout(false);

        }
        #endregion

        private void timer1_Tick(object sender, System.EventArgs e)
        {
            // The timer is enabled from construction, so ticks before Load see an unstarted thread
            // and skip it; Join(0) returns at once and is true only after the thread has ended.
            if (oT != null)
            {
                if (oT.ThreadState != System.Threading.ThreadState.Unstarted)
                {
                    if (oT.Join(0) == true)
                        Close();
                }
            }
        }

        private void ZALDETIAThreadBox_Load(object sender, System.EventArgs e)
        {
            if (m_bHaveData == true)
            {
                oT.Start(m_oData);
            }
            else
            {
                oT.Start();
            }
        }

        /// <summary>
        /// Aborts the worker first, then records the cancel for callers that read CancelClicked
        /// after the dialog closes.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            AbortWork();
            this.DialogResult = DialogResult.Cancel;
            m_bCancelClicked = true;
        }

        public bool CancelClicked
        {
            get { return m_bCancelClicked; }
        }

        /// <summary>
        /// Sets the label directly, so it must be called on the dialog's UI thread.
        /// </summary>
        public void SetLabel(String LabelText) { label1.Text = LabelText; }
    }
}
