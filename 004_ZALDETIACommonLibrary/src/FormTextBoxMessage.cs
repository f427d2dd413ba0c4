using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Summary description for TextBoxMessage.
    /// </summary>
    public class FormTextBoxMessage : Form
    {
        #region Member Variables

        /// <summary>
        /// Help provider for the form.
        /// </summary>
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// The help file is opened by F1 or the caption Help button. The topic is a path inside
        /// that file.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        #endregion
        #region Controls
        /// <summary>
        /// Panel for the form's buttons.
        /// </summary>
        private Panel pnlButtons;
        /// <summary>
        /// Panel for the form's message textbox.
        /// </summary>
        private Panel pnlMessage;
        /// <summary>
        /// Button to close the form.
        /// </summary>
        private Button btnClose;
        /// <summary>
        /// The message textbox.
        /// </summary>
        private RichTextBox rtbMessage;
        #endregion
        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        public FormTextBoxMessage()
        {
            InitializeComponent();

            // Create the HelpProvider
            hpHelpProvider = new HelpProvider();

            // Make the Help Button visible
            HelpButton = true;

            // Set HelpProvider properties
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // Associate this form to a help topic
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            // Topic opens the keyword as a topic path rather than searching the index. SetShowHelp
            // makes F1 use it.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }
        #endregion
        #region Public Methods

        /// <summary>
        /// Initialize the form from the message supplied.
        /// </summary>
        /// <param name="message">The message to display on the form.</param>
        /// <param name="title">The title for the form.</param>
        /// <param name="icon">The form icon.</param>
        public void Initialize(string message, string title, Icon icon)
        {
            this.Text = title;
            Icon = icon;
            // Any earlier text in the box is replaced.
            rtbMessage.Text = message;
        }

        /// <summary>
        /// Initialize the form with the specified message and dimensions.
        /// </summary>
        /// <param name="message">The message to display on the form.</param>
        /// <param name="title">The title for the form.</param>
        /// <param name="icon">The form icon.</param>
        /// <param name="width">The width of the form.</param>
        /// <param name="height">The height of the form.</param>
        public void Initialize(string message, string title, Icon icon, int width, int height)
        {
            Initialize(message, title, icon);
            // A size equal to the current one is left as it is.
            if (width != this.Width)
            {
                this.Width = width;
            }
            if (height != this.Height)
            {
                this.Height = height;
            }
        }

        /// <summary>
        /// Initialize the form from a file with the specified dimensions.
        /// </summary>
        /// <param name="filePath">The path to the file to load.</param>
        /// <param name="title">The title for the form.</param>
        /// <param name="icon">The form icon.</param>
        /// <param name="width">The width of the form.</param>
        /// <param name="height">The height of the form.</param>
        public bool InitializeFromFile(string filePath, string title,
            Icon icon, int width, int height)
        {
            bool success = false;

            // Set the initial text to empty before loading the file
            Initialize(string.Empty, title, icon, width, height);
            try
            {
                // Load the file into the rich text box
                rtbMessage.LoadFile(filePath);
                success = true;
            }
            catch (ArgumentException)
            {
                MessageBox.Show(UI.Strings.HelpFileFormatErrorMessage,
                    UI.Strings.FileLoadErrorTitle,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            catch (FileLoadException)
            {
                MessageBox.Show(UI.Strings.HelpFileLoadErrorMessage,
                    UI.Strings.FileLoadErrorTitle,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            catch (FileNotFoundException)
            {
                MessageBox.Show(UI.Strings.HelpFileNotFoundErrorMessage,
                    UI.Strings.FileNotFoundErrorTitle,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            catch (Exception)
            {
                MessageBox.Show(UI.Strings.HelpFileErrorMessage,
                    UI.Strings.FileErrorTitle,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
            return success;
        }
        #endregion
        #region Protected Methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is only created when the designer adds components to the form, so it may
            // be null.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Window Designer Generated Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(FormTextBoxMessage));
            this.pnlButtons = new Panel();
            this.btnClose = new Button();
            this.pnlMessage = new Panel();
            this.rtbMessage = new RichTextBox();
            this.pnlButtons.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // pnlMessage
            // 
            this.pnlMessage.Controls.Add(this.rtbMessage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Name = "pnlMessage";
            // 
            // rtbMessage
            // 
            resources.ApplyResources(this.rtbMessage, "rtbMessage");
            this.rtbMessage.Name = "rtbMessage";
            // 
            // FormTextBoxMessage
            // 
            this.AcceptButton = this.btnClose;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.pnlMessage);
            this.Controls.Add(this.pnlButtons);
            this.Name = "FormTextBoxMessage";
            this.ShowInTaskbar = false;
            this.pnlButtons.ResumeLayout(false);
            this.pnlMessage.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
