/*
 * Wraps three buttons whose click handlers re-raise each click as a plain event (ClickSmaller,
 * ClickLarger or ClickLargest) with this control as sender, so a host subscribes here rather than
 * to the inner buttons. Five dependency properties hold the icon brushes and the show flags. They
 * are registered without metadata, so the flags read false and the brushes null until a host or
 * binding sets them, and no code here reacts when they change.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace WeltaRia.DECGraphic
{
    public partial class ExpanderButtonsControl : UserControl
    {
        /// <summary>
        /// Each of these three events is raised with an empty EventArgs, so a handler learns which
        /// size was asked for only from which event fired.
        /// </summary>
        public event EventHandler ClickSmaller;
        public event EventHandler ClickLarger;
        public event EventHandler ClickLargest;

        /// <summary>
        /// Registered with no default or change callback, so setting it only stores the value for
        /// whatever binds to it.
        /// </summary>
        public static readonly DependencyProperty IconStrokeProperty =
                                DependencyProperty.Register("IconStroke", typeof(System.Windows.Media.Brush), typeof(ExpanderButtonsControl));

        public static readonly DependencyProperty IconFillProperty =
                                DependencyProperty.Register("IconFill", typeof(System.Windows.Media.Brush), typeof(ExpanderButtonsControl));

        /// <summary>
        /// As a bool with no metadata, this flag and the two below read false until set.
        /// </summary>
        public static readonly DependencyProperty ShowLargestProperty =
                                DependencyProperty.Register("ShowLargest", typeof(bool), typeof(ExpanderButtonsControl));

        public static readonly DependencyProperty ShowLargerProperty =
                                DependencyProperty.Register("ShowLarger", typeof(bool), typeof(ExpanderButtonsControl));

        public static readonly DependencyProperty ShowSmallerProperty =
                                DependencyProperty.Register("ShowSmaller", typeof(bool), typeof(ExpanderButtonsControl));

        public ExpanderButtonsControl()
        {
            InitializeComponent();
        }

        public System.Windows.Media.Brush IconStroke
        {
            get
            {
                return (System.Windows.Media.Brush)this.GetValue(IconStrokeProperty);
            }
            set
            {
                this.SetValue(IconStrokeProperty, value);
            }
        }

        public System.Windows.Media.Brush IconFill
        {
            get
            {
                return (System.Windows.Media.Brush)this.GetValue(IconFillProperty);
            }
            set
            {
                this.SetValue(IconFillProperty, value);
            }
        }

        public bool ShowLargest
        {
            get
            {
                return (bool)this.GetValue(ShowLargestProperty);
            }
            set
            {
                this.SetValue(ShowLargestProperty, value);
            }
        }

        public bool ShowLarger
        {
            get
            {
                return (bool)this.GetValue(ShowLargerProperty);
            }
            set
            {
                this.SetValue(ShowLargerProperty, value);
            }
        }

        public bool ShowSmaller
        {
            get
            {
                return (bool)this.GetValue(ShowSmallerProperty);
            }
            set
            {
                this.SetValue(ShowSmallerProperty, value);
            }
        }

        /// <summary>
        /// The null check skips raising the event when nobody has subscribed, and the two handlers
        /// below follow the same pattern.
        /// </summary>
        private void buttonLarger_Click(object sender, RoutedEventArgs e)
        {
            if (ClickLarger != null)
            {
                ClickLarger(this, new System.EventArgs());
            }
        }

        private void buttonLargest_Click(object sender, RoutedEventArgs e)
        {
            if (ClickLargest != null)
            {
                ClickLargest(this, new System.EventArgs());
            }
        }

        private void buttonSmaller_Click(object sender, RoutedEventArgs e)
        {
            if (ClickSmaller != null)
            {
                ClickSmaller(this, new System.EventArgs());
            }
        }
    }
}
