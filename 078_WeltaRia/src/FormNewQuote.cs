/*
 * Hosts a pluggable "new quote" user control in a dialog and relays its requests to open quotes to
 * whoever subscribes to this form. The constructor picks the control from configuration: a
 * reflection-loaded assembly class, a contact-driven control, a no-loading control, or the default
 * control. It then pushes the application context, project list, quote and names into it through
 * the INewQuote interface. On load the form can raise RunPreload to warm up quote controls. On
 * closing it copies the control's quote back and sets GrabQuoteFromMe, so callers read Quote only
 * after the form has closed.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.INewQuote;
using WeltaRia;
using ProgPoints = WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    public class FormNewQuote : Form
    {

        /// <summary>
        /// Signature shared by this form's OpenQuote event and the hosted control's event, so
        /// arguments pass through unchanged.
        /// </summary>
        public delegate void OnOpenQuote(QuoteArchiveBaseList quotes, bool importQuote, bool useQuoteCache, bool importQuoteInfoOnly);
        public event OnOpenQuote OpenQuote;

        private HelpProvider hpHelpProvider;

        /// <summary>
        /// Help file and topic are shared with FormQuoteAndProjectName, so both dialogs open the
        /// same help page.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/New_Quote_Form.htm";
  
        private System.Windows.Forms.UserControl NewQuoteControl;
        
        /// <summary>
        /// Allows plugged in New Quote controls to talk to this form.
        /// </summary>
        private INewQuote.INewQuote NewQuoteInterface;
        
        /// <summary>
        /// Holds the CopyQuote constructor argument; it is passed to the control and chooses the
        /// "copy" window title.
        /// </summary>
        private bool bCopyQuote;

        /// <summary>
        /// Starts as the quote passed to the constructor and is replaced by the control's quote
        /// when the form closes.
        /// </summary>
        private clsQuotation m_oQuote;

        /// <summary>
        /// False until FormClosing runs, and true after it; tells callers that Quote now reflects
        /// the control's edits.
        /// </summary>
        private bool m_GrabQuoteFromMe;
        private bool m_bAllowContactWorkflow;


        private clsApplicationObject m_oAppObject;
        private System.ComponentModel.Container components = null;
 
        #region -- Delegates -- 
        public delegate void OnRunPreloadQuoteControlsThread(clsApplicationObject AppObject);
        public event OnRunPreloadQuoteControlsThread RunPreload;
        #endregion
       
        /// <summary>
        /// The control is chosen and created first, because every later step talks to it through
        /// NewQuoteInterface.
        /// </summary>
        public FormNewQuote(ArrayList oALProjects, string projectName, string quoteName, bool CopyQuote, Guid ClientID, clsQuotation oQuote, bool LockProjectAndQuote, clsApplicationObject AppObject, ProgPoints.AProgrammingPoints ProgrammingPoints, bool allowContactWorkflow, clsQuotation parentQuote)
        {
            
            InitializeComponent();

            // Provide context sensitive help.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_bAllowContactWorkflow = allowContactWorkflow;

            m_oAppObject = AppObject;
            // Substitutes the configured singular quote name for the word "Quote" in the
            // configured title; the title may be replaced again further down.
            this.Text = m_oAppObject.AppConfig.NewQuoteTitle.Replace("Quote", AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            this.Icon = m_oAppObject.AppConfig.ApplicationIconActual;
            
            this.bCopyQuote = CopyQuote;
            
            // Initialize New Quote Loaded Control
            if (m_oAppObject.AppConfig.NewQuoteAssembly != null && m_oAppObject.AppConfig.NewQuoteAssembly.Length > 0)
            {
                // Load the new Quote form
                NewQuoteControl = CreateNewQuoteControl(m_oAppObject.AppConfig.NewQuoteAssembly, m_oAppObject.AppConfig.NewQuoteClass);
            }
            else if (m_oAppObject.AppConfig.NewQuoteContactDriven && allowContactWorkflow)
            {
                NewQuoteControl = new NewQuoteContactDriven();
            }
            
           else if (m_oAppObject.AppConfig.NewQuoteUseNoLoading || (m_oAppObject.AppConfig.NewQuoteUseNoLoadingForInternal && m_oAppObject.User.Manufacturer == true || AppObject.User.ValidateSecurity("NewQuoteUseNoLoading")))
            {
                NewQuoteControl = new DefaultNewQuoteNoLoading();
            }
            else
            {
                // Load the default new quote form
                NewQuoteControl = new DefaultNewQuote();
            }

            // Every chosen control must implement INewQuote; otherwise this cast throws and the
            // form cannot be built.
            NewQuoteInterface = (INewQuote.INewQuote)this.NewQuoteControl;

            NewQuoteInterface.LoadInitialList = m_oAppObject.AppConfig.LoadInitialList;
            // Subscribes to the control's request to open quotes; Dispose removes this handler
            // again.
            NewQuoteInterface.OpenQuote += NewQuote_OpenQuote;
            
            this.SuspendLayout();

            this.Controls.AddRange(new Control[] {
			   																this.NewQuoteControl});
            
            using (Graphics g = this.CreateGraphics())
            {
                // Only the width follows screen DPI; for example at 144 DPI the width is
                // 820*144/96 = 1230, while the height stays at 500.
                this.MinimumSize = new Size(System.Convert.ToInt32(820*g.DpiX/96), 500);
            }


            this.ResumeLayout(true);
            
            this.SuspendLayout();

            NewQuoteInterface.icon = m_oAppObject.AppConfig.ApplicationIconActual;
            NewQuoteInterface.Manufacturer = m_oAppObject.User.Manufacturer;
            NewQuoteInterface.RemoteDBConnection = m_oAppObject.AppConfig.SQLServerConnectionString;
            NewQuoteInterface.AppObject = AppObject;
            NewQuoteInterface.ProgrammingPoints = ProgrammingPoints;
            
            NewQuoteInterface.LockProjectAndQuote = LockProjectAndQuote;

            NewQuoteInterface.AppConfig = m_oAppObject.AppConfig;
            NewQuoteInterface.ApplicationPreferences = m_oAppObject.User.ApplicationPreferences;
            NewQuoteInterface.DataAccess = m_oAppObject.DataAccess;
            NewQuoteInterface.User = m_oAppObject.User;
            NewQuoteInterface.UserID = m_oAppObject.User.UserID;

            NewQuoteInterface.Projects = oALProjects;

            NewQuoteInterface.Quote = oQuote;
            m_oQuote = oQuote;
            m_GrabQuoteFromMe = false;
            NewQuoteInterface.Clients = new NameGUIDList();
            NewQuoteInterface.CanAddClient = m_oAppObject.AppConfig.CanAddNewClient;

            NewQuoteInterface.ProjectName = projectName;
            NewQuoteInterface.QuoteName = quoteName;
            NewQuoteInterface.CopyQuote = bCopyQuote;
            NewQuoteInterface.ClientID = ClientID;
            // The control supplies its own default button, so Enter triggers whatever that control
            // designates.
            this.AcceptButton = NewQuoteInterface.DefaultButton;

            if (NewQuoteInterface.chkDeletedCanceled != null)
            {
                NewQuoteInterface.chkDeletedCanceled.Text = AppObject.AppConfig.CopyLinesCheckBoxText;
            }
            NewQuoteInterface.ParentQuote = parentQuote;
            
			// 
			// NewQuoteControl
            // 
            this.NewQuoteControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.NewQuoteControl.Location = this.Location;
            this.NewQuoteControl.Name = "NewQuoteControl";
            this.NewQuoteControl.TabIndex = 1;
            // 

            if (CopyQuote)
            {
                this.Text = CenterpointQuoteControlsResources.Strings.CopyQuote;
            }
            // Fills any {0} placeholder in the current title, whether it came from configuration
            // or from the copy string, with the singular quote name.
            this.Text = string.Format(this.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            // A quote that started as a purchase order overrides every earlier title, including
            // the copy title.
            if (oQuote.StartedAsPO)
            {
                this.Text = "New Purchase Order";
            }

            // The control reports its preferred client size, and the window is sized to fit it
            // after the minimum size was set.
            this.ClientSize = NewQuoteInterface.IdealSize;

            this.ResumeLayout(true);
        }

        /// <summary>
        /// Scales the control.
        /// </summary>
        /// <param name="factor">The factor.</param>
        /// <param name="specified">The specified.</param>
        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            // Lets the shared helper scale any controls that base scaling does not reach.
            UIHelper.ScaleRemainingControls(this, factor);
        }

        public void NewQuote_OpenQuote(QuoteArchiveBaseList quotes, bool importQuote, bool useQuoteCache, bool importQuoteInfoOnly)
        {
            // With no subscriber, the control's request is silently dropped.
            if (this.OpenQuote != null)
            {
                OpenQuote(quotes, importQuote, useQuoteCache, importQuoteInfoOnly);
            }
        }

        public INewQuote.INewQuote QuoteInterface
        {
            get
            { return this.NewQuoteInterface; }
        }

        public bool SkipUserDialog
        {
            get
            { 
                // The only accessor here that tolerates a null interface; it returns false in that
                // case.
                return NewQuoteInterface != null && NewQuoteInterface.SkipUserDialog; 
            }
        }

        public string QuoteName
        {
            get { return NewQuoteInterface.QuoteName; }
            set { NewQuoteInterface.QuoteName = value; }
        }

        public string ProjectName
        {
            get { return NewQuoteInterface.ProjectName; }
            set { NewQuoteInterface.ProjectName = value; }
        }

        public Guid ClientID
        {
            get { return NewQuoteInterface.ClientID; }
            set { NewQuoteInterface.ClientID = value; }
        }

        public bool ValidateNewQuoteQuestions
        {
            get
            {
                // Only the two built-in control types carry this flag. Plugged-in and
                // contact-driven controls always read false here, and the setter ignores them.
                if (NewQuoteInterface is DefaultNewQuote)
                {
                    return ((DefaultNewQuote)NewQuoteInterface).ValidateNewQuoteQuestions;
                }
                if (NewQuoteInterface is DefaultNewQuoteNoLoading)
                {
                    return ((DefaultNewQuoteNoLoading)NewQuoteInterface).ValidateNewQuoteQuestions;
                }
                return false;
            }
            set
            {
                if (NewQuoteInterface is DefaultNewQuote)
                {
                    ((DefaultNewQuote)NewQuoteInterface).ValidateNewQuoteQuestions = value;
                }
                else if (NewQuoteInterface is DefaultNewQuoteNoLoading)
                {
                    ((DefaultNewQuoteNoLoading)NewQuoteInterface).ValidateNewQuoteQuestions = value;
                }
            }
        }

        public bool UseLatestPK
        {
            get
            { return NewQuoteInterface.UseLatestPK; }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                // Unhooks the forwarding handler so the control no longer references this form.
                this.NewQuoteInterface.OpenQuote -= new INewQuote.OnOpenQuote(NewQuote_OpenQuote);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormNewQuote));
            this.SuspendLayout();
            // 
            // FormNewQuote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "FormNewQuote";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormNewQuote_FormClosing);
            this.Load += new System.EventHandler(this.FormNewQuote_Load);
            this.ResumeLayout(false);

        }
        #endregion

        #region -- Reflection Loaded New Quote Form Controls --
        
        /// <summary>
        /// Creates the new quote control.
        /// </summary>
        /// <param name="AssemblyName">Name of the assembly.</param>
        /// <param name="ClassName">Name of the class.</param>
        private UserControl CreateNewQuoteControl(string AssemblyName, string ClassName)
        {
            UserControl retControl = null;

            // Assembly.Load throws if the assembly cannot be found, so the null branch only guards
            // the call.
            Assembly a = Assembly.Load(AssemblyName);
            if (a != null)
            {
                // The type lookup is case-sensitive. A missing class yields null and the exception
                // below; a class that is not a UserControl makes the cast throw.
                retControl = (UserControl) a.CreateInstance(ClassName, false);
                if (retControl == null)
                {
                    throw new System.ApplicationException(
                        "Could not create New Quote object " + AssemblyName + "." + ClassName);
                }
            }
            return retControl;
        }

        #endregion -- Reflection Loaded New Quote Form Controls --
        public clsQuotation Quote
        {
            get
            {
                // Until FormClosing runs, this is still the quote that was passed to the
                // constructor.
                return this.m_oQuote;
            }
        }
        public bool GrabQuoteFromMe
        {
            get
            {
                return this.m_GrabQuoteFromMe;
            }
        }

        private void FormNewQuote_Load(object sender, EventArgs e)
        {
            // Preloading is requested only in retail mode, only with PreloadQuoteControls enabled,
            // and only when a handler is attached.
            if (RunPreload != null && m_oAppObject != null && m_oAppObject.AppConfig != null && m_oAppObject.AppConfig.RunInRetailMode && m_oAppObject.AppConfig.PreloadQuoteControls)
            {
                RunPreload(m_oAppObject);
            }
        }
    
        private void FormNewQuote_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Captures the quote the control holds at close time, whether or not the user
            // confirmed.
            this.m_oQuote = this.NewQuoteInterface.Quote;
            this.m_GrabQuoteFromMe = true;
        }
    }
}
