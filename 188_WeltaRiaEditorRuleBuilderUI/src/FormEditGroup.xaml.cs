/*
 * Dialog that asks for a group name. The caller reads GroupName after it closes: the typed text on
 * OK, null on Cancel. The window icon comes from saving a resource image as PNG to a memory stream
 * and decoding its first frame.
 */
using System.IO;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Drawing;
using WeltaRiaEditor.RuleBuilder.UI.Properties;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public partial class FormEditGroup : Window
    {
        public string GroupName { get; set; }

        public FormEditGroup()
        {
            InitializeComponent();

            Stream StrIcon = new MemoryStream();
            Properties.Resources.PPIcon.Save(StrIcon, System.Drawing.Imaging.ImageFormat.Png);
            // Rewind so the decoder reads the PNG from its start rather than the end just written.
            StrIcon.Position = 0;
            PngBitmapDecoder PngIconDec = new PngBitmapDecoder(StrIcon, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default);
            Icon = PngIconDec.Frames[0];
        }

        public FormEditGroup(string CurrentName)
            : this()
        {
            GroupName = CurrentName;
            txtGroupName.Text = GroupName;
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            GroupName = txtGroupName.Text;
            this.Close();
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Closing by the title bar skips this, so GroupName keeps its earlier value.
            GroupName = null;
            this.Close();
        }

    }
}
