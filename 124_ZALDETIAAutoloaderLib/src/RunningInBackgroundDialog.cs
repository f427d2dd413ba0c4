/*
 * Dialog that lets the user either continue or ask a running background process to stop,
 * signalling that request with a file named Cancel in the application path. Clicking update-now
 * creates the file, then closes at once if the heartbeat file is missing or over 10 minutes old;
 * otherwise it starts the timer. Each tick checks the Cancel file and closes with OK once the file
 * is gone or stale.
 */
using System;
using System.Windows.Forms;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
  public partial class RunningInBackgroundDialog : Form
  {
    private string m_sAppPath;
    private string m_sWaitMessage = String.Empty;
    private string m_sWaitMessageProgress = String.Empty;
    private FileInfo m_fiWaitFile;
    private FileInfo m_fiHeartbeat;
    /// <summary>
    /// Counts timer ticks; with the 1000 ms interval, every 20th tick (about 20 seconds) clears the
    /// progress dots.
    /// </summary>
    private int m_iWaitCounter;

    public RunningInBackgroundDialog(string AppPath, FileInfo Heartbeat)
      : base()
    {
      InitializeComponent();
      m_sAppPath = AppPath;
      m_fiHeartbeat = Heartbeat;
    }

    private void StartWaiting()
    {
      lblProgress.Visible = true;
      m_iWaitCounter = 0;
      
      btnUpdateNow.Enabled = false;
      tmrWait.Enabled = true;
    }

    private void Cleanup()
    {
      try
      {
        if (m_fiWaitFile != null)
        {
          m_fiWaitFile.Refresh();
          if (m_fiWaitFile.Exists)
          {
            m_fiWaitFile.Delete();  
          }  
        }
      }
      catch
      {
      }
    }

    private void btnContinue_Click(object sender, EventArgs e)
    {
      DialogResult = DialogResult.Cancel;
    }

    private void btnUpdateNow_Click(object sender, EventArgs e)
    {
      m_fiWaitFile = new FileInfo(m_sAppPath + "\\Cancel");
      if (!m_fiWaitFile.Exists)
        m_fiWaitFile.Create().Close();

      if (m_fiHeartbeat != null)
        m_fiHeartbeat.Refresh();

      // A heartbeat last written 11 minutes ago counts as no live process, so the Cancel file is
      // removed and the dialog returns OK without waiting.
      if (m_fiHeartbeat == null || !m_fiHeartbeat.Exists ||
        (DateTime.Now.Subtract(m_fiHeartbeat.LastWriteTime).TotalMinutes > 10))
      {
        Cleanup();
        DialogResult = DialogResult.OK;
        return;
      }

      m_sWaitMessage = "Waiting for background process to cancel";
      StartWaiting();
    }

    private void tmrWait_Tick(object sender, EventArgs e)
    {
      m_iWaitCounter++;
      m_sWaitMessageProgress += ".";

      lblProgress.Text = m_sWaitMessage + m_sWaitMessageProgress;

      if (m_fiWaitFile != null)
        m_fiWaitFile.Refresh();

      // Nothing in the dialog deletes the Cancel file while waiting, so it keeps ticking until the
      // file disappears or its last write is over 10 minutes old.
      if (m_fiWaitFile == null || !m_fiWaitFile.Exists ||
          (DateTime.Now.Subtract(m_fiWaitFile.LastWriteTime).TotalMinutes > 10))
      {
        Cleanup();
        DialogResult = DialogResult.OK;
      }

      if (m_iWaitCounter % 20 == 0)
      {
        m_sWaitMessageProgress = String.Empty;
      }
    }
  }
}
