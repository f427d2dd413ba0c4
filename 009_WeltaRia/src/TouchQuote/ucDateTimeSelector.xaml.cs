/*
 * Builds a modal touch picker in which the user sets a date, and optionally a time, by scrolling
 * columns of option buttons, then accepts or cancels. The constructor styles the control and
 * registers one spinner component per column with a shared DateTimeSpinnerCommon. It then seeds
 * each column from the initial value and fills the columns with buttons between
 * BeginInitializeSpinnerControls and EndInitializeSpinnerControls. The first layout pass starts
 * the helper's timer, and every layout pass is forwarded to it. Accept or cancel runs CloseControl
 * once, which records the outcome and sets ResetEvent so a waiting caller can read UserAccepted
 * and DateSelected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Shapes;
using ZALDETIA.GeneralUI;
using System.Threading;
using ZALDETIA.CommonLibrary;
using System.Diagnostics;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.TouchQuote {
   /// <summary>
   /// Interaction logic for ucDateTimeSelector.xaml
   /// </summary>
   internal partial class ucDateTimeSelector : UserControl, IModalUserControl {
      /// <summary>
      /// Read by the constructor for minute rounding and for the minute spinner's step, so it is
      /// registered with a default of 15 minutes; zero would divide by zero there.
      /// </summary>
      public static DependencyProperty MinuteGranularityProperty = DependencyProperty.Register("MinuteGranularity", typeof(int), typeof(ucDateTimeSelector), new PropertyMetadata(15));
      /// <summary>
      /// Inclusive bounds of the year column, so it offers 41 years; IsValidDateForDateSelector
      /// checks dates against the same pair.
      /// </summary>
      private const int MIN_YEAR = 2000;
      private const int MAX_YEAR = 2040;
      private DateTimeSpinnerCommon m_oSpinnerCommon;
      /// <summary>
      /// Set by CloseControl; both click handlers check it, so a second accept or cancel does
      /// nothing.
      /// </summary>
      private bool FormIsFinished;
      private bool m_bIncludeTime;
      /// <summary>
      /// False until the first LayoutUpdated event; until then the timer has not been started and
      /// clicks outside the control are ignored.
      /// </summary>
      private bool m_bLayoutUpdated;

      #region IModalUserControl Implementation
      public bool UserAccepted { get; private set; }

      /// <summary>
      /// Rebuilds the value from each column's current value. The hour column holds 0 to 11 and the
      /// AM/PM column holds 0 or 12, so their sum is the 24-hour hour: the 12 button with PM gives
      /// 0 + 12 = 12 (noon), and with AM gives 0 (midnight).
      /// </summary>
      public DateTime DateSelected {
         get {
            DateTime retVal = new DateTime(m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Year].CurrentComponentValue,
                                           m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Month].CurrentComponentValue,
                                           m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Day].CurrentComponentValue);
            if (m_bIncludeTime) {
               retVal = retVal.AddHours(m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Hour].CurrentComponentValue +
                                        m_oSpinnerCommon.CurrentValues[SpinnerComponentType.AMPM].CurrentComponentValue);
               retVal = retVal.AddMinutes(m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Minute].CurrentComponentValue);
            }
            return retVal;
         }
      }
      /// <summary>
      /// Created unsignalled in the constructor and set only in CloseControl, so another thread can
      /// wait on it until the user finishes.
      /// </summary>
      public ManualResetEvent ResetEvent { get; private set; }

      public int MinuteGranularity {
         get { return (int)GetValue(MinuteGranularityProperty); }
         set { SetValue(MinuteGranularityProperty, value); }
      }
      public double? ExpandToHeightWidthRatio { get { return null; } }

      #endregion

      internal ucDateTimeSelector(bool IncludeTime, DateTime InitialDateValue, ResourceDictionary Styles, Stopwatch ApplicationStopwatch, object oSpinnerUIProperties) {
         InitializeComponent();
         ResetEvent = new ManualResetEvent(false);

         m_bIncludeTime = IncludeTime;

         Style = UIHelper.GetStyle(StyleTarget.UserControl, "DateTimeSelector", Styles);
         rectTop.Style = UIHelper.GetStyle(StyleTarget.Rectangle, "DateTimeSelectorAcceptCancel", Styles);
         Style btnStyle = UIHelper.GetStyle(StyleTarget.Button, "DateTimeSelectorAcceptCancel", Styles);
         ((FrameworkElement)btnAccept).Style = btnStyle;
         ((FrameworkElement)btnCancel).Style = btnStyle;
         spSpinners.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "DateTimeSpinners", Styles);
         Style btnDateTimeOptionStyle = UIHelper.GetStyle(StyleTarget.Button, "DateTimeOption", Styles);
         
         // Column order is Month, Day, Year, then Hour, Minute and AM/PM only when time is
         // included; the helper receives this list.
         List<SpinnerComponentType> SpinnerComponents = new List<SpinnerComponentType>();
         SpinnerComponents.Add(SpinnerComponentType.Month);
         SpinnerComponents.Add(SpinnerComponentType.Day);
         SpinnerComponents.Add(SpinnerComponentType.Year);
         if (m_bIncludeTime) {
            SpinnerComponents.Add(SpinnerComponentType.Hour);
            SpinnerComponents.Add(SpinnerComponentType.Minute);
            SpinnerComponents.Add(SpinnerComponentType.AMPM);
         }

         m_oSpinnerCommon = new DateTimeSpinnerCommon((SpinnerUIProperties)oSpinnerUIProperties, SpinnerComponents, ApplicationStopwatch, spSpinners, pathLine1, pathLine2, this);

         // DateTime.MinValue is replaced with the current local time, which is why
         // IsValidDateForDateSelector also accepts it.
         if (InitialDateValue == DateTime.MinValue) {
            InitialDateValue = DateTime.Now;
         }

         // Each column's component info is stored in CurrentValues before any buttons exist,
         // because the button loops below look it up there.
         m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Month] 
            = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.Month, InitialDateValue.Month, spSpinners, true);
         m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Day]
            = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.Day, InitialDateValue.Day, spSpinners, false);
         m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Year] 
            = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.Year, InitialDateValue.Year, spSpinners, false);

         if (m_bIncludeTime) {            
            // Splits the 24-hour value into a 12-hour dial position and an AM/PM offset. For 15
            // the remainder is 3 and the quotient 12; for 0 both are 0; for 12 the remainder is 0
            // and the quotient 12.
            int rjHour = InitialDateValue.Hour;
            int hrRemainder = rjHour % 12;
            int hrQuotient = rjHour - hrRemainder;
            int hrFixedUp = hrRemainder == 0 ? 12 : hrRemainder;

            int rjMinute = InitialDateValue.Minute;
            // Rounds the minute to the nearest multiple of MinuteGranularity, ties going down.
            // With granularity 15, minute 7 gives 0 and 8 gives 15; 53 gives 45, since 60 has
            // no matching minute button.
            int remainder = rjMinute % MinuteGranularity;
            if (remainder != 0) {
               int m1 = rjMinute - remainder;
               int m2 = m1 + MinuteGranularity;
               int difference1 = Math.Abs(m1 - rjMinute);
               int difference2 = Math.Abs(m2 - rjMinute);
               rjMinute = (difference1 <= difference2 || m2 > 59) ? m1 : m2;
            }

            m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Hour]
               = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.Hour, hrFixedUp % 12, spSpinners, false);
            m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Minute] 
               = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.Minute, rjMinute, spSpinners, false);
            m_oSpinnerCommon.CurrentValues[SpinnerComponentType.AMPM]
               = m_oSpinnerCommon.CreateSpinnerComponentInfo(SpinnerComponentType.AMPM, hrQuotient, spSpinners, false);
         }

         m_oSpinnerCommon.ValidateValue();

         m_oSpinnerCommon.BeginInitializeSpinnerControls();

         #region Month
         ControlTemplate ctSpinnerSelectionOptionTemplate = (ControlTemplate)SpinnerCommon.SharedSpinnerResources["ctSpinnerSelectionOption"];
         // "88" sizes the day, hour, minute and AM/PM buttons, "8888" the year buttons, and the
         // widest month name of the current culture the month buttons, so all buttons in a column
         // share one width.
         double spinnerControlWidthMonth = m_oSpinnerCommon.MeasureText("88", this);
         double spinnerControlWidthFullYear = m_oSpinnerCommon.MeasureText("8888", this);
         string[] monthNames = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.MonthNames;
         double spinnerControlWidthLongMonthName = 0;
         foreach (string str in monthNames) {
            spinnerControlWidthLongMonthName = Math.Max(m_oSpinnerCommon.MeasureText(str, this), spinnerControlWidthLongMonthName);
         }

         // i is a button's position within its column; CurrentSpinnerValue is the month number it
         // selects.
         int i = 0;
         int CurrentSpinnerValue = 1;

         SpinnerComponentInfo spMonth = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Month];
         for (int monthIndex = 0; monthIndex < monthNames.Length; monthIndex++) {
            string monthName = monthNames[monthIndex];
            // The culture's MonthNames array has 13 entries, the last empty in 12-month calendars;
            // skipping empty names keeps numbering at 1 to 12 with no blank button.
            if (!string.IsNullOrEmpty(monthName)) {
               spMonth.SP.Children.Add(
                  m_oSpinnerCommon.CreateOptionButton(
                     monthName, CurrentSpinnerValue, ctSpinnerSelectionOptionTemplate, spinnerControlWidthLongMonthName,
                     btnDateTimeOptionStyle, i, SpinnerComponentType.Month));
               CurrentSpinnerValue += 1;
               i += 1;
            }
         }
         #endregion

         #region Day
         i = 0;
         SpinnerComponentInfo spDay = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Day];
         // All 31 day buttons are created; those past the number of days in the current month are
         // collapsed rather than left out, and the space padding keeps single-digit labels two
         // characters wide.
         for (int j = 1; j <= 31; j++) {
            int maxDay = m_oSpinnerCommon.GetDaysInCurrentMonth();

            var oBtnDay = m_oSpinnerCommon.CreateOptionButton(j.ToString().PadLeft(2, ' '), j, ctSpinnerSelectionOptionTemplate, spinnerControlWidthMonth,
               btnDateTimeOptionStyle, i, SpinnerComponentType.Day);
            oBtnDay.Visibility = j > maxDay ? Visibility.Collapsed : Visibility.Visible;
            spDay.SP.Children.Add(oBtnDay);
            i += 1;
         }
         #endregion
         #region Year
         i = 0;
         SpinnerComponentInfo spYear = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Year];
         // One button per year from 2000 to 2040, valued with the year itself.
         for (int j = MIN_YEAR; j <= MAX_YEAR; j++) {
            spYear.SP.Children.Add(m_oSpinnerCommon.CreateOptionButton(j.ToString(), j, ctSpinnerSelectionOptionTemplate, 
               spinnerControlWidthFullYear, btnDateTimeOptionStyle, i, SpinnerComponentType.Year));
            i += 1;
         }
         #endregion

         if (m_bIncludeTime) {
            #region Hours
            i = 0;
            SpinnerComponentInfo spHour = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Hour];
            // Labels run 01 to 12 but values are j % 12, so the 12 button carries 0 and the column
            // spans 0 to 11.
            for (int j = 1; j <= 12; j++) {
               spHour.SP.Children.Add(m_oSpinnerCommon.CreateOptionButton(j.ToString().PadLeft(2, '0'), j % 12, ctSpinnerSelectionOptionTemplate, 
                  spinnerControlWidthMonth, btnDateTimeOptionStyle, i, SpinnerComponentType.Hour));
               i += 1;
            }
            #endregion
            #region Minutes
            i = 0;
            SpinnerComponentInfo spMinute = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.Minute];
            // One button per multiple of MinuteGranularity below 60: with 15 that is 00, 15, 30,
            // 45, and with 10 it is six buttons. The rounding above yields only minutes from this
            // set.
            for (int j = 0; j <= 59; j += MinuteGranularity) {
               spMinute.SP.Children.Add(m_oSpinnerCommon.CreateOptionButton(j.ToString().PadLeft(2, '0'), j, ctSpinnerSelectionOptionTemplate,
                  spinnerControlWidthMonth, btnDateTimeOptionStyle, i, SpinnerComponentType.Minute));
               i += 1;
            }
            #endregion
            #region AMPM
            SpinnerComponentInfo spAMPM = m_oSpinnerCommon.CurrentValues[SpinnerComponentType.AMPM];
            // AM and PM carry 0 and 12, the hour offsets DateSelected adds to the hour column.
            spAMPM.SP.Children.Add(m_oSpinnerCommon.CreateOptionButton("AM", 0, ctSpinnerSelectionOptionTemplate, 
               spinnerControlWidthMonth, btnDateTimeOptionStyle, 0, SpinnerComponentType.AMPM));
            spAMPM.SP.Children.Add(m_oSpinnerCommon.CreateOptionButton("PM", 12, ctSpinnerSelectionOptionTemplate, 
               spinnerControlWidthMonth, btnDateTimeOptionStyle, 1, SpinnerComponentType.AMPM));
            #endregion
         }

         m_oSpinnerCommon.EndInitializeSpinnerControls();
      }

      /// <summary>
      /// UserAccepted is assigned before ResetEvent is set, so a caller released by the event
      /// already sees the outcome.
      /// </summary>
      private void CloseControl(bool UserAccepted) {
         FormIsFinished = true;
         m_oSpinnerCommon.Finish();
         this.UserAccepted = UserAccepted;
         ResetEvent.Set();
      }

      private void btnCancel_Click(object sender, RoutedEventArgs e) {
         if (!FormIsFinished) {
            CloseControl(false);
         }
      }

      private void btnAccept_Click(object sender, RoutedEventArgs e) {
         if (!FormIsFinished) {
            // The helper's HandleAccept runs before CloseControl calls its Finish.
            m_oSpinnerCommon.HandleAccept();
            CloseControl(true);
         }
      }

      private void UserControl_LayoutUpdated(object sender, EventArgs e) {
         // The timer is started only on the first layout pass; every pass, the first included, is
         // then forwarded to HandleLayoutUpdated.
         if (!m_bLayoutUpdated) {
            m_bLayoutUpdated = true;
            m_oSpinnerCommon.InitiateTimer();
         }
         m_oSpinnerCommon.HandleLayoutUpdated();
      }

      public void HandleClickOutsideBounds() {
         if (m_bLayoutUpdated) { //A click outside the bounds of this control while it's loading is ignored
            // Treated as cancel; the null sender and args are not read by btnCancel_Click.
            btnCancel_Click(null, null);
         }
      }

      /// <summary>
      /// True for DateTime.MinValue, which the constructor replaces with the current time, and for
      /// any date whose year lies in the year column's 2000 to 2040; time of day is not checked.
      /// </summary>
      public static bool IsValidDateForDateSelector(DateTime Date) {
         if (Date == DateTime.MinValue || ((Date.Date.Year >= MIN_YEAR) && (Date.Date.Year <= MAX_YEAR))) {
            return true;
         }
         return false;
      }
   }
}
