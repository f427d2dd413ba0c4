/*
 * Declares a class-level attribute holding placement settings for a modal user control. It records
 * whether the control stays above the touch keyboard, its horizontal and vertical alignment within
 * its parent, and whether it aligns to one side horizontally. A class can carry it only once, and
 * subclasses do not inherit it.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.Windows;

    [AttributeUsage(AttributeTargets.Class, Inherited = false, AllowMultiple = false)]
    public sealed class TouchQuoteModalUserControlAttribute : Attribute
    {
        public bool KeepAboveTouchKeyboard
        {
            get;
            set;
        }

        public HorizontalAlignment HorizontalAlignmentWithinParent
        {
            get;
            set;
        }

        public VerticalAlignment VerticalAlignmentWithinParent
        {
            get;
            set;
        }

        public bool AlignToOneSideHorizontally
        {
            get;
            set;
        }

        /// <summary>
        /// Any property not named where the attribute is applied keeps these defaults. For example,
        /// setting only HorizontalAlignmentWithinParent to Stretch still leaves the control
        /// centered vertically.
        /// </summary>
        public TouchQuoteModalUserControlAttribute()
            : base()
        {
            this.KeepAboveTouchKeyboard = false;
            this.HorizontalAlignmentWithinParent = System.Windows.HorizontalAlignment.Center;
            this.VerticalAlignmentWithinParent = System.Windows.VerticalAlignment.Center;
            this.AlignToOneSideHorizontally = false;
        }
    }
}
