/*
 * Asks the user whether to skip or run the autoloader and reports the choice as a bool, where true
 * means skip. The static entry points supply an owner form, creating a temporary one when none is
 * given. RunSkipAutoloaderDialogForOwner then shows either the dialog or, when running is not
 * allowed, a message box, marshalling onto the owner's thread when needed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.AutoloaderLib.Resources;

namespace ZALDETIA.AutoloaderLib
{
  public partial class SkipAutoloaderDialog : Form
  {
    #region Constructors
    public SkipAutoloaderDialog()
    {
      InitializeComponent();
    }
    #endregion

    #region Properties
    public bool SkipAutoloader
    {
      get { return _SkipAutoloader; }
    }

    /// <summary>
    /// Starts as true, so skip is the answer unless the run button is clicked. Both buttons carry
    /// DialogResult.OK, so each click sets this and then closes the dialog.
    /// </summary>
    private bool _SkipAutoloader = true;
    #endregion

    #region GUI Events
    private void butRunAutoloader_Click(object sender, EventArgs e)
    {
      _SkipAutoloader = false;
    }

    private void butSkipAutoloader_Click(object sender, EventArgs e)
    {
      _SkipAutoloader = true;
    }

    private void SkipAutoloaderDialog_Shown(object sender, EventArgs e)
    {
      butSkipAutoloader.Focus();
    }
    #endregion

    #region Public Methods
    public static bool RunSkipAutoloaderDialog(bool allowRunAutoloader)
    {
      return RunSkipAutoloaderDialog(allowRunAutoloader, null);
    }

    public static bool RunSkipAutoloaderDialog(bool allowRunAutoloader, Form owner)
    {
      if (owner == null)
      {
        #region no owner specified so we create and then free an owner form
        // The 1x1 temporary owner is shown topmost at a point derived from the virtual screen's
        // bottom and right edges plus 10. It is disposed when the using block ends after the
        // dialog returns.
        using (Form formOwner = new Form())
        {
          formOwner.Size = new Size(1, 1);
          formOwner.StartPosition = FormStartPosition.Manual;

          Rectangle rect = SystemInformation.VirtualScreen;
          formOwner.Location = new Point(rect.Bottom + 10, rect.Right + 10);
          formOwner.Show();
          formOwner.Focus();
          formOwner.BringToFront();
          formOwner.TopMost = true;

          return RunSkipAutoloaderDialogForOwner(allowRunAutoloader, formOwner, FormStartPosition.CenterScreen);
        }
        #endregion
      }

      return RunSkipAutoloaderDialogForOwner(allowRunAutoloader, owner, FormStartPosition.CenterParent);
    }

    private static bool RunSkipAutoloaderDialogForOwner(bool allowRunAutoloader, Form owner, FormStartPosition startPos)
    {
      bool bSkipAutoloader = true;

      if (allowRunAutoloader)
      {
        if (owner.InvokeRequired)
        {
          // Invoke is synchronous, so bSkipAutoloader is assigned on the owner's thread before
          // this method returns it.
          owner.Invoke(new MethodInvoker(() =>
          {
            SkipAutoloaderDialog dlg = new SkipAutoloaderDialog();
            dlg.StartPosition = startPos;
            dlg.ShowDialog(owner);
            bSkipAutoloader = dlg.SkipAutoloader;
            dlg.Dispose();
            dlg = null;
          }));
        }
        else
        {
          SkipAutoloaderDialog dlg = new SkipAutoloaderDialog();
          dlg.StartPosition = startPos;
          dlg.ShowDialog(owner);
          bSkipAutoloader = dlg.SkipAutoloader;
          dlg.Dispose();
          dlg = null;
        }
      }
      else
      {
        // When running is not allowed, only the message box is shown and the method returns the
        // initial true.
        if (owner.InvokeRequired)
        {
          owner.Invoke(new MethodInvoker(() =>
          {
            MessageBox.Show(owner, Strings.SkipAutoloaderIsSetToTrue, "AutoloaderManager.CheckForUpdates");
          }));
        }
        else
        {
          MessageBox.Show(owner, Strings.SkipAutoloaderIsSetToTrue, "AutoloaderManager.CheckForUpdates");
        }
      }

      return bSkipAutoloader;
    }
    #endregion
  }
}
