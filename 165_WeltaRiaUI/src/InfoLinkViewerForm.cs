using ZALDETIA.CommonLibrary;
using System;
using System.IO;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Interop;

namespace WeltaRia.UI
{
  // The WPF window (the enclosing WeltaRia namespace has a Window class of its own).
  using Window = System.Windows.Window;
  public partial class InfoLinkViewerForm : Form
  {
    private HelpProvider hpHelpProvider;
    private static string HELP_FILE_NAME = "CenterPoint.chm";
    private static string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
    private System.Windows.Forms.IWin32Window m_oParent;
    public InfoLinkViewerForm(string InfoLinkURL)
    {
      InitializeComponent();
      //set the help file for the form
      this.hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);
      // The extension test is case-sensitive, so only lowercase image extensions go to
      // NavigateToFile.
      if (InfoLinkURL.EndsWith(".png") || InfoLinkURL.EndsWith(".jpg") || InfoLinkURL.EndsWith(".jpeg") || InfoLinkURL.EndsWith(".gif") || InfoLinkURL.EndsWith(".bmp"))
      {
        ctlParadigmWebView1.NavigateToFile(InfoLinkURL);
      }
      else
      {
        ctlParadigmWebView1.Navigate(InfoLinkURL);
      }

    }

    public static void LaunchInfoLinkViewerForm(string InfoLinkURL, WeltaRia.ParadigmPlusAppConfig ConfiguratorAppConfig, System.Windows.Forms.IWin32Window ParentForm, System.Drawing.Icon FormIcon, string ConfiguratorImagesPath, Window parentWindow)
    {
      //First we look to see if the path is relative to our ConfiguratorImagesPath.  If so then we expand it out to the fully qualified path:
      try
      {
        string strRelativePath = InfoLinkURL;
        // Leading slashes are stripped because Path.Combine returns the second path alone when it
        // is rooted, so "/img/a.png" would otherwise discard ConfiguratorImagesPath.
        while (!string.IsNullOrEmpty(strRelativePath) && (strRelativePath.StartsWith("/") || strRelativePath.StartsWith("\\")))
        {
          strRelativePath = strRelativePath.Substring(1, strRelativePath.Length - 1);
        }
        string strTestPath = Path.Combine(ConfiguratorImagesPath, strRelativePath);
        // The URL is replaced only when a file exists there; web links and unmatched paths pass
        // through unchanged, and any path error is swallowed by the catch below.
        if (File.Exists(strTestPath))
        {
          InfoLinkURL = strTestPath;
        }
      }
      catch { }
      //now that we have found the actual http:// or file://, let's move onto spawning the viewer:
      InfoLinkViewerForm frmInfoLinkForm = new InfoLinkViewerForm(InfoLinkURL);
      if (ConfiguratorAppConfig != null)
      {
        frmInfoLinkForm.Width = ConfiguratorAppConfig.InfoLinkPopUpWidth;
        frmInfoLinkForm.Height = ConfiguratorAppConfig.InfoLinkPopUpHeight;
        //Let's ensure that it appears in the center of the screen.  If don't set the StartPosition to Manual 
        //then the Form Width and Height (The 2 lines above) are the width of the form Minsize.  
        System.Drawing.Rectangle screen = Screen.FromPoint(frmInfoLinkForm.Location).Bounds;
        // Centres on the screen holding the form, e.g. screen width 1920 and form width 1000 give
        // a left of 460.
        int nLocationLeft = screen.Left + (screen.Width - frmInfoLinkForm.Width) / 2;
        int nLocationTop = screen.Top + (screen.Height - frmInfoLinkForm.Height) / 2;
        // A form larger than the screen gives a negative offset, so it is clamped to keep the
        // title bar reachable.
        if (nLocationLeft <= 0)
        {
          nLocationLeft = 0;
        }
        if (nLocationTop <= 0)
        {
          nLocationTop = 0;
        }
        frmInfoLinkForm.StartPosition = FormStartPosition.Manual;
        frmInfoLinkForm.Location = new System.Drawing.Point(nLocationLeft, nLocationTop);
      }
      frmInfoLinkForm.Icon = FormIcon;
      frmInfoLinkForm.m_oParent = ParentForm;
      frmInfoLinkForm.FormClosing += new FormClosingEventHandler(frmInfoLinkForm_FormClosing);
      if (parentWindow != null)
      {
        // Wrapping the WPF window's handle gives Show an IWin32Window owner.
        NativeWindow parent = new NativeWindow();
        parent.AssignHandle(new WindowInteropHelper(parentWindow).Handle);
        frmInfoLinkForm.Show(parent);
      }
      else
      {
        if (ParentForm != null)
        {
          frmInfoLinkForm.Show(ParentForm);
        }
        else
        {
          frmInfoLinkForm.Show();
        }
      }
    }


    private static void frmInfoLinkForm_FormClosing(object sender, FormClosingEventArgs e)
    {
      InfoLinkViewerForm senderForm = sender as InfoLinkViewerForm;
      if (senderForm != null)
      {
        senderForm.FormClosing -= frmInfoLinkForm_FormClosing;
        if (senderForm.m_oParent != null && senderForm.m_oParent is WinFormsWindowHandleWrapper)
        {
          Window parent = HwndSource.FromHwnd(senderForm.m_oParent.Handle).RootVisual as Window;
          if (parent != null)
          {
            // Setting Topmost on and then off brings the WPF parent to the front without leaving
            // it always on top.
            parent.Topmost = true;
            parent.Activate();
            parent.Topmost = false;
          }
        }
      }
    }

    private void tsbPrint_Click(object sender, EventArgs e)
    {
      this.ctlParadigmWebView1?.ShowPrintDialog();
    }
  }
}
