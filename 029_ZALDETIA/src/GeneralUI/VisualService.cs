/*
 * Collects DPI and visual-tree helpers for WPF elements. The DPI methods read the device transform
 * of the element's PresentationSource and fall back to 1 when the element is not yet connected to
 * one. GetAncestor walks up and GetDescendant searches down the visual tree for the first element
 * of a requested type, each returning null when none matches. TextBlock line counts come from the
 * non-public LineCount property via reflection.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Reflection;

namespace ZALDETIA.GeneralUI
{
    public static class VisualService
    {
        /// <summary>
        /// 96 is the DPI at which one device-independent unit equals one pixel.
        /// </summary>
        public const double DPI_SCALING_FACTOR = 96;

        internal static double GetDpiFactor(this Visual target)
        {
            PresentationSource presentationSource = PresentationSource.FromVisual(target);

            if (presentationSource != null)
            {
                // Inverse of the horizontal scale: at 144 DPI M11 is 1.5, giving about 0.667,
                // which converts device pixels to device-independent units.
                return 1.0 / presentationSource.CompositionTarget.TransformToDevice.M11;
            }

            return 1.0d;
        }

        public static void GetDPIMultipliers(Visual target, out double x, out double y)
        {
            x = y = 1.0d;

            PresentationSource presentationSource = PresentationSource.FromVisual(target);

            if (presentationSource != null)
            {
                // Raw scales, e.g. 1.25 on both axes at 120 DPI.
                x = presentationSource.CompositionTarget.TransformToDevice.M11;
                y = presentationSource.CompositionTarget.TransformToDevice.M22;
            }
        }

        internal static T GetAncestor<T>(this DependencyObject target)
            where T : DependencyObject
        {
            DependencyObject parent = VisualTreeHelper.GetParent(target);

            if (parent is T)
            {
                return (T)parent;
            }
            else if (parent != null)
            {
                // Recurses upward until a T is found or the root's null parent ends the walk.
                return parent.GetAncestor<T>();
            }

            return default(T);
        }

        internal static T GetDescendant<T>(this DependencyObject target)
            where T : DependencyObject
        {
            int count = VisualTreeHelper.GetChildrenCount(target);

            if (count == 0)
            {
                return default(T);
            }

            // Depth-first: each child is tested, then its whole subtree is searched before the
            // next sibling, so the first match in that order wins.
            for (int i = 0; i < count; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(target, i);

                if (child is T)
                {
                    return (T)child;
                }
                else
                {
                    T descendant = child.GetDescendant<T>();

                    if (descendant != null)
                    {
                        return descendant;
                    }
                }
            }

            return default(T);
        }

        public static int GetTextBlockNumberOfLinesOfText(TextBlock tb)
        {
            // The property is looked up anew on each call.
            PropertyInfo pi = typeof(TextBlock).GetProperty("LineCount", BindingFlags.Instance | BindingFlags.NonPublic);
            return (int)pi.GetValue(tb, null);
        }
    }
}
