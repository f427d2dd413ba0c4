using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace WeltaRia.UI
{
    /// <summary>
    /// WPF class (user control) that represents a tree view control which supports additional features (Windows forms tree
    /// view does not have these features)
    /// </summary>
    /// <remarks>
    /// Note that a user control is created from this class instead of a window class, because we would like to load 
    /// the class dynamically (when needed) into WindowsFormsHost. (You can not do that with WPF window classes.)
    /// In order to reach the tree view from other code, use the BaseTreeViewControl property.
    /// </remarks>
    public partial class TreeViewExtendedWPF : UserControl
    {
        /// <summary>
        /// Constructor (default)
        /// </summary>
        public TreeViewExtendedWPF()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Property of tree view control
        /// </summary>
        public TreeView BaseTreeViewControl
        {
            // Lets hosting code reach the TreeView named in the XAML.
            get { return this.BaseTreeView; }
        }
    }

    /// <summary>
    /// Class that defines additional custom conversion, Elements that are bound to a instance of this class will be able 
    /// to load images
    /// </summary>
    /// <remarks>The semantic of this class:
    /// 
    ///                    To Load the image object for the WPF control (Convert)       
    /// .NET Bitmap -------------------------------------------------------------> Image Source
    /// WeltaRia.Data.TreeNodeData.TreeIcon                                  System.Windows.Media.ImageSource
    /// </remarks>
    public class ImageSourceConverter : IValueConverter
    {
        /// <summary>
        /// Method that defines custom logic that is executed right before the data from source object (WeltaRia.Data.TreeNodeData) 
        /// displayed in the target object (System.Windows.Media.ImageSource in an Image object)
        /// </summary>
        /// <param name="value">The tree view item whose Tag holds the source object</param>
        /// <param name="targetType">The type of destination control (this is the target type where this converter is assinged in the XAML code)</param>
        /// <param name="parameter">User defined (not used)</param>
        /// <param name="culture">The culture of the current thread (not used)</param>
        /// <returns></returns>
        /// <remarks>This method will be called by the WPF  system when required, example. tree view  want the image from the source object</remarks>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Get the data within the TreeViewItem in WPF treeview control (the view model)
            object treeNodeDataObj = ((TreeViewItem)value).Tag;
                        
            // value must be a TreeViewItem, or the cast above throws.
            System.Windows.Media.ImageSource imageSource = null;
            // A missing tag, a tag of another type, or a node without an icon gives no image.
            if (treeNodeDataObj != null && treeNodeDataObj is WeltaRia.Data.TreeNodeData)
            {
                WeltaRia.Data.TreeNodeData treeNodeData = (WeltaRia.Data.TreeNodeData)treeNodeDataObj;
                if (treeNodeData.TreeIcon == null)
                {
                    imageSource = null;
                }
                else
                {
                    // For .NET bitmaps, this convertion is the right approach to
                    // create WPF image sources
                    System.IO.MemoryStream memStream = new System.IO.MemoryStream();
                    // The System.Drawing bitmap is re-encoded as PNG in memory so that WPF can
                    // decode it.
                    treeNodeData.TreeIcon.Save(memStream, System.Drawing.Imaging.ImageFormat.Png);
                    // The stream is rewound so the decoder reads from the first byte.
                    memStream.Seek(0, System.IO.SeekOrigin.Begin);
                    // The first decoded frame becomes the image source.
                    imageSource = new System.Windows.Media.Imaging.PngBitmapDecoder(memStream, System.Windows.Media.Imaging.BitmapCreateOptions.None, System.Windows.Media.Imaging.BitmapCacheOption.Default).Frames[0];
                }
            }
            return imageSource;
        }

        /// <summary>
        /// Converting an image back to the source object is not supported.
        /// </summary>
        /// <param name="value">The target object in the 'external' format</param>
        /// <param name="targetType">The type of source control</param>
        /// <param name="parameter">User defined (not used)</param>
        /// <param name="culture">The culture of the current thread (not used)</param>
        /// <returns></returns>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            //tree icons are only displayed, never edited
            throw new NotSupportedException();
        }
    }
}
