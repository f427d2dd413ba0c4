#region Using Directives

using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

#endregion


namespace ZALDETIA.CommonLibrary
{
  public partial class FormTextBoxMessage : Form
  {
    private HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

    public FormTextBoxMessage()
    {
      InitializeComponent();
      //attach help
      hpHelpProvider = new HelpProvider();
      // The caption help button only appears when the form has no minimize or maximize box.
      HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);
    } //constructor

    public void Initialize(string message, string title, Icon icon)
    {
      Text = title;
      Icon = icon;
      rtbMessage.Text = message;
    } //Initialize

    public void Initialize(string message, string title, Icon icon, int width, int height)
    {
      Initialize(message, title, icon);
      if(width != Width)
      {
        Width = width;
      }
      if(height != Height)
      {
        Height = height;
      }
    } //Initialize

    /// <summary>
    /// Attempt to load a file from the specified path and display its' contents
    /// </summary>
    /// <param name="filePath">Full path including file name of the file to load</param>
    /// <param name="title">Title for the form</param>
    /// <param name="icon">Icon for the form</param>
    /// <param name="width">Width to set the form</param>
    /// <param name="height">Height to set the form</param>
    /// <returns>True if the file was successfully loaded, false otherwise</returns>
    public bool InitializeFromFile(string filePath, string title, Icon icon, int width, int height)
    {
      //initialize the form then try to load the file
      bool loadSuccessful = false;
      // The title, icon and size are set and the box cleared before loading, so a failed load
      // leaves an empty box with the right caption.
      Initialize(string.Empty, title, icon, width, height);
      try
      {
        // LoadFile with only a path reads RTF; a file that is not RTF raises the ArgumentException
        // caught below.
        rtbMessage.LoadFile(filePath);
        loadSuccessful = true;
      }
      catch(ArgumentException)
      {
        MessageBox.Show(CommonLibraryResources.Strings.HelpFileFormatErrorMessage, CommonLibraryResources.Strings.FileLoadErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      catch(FileLoadException)
      {
        MessageBox.Show(CommonLibraryResources.Strings.HelpFileLoadErrorMessage, CommonLibraryResources.Strings.FileLoadErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      catch(FileNotFoundException)
      {
        MessageBox.Show(CommonLibraryResources.Strings.HelpFileNotFoundErrorMessage, CommonLibraryResources.Strings.FileNotFoundErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
      }
      catch(Exception)
      {
        // The catches run from most specific to general. Every failure shows a message and returns
        // false, and the caller decides whether to show the form.
        MessageBox.Show(CommonLibraryResources.Strings.HelpFileErrorMessage, CommonLibraryResources.Strings.FileErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      return loadSuccessful;
    } //InitializeFromFile
  } //class FormTextBoxMessage
} //namespace ZALDETIA.CommonLibrary
