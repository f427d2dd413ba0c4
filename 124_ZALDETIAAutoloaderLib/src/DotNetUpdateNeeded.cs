/*
 * Dialog whose resource-loaded label has its [Replace] marker filled with the version text passed
 * in.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    public partial class DotNetUpdateNeeded : Form
    {
        public DotNetUpdateNeeded(String Version)
        {
            InitializeComponent();

            label1.Text = label1.Text.Replace("[Replace]", Version);
        }
    }
}
