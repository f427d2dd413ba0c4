using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;


namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for GlobalChangeStatusDetailTextLine.xaml
    /// </summary>
    public partial class GlobalChangeStatusDetailTextLine : UserControl
    {


        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="BulletStyle">Bullet style</param>
        /// <param name="TextStyle">Text style</param>
        public GlobalChangeStatusDetailTextLine(Style BulletStyle, Style TextStyle)
        {
            InitializeComponent();

            // Styles are applied only once, at construction. Lines reused by SetDetail keep the
            // styles they were created with.
            this.elBullet.Style = BulletStyle;
            this.tbDetail.Style = TextStyle;
        }


        /// <summary>
        /// Text to set
        /// </summary>
        public string DetailText
        {
            set
            {
                // Write-only property. The text cannot be read back from this control.
                tbDetail.Text = value;
            }
        }


    }
}
