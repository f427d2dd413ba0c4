/*
 * Modal number prompt with an on-screen keypad for whole numbers, decimals or fractions. The
 * constructor chooses a style dictionary, styles the controls and enables only the keys the mode
 * allows. Keypad clicks and typing edit txtNumber, and its TextChanged handler enables OK only
 * while CurrentTextIsValid passes. OK, Enter, Cancel and an outside click all end in FinishForm,
 * which records Number once and signals ResetEvent so a waiting caller can read Number or the raw
 * Value.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using ZALDETIA.GeneralUI;
using System.Reflection;
using System.Windows.Media.Animation;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using System.Xml;
using System.Windows.Markup;

namespace WeltaRia.TouchQuote
{
    [TouchQuoteModalUserControl(AlignToOneSideHorizontally = true)]
    public partial class ucPromptNumber : UserControl, IModalUserControl
    {
        /// <summary>
        /// Created unsignaled in the constructor and set only by FinishForm, whose guard lets it
        /// fire once; a caller can wait on it for the prompt to close.
        /// </summary>
        public ManualResetEvent ResetEvent { get; private set; }
        /// <summary>
        /// Set on the first Loaded event; until then an outside click does not cancel the prompt.
        /// </summary>
        private bool HasBeenLoaded = false;
        public double? ExpandToHeightWidthRatio { get { return null; } }

        private bool AllowFloat;
        private bool AllowFraction;
        /// <summary>
        /// Result of the prompt: the parsed positive value on OK, or null on cancel, outside click
        /// or text that does not parse.
        /// </summary>
        public float? Number;
        /// <summary>
        /// Once true, further OK, cancel, outside-click and Enter input is ignored.
        /// </summary>
        public bool FormIsFinished = false;

        /// <summary>
        /// Gets the Value
        /// </summary>
        public string Value
        {
            get
            {
                return txtNumber.Text;
            }
        }

        public ucPromptNumber(ResourceDictionary inputStyles, string PromptText, string InitialValue, bool AllowFloat, bool ReadOnly, bool allowFraction)
        {
            this.InitializeComponent();

            // Styles fall back in order: the passed dictionary, then PreloadedStyles, then one
            // built from the encrypted style files.
            ResourceDictionary styles = inputStyles;
            if (styles == null)
                styles = PreloadedStyles;

            if (styles == null)
                styles = EnsureStyleDictionaryBuilt("4DBDFB");

            ResetEvent = new ManualResetEvent(false);
            this.AllowFloat = AllowFloat;
            this.AllowFraction = allowFraction;
            btnDecimalSeparator.ButtonText = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            // The separator key's text follows the current culture, for example a comma where the
            // culture uses one; slash and space are fraction-only.
            btnDecimalSeparator.IsEnabled = (AllowFloat || allowFraction);
            btnSlash.IsEnabled = allowFraction;
            btnSpace.IsEnabled = allowFraction;

            txtNumber.Style = UIHelper.GetStyle(StyleTarget.TextBoxStyle, "NumericPrompt", styles);
            // Whole numbers are capped at two characters and decimals or fractions at twelve;
            // HandleNewText applies the same cap to keypad input.
            txtNumber.MaxLength = (AllowFloat || allowFraction) ? 12 : 2;
            
            this.Style = UIHelper.GetStyle(StyleTarget.UserControlStyle, "NumericPrompt", styles);

            tbNumberPrompt.Style = UIHelper.GetStyle(StyleTarget.TextBlockStyle, "DialogPrompt", styles);
            btnNumberCancel.Style = UIHelper.GetStyle(StyleTarget.ButtonStyle, ReadOnly ? "XClose" : "XCancel", styles);
            btnNumberOK.Style = UIHelper.GetStyle(StyleTarget.ButtonStyle, "Checkmark", styles);
            btnNumberOK.Visibility = ReadOnly ? Visibility.Collapsed : Visibility.Visible;

            grdKeypad.Style = UIHelper.GetStyle(StyleTarget.GridStyle, "NumericKeypad", styles);

            Style keypadButtonStyle = UIHelper.GetStyle(StyleTarget.ButtonStyle, "KeypadButton", styles);
            Style keypadButtonSpaceStyle = UIHelper.GetStyle(StyleTarget.ButtonStyle, "KeypadButtonSpace", styles);

            // Every child of grdKeypad must be a SolidColorRectangularWPFButton, or this cast
            // throws InvalidCastException.
            foreach (SolidColorRectangularWPFButton button in grdKeypad.Children)
            {
                if (button.Name == "btnSpace")
                    button.Style = keypadButtonSpaceStyle;
                else
                    button.Style = keypadButtonStyle;

                // Remove outside margins of buttons between the edge of the keypad grid and any buttons there
                int intColumn = Grid.GetColumn(button);
                int intRow = Grid.GetRow(button);
                double marginLeft = button.Margin.Left;
                double marginTop = button.Margin.Top;
                double marginRight = button.Margin.Right;
                double marginBottom = button.Margin.Bottom;
                // Only the first column loses its left margin and the first row its top margin, so
                // a margin of 2 on all sides at row 0, column 0 becomes (0, 0, 2, 2).
                if (intColumn == 0)
                    marginLeft = 0;
                if (intRow == 0)
                    marginTop = 0;

                button.Margin = new Thickness(marginLeft, marginTop, marginRight, marginBottom);
            }

            tbNumberPrompt.Text = PromptText;
            txtNumber.IsReadOnly = ReadOnly;
            txtNumber.Text = InitialValue;
            // Called directly so OK's enabled state reflects InitialValue before any edit.
            txtNumber_TextChanged(null, null);
            // Selecting a prefilled value lets the first key press replace it.
            if (!string.IsNullOrEmpty(InitialValue) && !ReadOnly)
                txtNumber.SelectAll();

            if (!btnDecimalSeparator.IsEnabled)
                btnDecimalSeparator.Opacity = .5;
            if (!btnSlash.IsEnabled)
                btnSlash.Opacity = .5;
            if (!btnSpace.IsEnabled)
                btnSpace.Opacity = .5;
        }

        /// <summary>
        /// Stores preloaded styles to ensure speedy load up time when ucPromptNumber is opened.
        /// </summary>
        public static ResourceDictionary PreloadedStyles { get; set; }

        private ResourceDictionary EnsureStyleDictionaryBuilt(string TitleBarColor)
        {
            // IsTablet is true when the high word of the rendering tier equals 2; it picks the
            // style variant and the override file below.
            bool IsTablet = RenderCapability.Tier >> 16 == 2;
            string strPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string strAssemblyPath = strPath;
            Encryption en = new Encryption();
            string strStyle = en.Decrypt(Path.Combine(strPath, "WPFAssessmentLineItemControlStyleDictionary.enc")) + Environment.NewLine;
            strStyle = TouchQuoteWPFShared.ProcessTouchQuoteStandardStyleSheet(strStyle, IsTablet, TitleBarColor);
            string strOverridesPath = Path.Combine(strAssemblyPath, "CustomWPFAssessmentLineItemControlStyleDictionary.enc");
            string strOverridesPathCompleteSoftware = Path.Combine(strAssemblyPath, "CustomWPFAssessmentLineItemControlStyleDictionarySoftwareMode.enc");
            string strOverridesPathCompleteSoftwareHardware = Path.Combine(strAssemblyPath, "CustomWPFAssessmentLineItemControlStyleDictionarySoftwareModeForHardware.enc");
            string strActualPath = null;

            // At most one override file is used, checked in this order: the hardware variant (only
            // when IsTablet), the software variant, then the plain custom file.
            if (IsTablet && File.Exists(strOverridesPathCompleteSoftwareHardware))
                strActualPath = strOverridesPathCompleteSoftwareHardware;
            else if (File.Exists(strOverridesPathCompleteSoftware))
                strActualPath = strOverridesPathCompleteSoftware;
            else if (File.Exists(strOverridesPath))
                strActualPath = strOverridesPath;

            if (!string.IsNullOrEmpty(strActualPath))
            {
                string strOverrides = en.Decrypt(strActualPath);
                // Overrides go just before the last closing ResourceDictionary tag so their
                // entries join the same dictionary; without that tag LastIndexOf gives -1 and
                // Insert throws.
                int ind = strStyle.LastIndexOf("</ResourceDictionary>");
                strStyle = strStyle.Insert(ind, strOverrides);
            }

            StringReader sr = new StringReader(strStyle);
            XmlReader xr = XmlReader.Create(sr);
            // The merged XAML text is parsed into a ResourceDictionary; malformed override text
            // makes XamlReader throw here.
            return (ResourceDictionary)XamlReader.Load(xr);
        }

        private void txtNumber_TextChanged(object sender, TextChangedEventArgs e)
        {
            btnNumberOK.IsEnabled = CurrentTextIsValid();
        }

        private void txtNumber_KeyDown(object sender, KeyEventArgs e)
        {
            if (FormIsFinished)
                return;

            if (brdNumber.Visibility == Visibility.Visible)
            {
                if (e.Key == Key.Return || e.Key == Key.Enter)
                {
                    // With fractions allowed, Enter always submits, even when CurrentValue cannot
                    // parse the text.
                    if (AllowFraction || CurrentTextIsValid())
                        btnNumberOK_Click(null, null);
                }
            }
        }

        private bool CurrentTextIsValid()
        {
            if (AllowFraction)
                return true; // Any entry is acceptable; we'll try and come up with an external number to it

            // Otherwise text is valid only when CurrentValue yields a positive number.
            return (CurrentValue() != null);
        }

        /// <summary>
        /// Parses with the current culture, as a float when AllowFloat and otherwise as an int.
        /// Zero, negative or unparseable text gives null, so "0" and "-3" give null, as does "2.5"
        /// without AllowFloat and "1 1/2" in fraction mode.
        /// </summary>
        private float? CurrentValue()
        {
            float? Result = null;
            string NumberAsText = txtNumber.Text;

            if (AllowFloat)
            {
                float floatVal;
                if (float.TryParse(NumberAsText, out floatVal) && floatVal > 0)
                    Result = floatVal;
            }
            else
            {
                int intVal;
                if (int.TryParse(NumberAsText, out intVal) && intVal > 0)
                    Result = intVal;
            }
            return Result;
        }

        private void btnNumberOK_Click(object sender, RoutedEventArgs e)
        {
            FinishForm(CurrentValue());
        }

        private void btnNumberCancel_Click(object sender, RoutedEventArgs e)
        {
            // FinishForm runs first, so Number is already null when the text is cleared, and Value
            // then reads empty.
            FinishForm(null);
            txtNumber.Text = string.Empty;
        }

        private void FinishForm(float? Number)
        {
            // Only the first call records Number, hides the touch keyboard and signals ResetEvent;
            // repeated OK, cancel or outside clicks do nothing.
            if (!FormIsFinished)
            {
                FormIsFinished = true;
                this.Number = Number;
                UIHelper.HideTouchKeyboard();
                ResetEvent.Set();
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (!HasBeenLoaded)
            {
                HasBeenLoaded = true;
                Keyboard.Focus(txtNumber);
            }
        }

        private void btnKeypad_Click(object sender, RoutedEventArgs e)
        {
            // Each keypad button's ButtonText is the text it inserts at the caret.
            GenericWPFButton Button = (GenericWPFButton)sender;

            HandleNewText(Button.ButtonText, false);
        }

        /// <summary>
        /// Handles processing of new text (e.g. from the virtual keypad being clicked).
        /// </summary>
        private void HandleNewText(string newText, bool delete)
        {
            // Rebuilds the text as prefix + new text + suffix, where the suffix skips any
            // selection so typing replaces it. In "12" with the caret at 1, "5" gives "1" + "5" +
            // "2" = "152" with the caret at 2. A delete with the caret at 2 in "152" gives "1" +
            // "2" = "12".
            string CurrentText = txtNumber.Text;
            int Index = txtNumber.CaretIndex;
            string SelectedText = txtNumber.SelectedText;
            string NewText = string.Empty;

            // Deleting a selection removes exactly that range and returns early, skipping the
            // MaxLength check.
            if (delete && SelectedText.Length > 0)
            {
                txtNumber.Text = txtNumber.Text.Substring(0, txtNumber.SelectionStart) +
                    txtNumber.Text.Substring(txtNumber.SelectionStart + txtNumber.SelectionLength, txtNumber.Text.Length - (txtNumber.SelectionStart + txtNumber.SelectedText.Length));
                txtNumber.Focus();
                return;
            }
            else if (delete && Index > 0)
            {
                NewText = CurrentText.Substring(0, Index - 1);
            }
            else
            {
                // A delete with the caret at 0 and no selection also lands here, with empty
                // newText, so the text is unchanged.
                if (Index > 0)
                    NewText += CurrentText.Substring(0, Index);

                NewText += newText;
            }

            int NewIndex = NewText.Length;

            if (CurrentText.Length > Index + SelectedText.Length)
                NewText += CurrentText.Substring(Index + SelectedText.Length);

            // A result longer than MaxLength leaves the text untouched, so in whole-number mode a
            // third digit is dropped.
            if (NewText.Length > txtNumber.MaxLength)
                NewIndex = Index; // Restore previous index because length is too long
            else
            {
                txtNumber.Text = NewText;
                txtNumber.CaretIndex = NewIndex;
            }
            
            // Focus returns to txtNumber so later typing and Enter reach its handlers.
            txtNumber.Focus();
        }

        private void btnClear_Click(object sender, RoutedEventArgs e)
        {
            txtNumber.Text = string.Empty;
            txtNumber.Focus();
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            // With an empty box HandleNewText is skipped, so delete does nothing.
            if (txtNumber.Text.Length > 0)
                HandleNewText(string.Empty, true);
        }

        private void btnSpace_Click(object sender, RoutedEventArgs e)
        {
            // Space button is just a space char -- mostly useful for fraction entry.
            HandleNewText(" ", false);
        }

        /// <summary>
        /// Clicking outside the bounds of this popup cancels it once it has been loaded.
        /// </summary>
        public void HandleClickOutsideBounds()
        {
            // Before the first Loaded event an outside click is ignored.
            if (HasBeenLoaded)
                FinishForm(null);
        }
    }
}
