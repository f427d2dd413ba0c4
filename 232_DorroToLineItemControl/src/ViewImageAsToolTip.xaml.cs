/*
 * Shows a bitmap as tooltip content. Callers pass the image through Initialize and set
 * ForceSoftwareMode before the control loads. Construction runs InitializeComponent under a static
 * lock shared by every instance, and the Loaded handler may switch the hosting window to
 * software-only rendering.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Windows.Media.Imaging;

namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Interaction logic for ViewImageAsToolTip.xaml
    /// </summary>
    public partial class ViewImageAsToolTip : UserControl
    {
        private static object ViewImageAsToolTipLock = new object();

        public ViewImageAsToolTip()
        {
            lock (ViewImageAsToolTipLock)
            {
                InitializeComponent();
            }

            //Ensure that the tooltip window is in software mode if this keeps getting screwed later.
            this.Loaded += (d, e) =>
            {
                if (ForceSoftwareMode)
                {
                    // The as cast gives null when the host is not an HwndTarget, and the check
                    // below skips that case.
                    System.Windows.Interop.HwndTarget target = PresentationSource.FromVisual(this).CompositionTarget as System.Windows.Interop.HwndTarget;
                    if (target != null)
                        target.RenderMode = System.Windows.Interop.RenderMode.SoftwareOnly;
                }
            };

        }

        public void Initialize(BitmapImage image)
        {
            displayImage.Source = image;
        }

        /// <summary>
        /// Write-only from outside; it is read only when Loaded fires.
        /// </summary>
        public bool ForceSoftwareMode { private get; set; }
    }
}
