/*
 * Read-only summary of an ApplicationInstall showing its description, size in bytes and file name.
 * Yes and No close it with matching results, and NeverInstall reports the checkbox state to the
 * caller.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
	public partial class InstallNewApplication : Form
	{
        ApplicationInstall m_oApplicationInstall;

        public InstallNewApplication(ApplicationInstall applicationInstall)
		{
			InitializeComponent();
			m_oApplicationInstall = applicationInstall;
			Initialize();
		}

        public bool NeverInstall
        {
            get
            {
                return chkNeverInstall.Checked;
            }
        }

        private void Initialize()
        {
            txtDescription.Text = m_oApplicationInstall.Description;
            // The size is shown as a plain number followed by " bytes", with no unit scaling.
            txtFileSize.Text = m_oApplicationInstall.FileSize.ToString() + " bytes";
            txtFileName.Text = m_oApplicationInstall.FileName;
        }
    }
}
