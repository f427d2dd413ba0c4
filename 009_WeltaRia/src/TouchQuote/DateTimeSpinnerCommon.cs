// SpinnerCommon, SpinnerComponentInfo, DateTimeSpinnerCommon, used by ucDateTimeSelector. The date/time selector's
// columns: each component (month, day, year, hour, minute, AM/PM) is a vertical list of option buttons; tapping one
// makes it that component's value and marks it, and the day list follows the month and year. (There is no touch
// spinning: a tap selects.)
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Shapes;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// One ResourceDictionary with the option button template is shared by every caller for the
    /// lifetime of the process.
    /// </summary>
    internal static class SpinnerCommon
    {
        private static ResourceDictionary m_oSharedSpinnerResources;

        /// <summary>Holds "ctSpinnerSelectionOption", the option button's template: its content, centred.</summary>
        public static ResourceDictionary SharedSpinnerResources
        {
            get
            {
                // The template is parsed on the first read, and the same dictionary is returned
                // from then on.
                if (m_oSharedSpinnerResources == null)
                {
                    m_oSharedSpinnerResources = new ResourceDictionary();
                    // XamlReader.Parse returns object, so the cast throws if the markup's root is
                    // not a ControlTemplate. The template binds Background and Padding to the
                    // button, so styles that set them still take effect.
                    m_oSharedSpinnerResources["ctSpinnerSelectionOption"] = (ControlTemplate)XamlReader.Parse(
                        "<ControlTemplate xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\" TargetType=\"Button\">" +
                        "<Border Background=\"{TemplateBinding Background}\" Padding=\"{TemplateBinding Padding}\">" +
                        "<ContentPresenter HorizontalAlignment=\"Center\" VerticalAlignment=\"Center\"/></Border></ControlTemplate>");
                }
                return m_oSharedSpinnerResources;
            }
        }
    }

    /// <summary>One component's column: its value and the panel holding its option buttons.</summary>
    internal class SpinnerComponentInfo
    {
        public SpinnerComponentType ComponentType;
        /// <summary>
        /// This is matched by equality against the int each option button carries in its Tag.
        /// </summary>
        public int CurrentComponentValue;
        public StackPanel SP;
        public bool IsFirst;
    }

    /// <summary>
    /// A component takes part in day clamping, bold marking and column placement only once its info
    /// is in CurrentValues. CreateSpinnerComponentInfo returns an info but does not add it. The
    /// expected order is BeginInitializeSpinnerControls, then building and registering the columns,
    /// then EndInitializeSpinnerControls.
    /// </summary>
    internal class DateTimeSpinnerCommon
    {
        private readonly SpinnerUIProperties m_oUIProperties;
        private readonly List<SpinnerComponentType> m_lComponents;
        private readonly Panel m_oSpinnerHost;
        private readonly Line m_oLine1;
        private readonly Line m_oLine2;
        private readonly FrameworkElement m_oOwner;
        /// <summary>
        /// Once Finish sets this, option clicks no longer change any value.
        /// </summary>
        private bool m_bFinished;

        public Dictionary<SpinnerComponentType, SpinnerComponentInfo> CurrentValues { get; private set; }

        public DateTimeSpinnerCommon(SpinnerUIProperties UIProperties, List<SpinnerComponentType> Components, Stopwatch ApplicationStopwatch,
            Panel SpinnerHost, Line Line1, Line Line2, FrameworkElement Owner)
        {
            m_oUIProperties = UIProperties;
            m_lComponents = Components;
            m_oSpinnerHost = SpinnerHost;
            m_oLine1 = Line1;
            m_oLine2 = Line2;
            m_oOwner = Owner;
            CurrentValues = new Dictionary<SpinnerComponentType, SpinnerComponentInfo>();
        }

        public SpinnerComponentInfo CreateSpinnerComponentInfo(SpinnerComponentType ComponentType, int InitialValue, Panel Host, bool IsFirst)
        {
            var oPanel = new StackPanel { Orientation = Orientation.Vertical };
            // When UIProperties is null, the panel keeps the default zero margin.
            if (m_oUIProperties != null)
                oPanel.Margin = new Thickness(m_oUIProperties.SpinnerHorizontalMargin, 0, m_oUIProperties.SpinnerHorizontalMargin, 0);
            return new SpinnerComponentInfo { ComponentType = ComponentType, CurrentComponentValue = InitialValue, SP = oPanel, IsFirst = IsFirst };
        }

        /// <summary>Keeps the day within the chosen month.</summary>
        public void ValidateValue()
        {
            SpinnerComponentInfo day;
            // The day is clamped to the range from 1 to the month length. For example, day 31 in
            // month 2 of year 2023 becomes 28, and day 0 becomes 1. Without a Day component
            // nothing changes.
            if (CurrentValues.TryGetValue(SpinnerComponentType.Day, out day))
                day.CurrentComponentValue = Math.Max(1, Math.Min(day.CurrentComponentValue, GetDaysInCurrentMonth()));
        }

        public int GetDaysInCurrentMonth()
        {
            SpinnerComponentInfo month, year;
            // If either the month or the year column is missing, 31 is returned so no day is
            // hidden.
            if (!CurrentValues.TryGetValue(SpinnerComponentType.Month, out month) || !CurrentValues.TryGetValue(SpinnerComponentType.Year, out year))
                return 31;
            // The year is clamped to 1–9999 and the month to 1–12, because DateTime.DaysInMonth
            // throws outside those ranges. For example, month 0 of year 2024 is read as January
            // and gives 31.
            return DateTime.DaysInMonth(Math.Max(1, Math.Min(9999, year.CurrentComponentValue)), Math.Max(1, Math.Min(12, month.CurrentComponentValue)));
        }

        public void BeginInitializeSpinnerControls()
        {
            m_oSpinnerHost.Children.Clear();
        }

        /// <summary>Adds the columns in the order given and marks each component's value.</summary>
        public void EndInitializeSpinnerControls()
        {
            // Columns are placed in the order of m_lComponents, not dictionary order, and listed
            // components without an info are skipped. The Contains check is needed because WPF
            // rejects adding an element that is already a child.
            foreach (SpinnerComponentType type in m_lComponents)
            {
                SpinnerComponentInfo info;
                if (CurrentValues.TryGetValue(type, out info) && !m_oSpinnerHost.Children.Contains(info.SP))
                    m_oSpinnerHost.Children.Add(info.SP);
            }
            RefreshSelection();
        }

        public double MeasureText(string Text, FrameworkElement Element)
        {
            var control = Element as Control;
            var typeface = control != null ? new Typeface(control.FontFamily, control.FontStyle, control.FontWeight, control.FontStretch) : new Typeface("Segoe UI");
            // A positive SelectedFontSize wins; otherwise the control's font size is used, or 12
            // for a non-control element.
            double size = m_oUIProperties != null && m_oUIProperties.SelectedFontSize > 0 ? m_oUIProperties.SelectedFontSize : (control != null ? control.FontSize : 12);
            var text = new FormattedText(Text ?? string.Empty, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, typeface, size, Brushes.Black);
            // Padding is added on both sides. For example, text 30 wide with padding 4 measures
            // 38.
            return text.WidthIncludingTrailingWhitespace + (m_oUIProperties != null ? 2 * m_oUIProperties.SpinnerHorizontalPadding : 0);
        }

        public Button CreateOptionButton(string Text, int Value, ControlTemplate Template, double Width, Style ButtonStyle, int Index, SpinnerComponentType ComponentType)
        {
            var oButton = new Button { Content = Text, Tag = Value, Template = Template, Width = Width, Style = ButtonStyle };
            if (m_oUIProperties != null && m_oUIProperties.OptionHeight > 0)
                oButton.Height = m_oUIProperties.OptionHeight;
            oButton.Click += (s, e) =>
            {
                if (m_bFinished)
                    return;
                // The component must already be in CurrentValues when the button is clicked, since
                // the indexer throws otherwise.
                CurrentValues[ComponentType].CurrentComponentValue = Value;
                // Clamping comes before marking. If day 31 is chosen and April is then tapped, the
                // day becomes 30 before bold is applied, and the day-31 button is collapsed.
                ValidateValue();
                RefreshSelection();
            };
            return oButton;
        }

        /// <summary>Marks each column's chosen option and shows only the days of the chosen month.</summary>
        private void RefreshSelection()
        {
            // The month length is read once, after any clamping, and used for every day button.
            int days = GetDaysInCurrentMonth();
            foreach (SpinnerComponentInfo info in CurrentValues.Values)
            {
                foreach (UIElement child in info.SP.Children)
                {
                    var oButton = child as Button;
                    // Children that are not buttons, or whose Tag is not an int, keep their look.
                    if (oButton == null || !(oButton.Tag is int))
                        continue;
                    int value = (int)oButton.Tag;
                    oButton.FontWeight = value == info.CurrentComponentValue ? FontWeights.Bold : FontWeights.Normal;
                    if (info.ComponentType == SpinnerComponentType.Day)
                        oButton.Visibility = value > days ? Visibility.Collapsed : Visibility.Visible;
                }
            }
        }

        public void HandleAccept()
        {
            // Accepting only clamps the day; it does not refresh the marks or touch other
            // components.
            ValidateValue();
        }

        public void Finish()
        {
            m_bFinished = true;
        }

        public void InitiateTimer()
        {
        }

        public void HandleLayoutUpdated()
        {
        }
    }
}
