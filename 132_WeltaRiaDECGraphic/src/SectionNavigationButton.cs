/*
 * A WPF button for one step in a row of section navigation markers. Its dependency properties
 * carry the section name, its position relative to the current section, a completion flag, two
 * line brushes and a style for each drawn part. The class holds no logic: every member wraps
 * GetValue and SetValue. Every property is registered without metadata, so flags start false and
 * names, brushes and styles start null. The caller that builds the row must set the position flags
 * on each button, and the template reads them to decide which parts and colours to show.
 */
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    internal class SectionNavigationButton : Button
    {
        /// <summary>
        /// Each registered name must match its CLR wrapper's name so that XAML bindings and style
        /// setters resolve it.
        /// </summary>
        public static DependencyProperty SectionNameProperty = DependencyProperty.Register("SectionName", typeof(string), typeof(SectionNavigationButton));
        /// <summary>
        /// HasPrevious and HasNext describe a button's neighbours in the row, and nothing here
        /// computes them. In a three-section row, the first button gets HasPrevious false and
        /// HasNext true, the middle one gets both true, and the last gets only HasPrevious.
        /// </summary>
        public static DependencyProperty HasPreviousProperty = DependencyProperty.Register("HasPrevious", typeof(bool), typeof(SectionNavigationButton));
        public static DependencyProperty HasNextProperty = DependencyProperty.Register("HasNext", typeof(bool), typeof(SectionNavigationButton));
        /// <summary>
        /// IsCurrent, BeforeCurrent and AfterCurrent are separate flags with no coercion or
        /// callbacks, so nothing keeps exactly one of them true. The caller must set all three
        /// together, for example false, true, false for a section before the current one.
        /// </summary>
        public static DependencyProperty IsCurrentProperty = DependencyProperty.Register("IsCurrent", typeof(bool), typeof(SectionNavigationButton));
        public static DependencyProperty BeforeCurrentProperty = DependencyProperty.Register("BeforeCurrent", typeof(bool), typeof(SectionNavigationButton));
        public static DependencyProperty AfterCurrentProperty = DependencyProperty.Register("AfterCurrent", typeof(bool), typeof(SectionNavigationButton));
        /// <summary>
        /// IsCompleted is independent of the position flags, so a section after the current one can
        /// still be marked completed.
        /// </summary>
        public static DependencyProperty IsCompletedProperty = DependencyProperty.Register("IsCompleted", typeof(bool), typeof(SectionNavigationButton));
        /// <summary>
        /// Two brushes let the template colour the line on each side of the current section
        /// differently. Both stay null until assigned.
        /// </summary>
        public static DependencyProperty BeforeCurrentLineBrushProperty = DependencyProperty.Register("BeforeCurrentLineBrush", typeof(Brush), typeof(SectionNavigationButton));
        public static DependencyProperty AfterCurrentLineBrushProperty = DependencyProperty.Register("AfterCurrentLineBrush", typeof(Brush), typeof(SectionNavigationButton));
        /// <summary>
        /// These style properties cover each drawn part: the text, its border, the line, the outer
        /// ellipse and its left and right paths, the inner ellipse and the bottom grid. All are
        /// null until set, and a null Style leaves that part with its default look.
        /// </summary>
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty TextBorderStyleProperty = DependencyProperty.Register("TextBorderStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty LineStyleProperty = DependencyProperty.Register("LineStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty OuterEllipseStyleProperty = DependencyProperty.Register("OuterEllipseStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty OuterEllipseLeftPathStyleProperty = DependencyProperty.Register("OuterEllipseLeftPathStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty OuterEllipseRightPathStyleProperty = DependencyProperty.Register("OuterEllipseRightPathStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty InnerEllipseStyleProperty = DependencyProperty.Register("InnerEllipseStyle", typeof(Style), typeof(SectionNavigationButton));
        public static DependencyProperty BottomGridStyleProperty = DependencyProperty.Register("BottomGridStyle", typeof(Style), typeof(SectionNavigationButton));

        public string SectionName
        {
            get
            {
                return (string)this.GetValue(SectionNameProperty);
            }
            set
            {
                this.SetValue(SectionNameProperty, value);
            }
        }

        /// <summary>
        /// Bindings and triggers write through SetValue directly and skip these wrappers, so any
        /// check added to a setter would not run for bound values.
        /// </summary>
        public bool HasPrevious
        {
            get
            {
                return (bool)this.GetValue(HasPreviousProperty);
            }
            set
            {
                this.SetValue(HasPreviousProperty, value);
            }
        }

        public bool HasNext
        {
            get
            {
                return (bool)this.GetValue(HasNextProperty);
            }
            set
            {
                this.SetValue(HasNextProperty, value);
            }
        }

        public bool IsCurrent
        {
            get
            {
                return (bool)this.GetValue(IsCurrentProperty);
            }
            set
            {
                this.SetValue(IsCurrentProperty, value);
            }
        }
        public bool BeforeCurrent
        {
            get
            {
                return (bool)this.GetValue(BeforeCurrentProperty);
            }
            set
            {
                this.SetValue(BeforeCurrentProperty, value);
            }
        }
        public bool AfterCurrent
        {
            get
            {
                return (bool)this.GetValue(AfterCurrentProperty);
            }
            set
            {
                this.SetValue(AfterCurrentProperty, value);
            }
        }
        public bool IsCompleted
        {
            get
            {
                return (bool)this.GetValue(IsCompletedProperty);
            }
            set
            {
                this.SetValue(IsCompletedProperty, value);
            }
        }

        /// <summary>
        /// A change to either brush reaches the UI only through bindings in the template; no code
        /// here redraws anything.
        /// </summary>
        public Brush BeforeCurrentLineBrush
        {
            get
            {
                return (Brush)this.GetValue(BeforeCurrentLineBrushProperty);
            }
            set
            {
                this.SetValue(BeforeCurrentLineBrushProperty, value);
            }
        }
        public Brush AfterCurrentLineBrush
        {
            get
            {
                return (Brush)this.GetValue(AfterCurrentLineBrushProperty);
            }
            set
            {
                this.SetValue(AfterCurrentLineBrushProperty, value);
            }
        }
        public Style TextStyle
        {
            get
            {
                return (Style)this.GetValue(TextStyleProperty);
            }
            set
            {
                this.SetValue(TextStyleProperty, value);
            }
        }
        public Style TextBorderStyle
        {
            get
            {
                return (Style)this.GetValue(TextBorderStyleProperty);
            }
            set
            {
                this.SetValue(TextBorderStyleProperty, value);
            }
        }
        public Style LineStyle
        {
            get
            {
                return (Style)this.GetValue(LineStyleProperty);
            }
            set
            {
                this.SetValue(LineStyleProperty, value);
            }
        }
        public Style OuterEllipseStyle
        {
            get
            {
                return (Style)this.GetValue(OuterEllipseStyleProperty);
            }
            set
            {
                this.SetValue(OuterEllipseStyleProperty, value);
            }
        }
        public Style OuterEllipseLeftPathStyle
        {
            get
            {
                return (Style)this.GetValue(OuterEllipseLeftPathStyleProperty);
            }
            set
            {
                this.SetValue(OuterEllipseLeftPathStyleProperty, value);
            }
        }
        public Style OuterEllipseRightPathStyle
        {
            get
            {
                return (Style)this.GetValue(OuterEllipseRightPathStyleProperty);
            }
            set
            {
                this.SetValue(OuterEllipseRightPathStyleProperty, value);
            }
        }
        public Style InnerEllipseStyle
        {
            get
            {
                return (Style)this.GetValue(InnerEllipseStyleProperty);
            }
            set
            {
                this.SetValue(InnerEllipseStyleProperty, value);
            }
        }
        /// <summary>
        /// Like the other part styles, this one has no default and no callback. Setting it after
        /// the template loads still reaches whatever part binds to it.
        /// </summary>
        public Style BottomGridStyle
        {
            get
            {
                return (Style)this.GetValue(BottomGridStyleProperty);
            }
            set
            {
                this.SetValue(BottomGridStyleProperty, value);
            }
        }
    }
}
