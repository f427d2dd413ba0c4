/*
 * Counts down on the download-now button and clicks it automatically at zero; the designer timer
 * ticks each second, and each tick rebuilds the label from the text saved at construction.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.Autoloader
{
    public partial class FormUpdatesAvailable : Form
    {
        private String m_sDownloadNowButtonText;
        private int m_iCountdownSeconds = 15;

        public FormUpdatesAvailable(int countdownSeconds)
        {
            InitializeComponent();

            // Zero or a negative count keeps the default of 15 seconds.
            if (countdownSeconds > 0)
                m_iCountdownSeconds = countdownSeconds;

            m_sDownloadNowButtonText = btnNow.Text;
            btnNow.Text += "  (" + m_iCountdownSeconds.ToString() + ")";
        }

        private void tmrTimer_Tick(object sender, EventArgs e)
        {
            m_iCountdownSeconds--;
            btnNow.Text = m_sDownloadNowButtonText + "  (" + m_iCountdownSeconds.ToString() + ")";
            // The click closes the dialog with DialogResult.OK, the result set on this button.
            if (m_iCountdownSeconds <= 0)
                btnNow.PerformClick();
        }
    }
}
