namespace DorroTo.LineItemControl
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Media;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using WeltaRiaEditor.RuleBuilder.UI;

    /// <summary>
    /// Helper class for WPF
    /// </summary>
    public static class WPFHelper
    {
        /// <summary>
        /// Check whether or not if mouse is over a standard control types
        /// </summary>
        /// <param name="objectToCheck">the visual to check</param>
        /// <returns>True if mouse is over the standard control, false otherwise</returns>
        public static bool IsMouseOverStandardExcludedTypes(System.Windows.Media.Visual objectToCheck)
        {
            // Types match by exact runtime type, not by inheritance. A CheckBox or RadioButton
            // derives from ToggleButton but is not matched, and a plain TextBox is not matched
            // while WPFTextBox is.
            List<Type> types = new List<Type>();
            types.Add(typeof(ScrollBar));
            types.Add(typeof(ToggleButton));
            types.Add(typeof(WPFTextBox));

            return IsMouseOverType(objectToCheck, types);
        }

        /// <summary>
        /// Check whether or not if mouse is over a standard control types
        /// </summary>
        /// <param name="objectToCheck">the visual to check</param>
        /// <param name="Types">A list of standard control types</param>
        /// <returns>True if mouse is over the standard control, false otherwise</returns>
        public static bool IsMouseOverType(System.Windows.Media.Visual objectToCheck, List<Type> Types)
        {
            Point mousePos = MouseUtilities.GetMousePosition(objectToCheck);

            HitTestResult hitTest = VisualTreeHelper.HitTest(objectToCheck, mousePos);

            // No hit means nothing of objectToCheck is under the mouse, which counts as not over
            // any listed type.
            if (hitTest == null)
                return false;

            DependencyObject obj = hitTest.VisualHit;

            // An empty Types list always returns false after walking up to the root.
            while (obj != null)
            {
                foreach (Type type in Types)
                {
                    if (obj.GetType() == type)
                    {
                        return true;
                    }
                }

                // Content elements such as a Run are not visuals, and VisualTreeHelper.GetParent
                // throws on them, so the walk switches to the logical parent there.
                if (obj is Visual || obj is System.Windows.Media.Media3D.Visual3D)
                {
                    obj = VisualTreeHelper.GetParent(obj);
                }
                else 
                {
                    obj = LogicalTreeHelper.GetParent(obj);
                }
            }

            return false;
        }

        /// <summary>
        /// Find a child
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <param name="childName">the child name</param>
        /// <returns>The child</returns>
        public static T FindChild<T>(DependencyObject parent, string childName) where T : DependencyObject
        {
            // Searches depth-first over the visual tree only. A null or empty childName returns
            // the first child of type T. A child of type T whose Name differs is skipped without
            // searching beneath it. Returns null when nothing matches.
            if (parent == null) return null;

            T childControl = null;

            int childrenCount = VisualTreeHelper.GetChildrenCount(parent);

            for (int i = 0; i < childrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);

                if (child as T == null)
                {
                    childControl = FindChild<T>(child, childName);
                    if (childControl != null)
                        break;
                }
                else if (!string.IsNullOrEmpty(childName))
                {
                    var frameworkElement = child as FrameworkElement;
                    if (frameworkElement != null && frameworkElement.Name == childName)
                    {
                        childControl = (T)child;
                        break;
                    }
                }
                else
                {
                    childControl = (T)child;
                    break;
                }
            }

            return childControl;
        }

        /// <summary>
        /// Find the child
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <returns>The child at index</returns>
        public static T FindChild<T>(this DependencyObject parent) where T : DependencyObject
        {
            // Matches any child of type T, searching both visual and logical children.
            return parent.FindChild<T>(child => true);
        }

        /// <summary>
        /// Find the child
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <param name="predicate">The predicate to use a criteria of selection, example item => item.Name == "Some Name"</param>
        /// <returns>The child at index</returns>
        public static T FindChild<T>(this DependencyObject parent, Func<T, bool> predicate) where T : DependencyObject
        {
            // When nothing matches, First() throws InvalidOperationException; TryFindChild returns
            // false instead.
            return parent.FindChildren<T>(predicate).First();
        }

        /// <summary>
        /// Attempt to find a child
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <param name="foundChild">The child that will match if found</param>
        /// <returns>True if a child was found, false other wise</returns>
        public static bool TryFindChild<T>(this DependencyObject parent, out T foundChild) where T : DependencyObject
        {
            return parent.TryFindChild<T>(child => true, out foundChild);
        }

        /// <summary>
        /// Attempt to find a child
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <param name="predicate">The predicate to use a criteria of selection, example item => item.Name == "Some Name"</param>
        /// <param name="foundChild">The child that will match if found</param>
        /// <returns>True if a child was found, false other wise</returns>
        public static bool TryFindChild<T>(this DependencyObject parent, Func<T, bool> predicate, out T foundChild) where T : DependencyObject
        {
            foundChild = null;

            var children = parent.FindChildren<T>(predicate);

            if (children.Count() == 0)
            {
                return false;
            }

            foundChild = children.First();

            return true;
        }

        /// <summary>
        /// Find the child controls
        /// </summary>
        /// <typeparam name="T">Any type of dependencyobject</typeparam>
        /// <param name="parent">the dependency object</param>
        /// <param name="predicate">The predicate to use a criteria of selection, example item => item.Name == "Some Name"</param>
        /// <returns>The matched child controls or it's empty</returns>
        public static IEnumerable<T> FindChildren<T>(this DependencyObject parent, Func<T, bool> predicate) where T : DependencyObject
        {
            // Visual children are gathered first, then logical children not already listed, so
            // each child of this parent is visited once even when it is both. Results come lazily
            // in pre-order: a match is yielded before its own descendants, and the tree is walked
            // only as far as the caller enumerates.
            List<DependencyObject> children = new List<DependencyObject>();

            // Non-visual parents such as content elements have only logical children, and
            // VisualTreeHelper throws on them.
            if (parent is Visual || parent is System.Windows.Media.Media3D.Visual3D)
            {
                int childrenCount = VisualTreeHelper.GetChildrenCount(parent);
                for (int i = 0; i < childrenCount; i++)
                {
                    children.Add(VisualTreeHelper.GetChild(parent, i));
                }
            }

            children.AddRange(LogicalTreeHelper.GetChildren(parent).OfType<DependencyObject>().Where(item => !children.Contains(item)));

            foreach (DependencyObject child in children)
            {
                var matchFound = child as T;

                if (matchFound != null && predicate(matchFound))
                    yield return matchFound;

                foreach (var foundChild in child.FindChildren(predicate))
                    yield return foundChild;
            }
        }
    }
}
