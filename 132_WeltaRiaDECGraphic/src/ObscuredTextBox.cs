/*
 * A TextBox that keeps the real text in ClearText and can show it masked. With ObscureAnswer on,
 * the visible base Text is one ObscureAnswerCharacter per character, and ClearText is still the
 * value that bindings see. Edits flow both ways. Typing goes through OnTextChanged, which patches
 * ClearText from the change list and redraws. Setting ClearText goes through its change callback
 * into UpdateTextBox. The m_bChangingText flag is raised while UpdateTextBox writes base Text, so
 * that write is not taken as user typing.
 */
namespace WeltaRia.DECGraphic {
    using System.Security;
    using System.Text;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;

    public class ObscuredTextBox : TextBox {
        /// <summary>
        /// Default empty, bound two-way by default, pushed to the source on every change, not
        /// animatable.
        /// </summary>
        public static readonly DependencyProperty ClearTextProperty = DependencyProperty.Register("ClearText", typeof(string), typeof(ObscuredTextBox), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnClearTextChanged), new CoerceValueCallback(OnCoerceClearText), true, UpdateSourceTrigger.PropertyChanged));
        /// <summary>
        /// The default mask character is a filled circle.
        /// </summary>
        public static readonly DependencyProperty ObscureAnswerCharacterProperty = DependencyProperty.Register("ObscureAnswerCharacter", typeof(char), typeof(ObscuredTextBox), new FrameworkPropertyMetadata('●', FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnObscureAnswerCharacterChanged), new CoerceValueCallback(OnCoerceObscureAnswerCharacter), true, UpdateSourceTrigger.PropertyChanged));
        /// <summary>
        /// Masking is off by default.
        /// </summary>
        public static readonly DependencyProperty ObscureAnswerProperty = DependencyProperty.Register("ObscureAnswer", typeof(bool), typeof(ObscuredTextBox), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnObscureAnswerChanged), new CoerceValueCallback(OnCoerceObscureAnswer), true, UpdateSourceTrigger.PropertyChanged));
        /// <summary>
        /// True only while UpdateTextBox is assigning base Text.
        /// </summary>
        private bool m_bChangingText;

        public string ClearText {
            get {
                return (string)GetValue(ClearTextProperty);
            }
            set {
                SetValue(ClearTextProperty, value);
            }
        }

        public char ObscureAnswerCharacter {
            get {
                return (char)GetValue(ObscureAnswerCharacterProperty);
            }
            set {
                SetValue(ObscureAnswerCharacterProperty, value);
            }
        }

        public bool ObscureAnswer {
            get {
                return (bool)GetValue(ObscureAnswerProperty);
            }
            set {
                SetValue(ObscureAnswerProperty, value);
            }
        }

        /// <summary>
        /// This hides TextBox.Text, so it applies only through a reference typed as
        /// ObscuredTextBox. A reference typed as TextBox reads the masked text.
        /// </summary>
        public new string Text {
            get {
                return ClearText;
            }
            set {
                // Writes made while the box redraws itself are dropped.
                if (!m_bChangingText) {
                    ClearText = value;
                }
            }
        }

        protected virtual void OnClearTextChanged(string oldValue, string newValue) {
            if (!m_bChangingText) {
                UpdateTextBox(newValue);
            }
        }

        /// <summary>
        /// The three coerce hooks return the value unchanged; subclasses can override them.
        /// </summary>
        protected virtual string OnCoerceClearText(string value) {
            return value;
        }

        protected virtual char OnCoerceObscureAnswerCharacter(char value) {
            return value;
        }

        protected virtual bool OnCoerceObscureAnswer(bool value) {
            return value;
        }

        protected virtual void OnObscureAnswerChanged(bool oldValue, bool newValue) {
            // Either mask setting changing redraws the box from ClearText.
            UpdateTextBox();
        }

        protected virtual void OnObscureAnswerCharacterChanged(char oldValue, char newValue) {
            UpdateTextBox();
        }

        protected override void OnTextChanged(TextChangedEventArgs e) {
            if (!m_bChangingText) {
                // With ClearText null, the whole visible text is adopted as it stands.
                if (ClearText == null && base.Text != null) {
                    ClearText = base.Text;
                } else {
                    var sb = new StringBuilder(ClearText ?? string.Empty);
                    foreach (TextChange tc in e.Changes) {
                        // Each change is replayed onto ClearText. Added characters are copied from
                        // base Text, where typed characters are still unmasked until the redraw.
                        // For example, ClearText "abc" shown as "●●●" plus "d" typed at offset 3
                        // gives the change (3, removed 0, added 1) and the result "abcd".
                        sb.Remove(tc.Offset, tc.RemovedLength);
                        sb.Insert(tc.Offset, base.Text.Substring(tc.Offset, tc.AddedLength));
                    }
                    ClearText = sb.ToString();
                }
                // This redraws even when ClearText ended up equal, because the property callback
                // fires only on a real change. "abcd" now shows as "●●●●".
                UpdateTextBox();
            }
            base.OnTextChanged(e);
        }

        /// <summary>
        /// These static callbacks only forward to the virtual instance methods when the object is
        /// an ObscuredTextBox.
        /// </summary>
        private static void OnClearTextChanged(DependencyObject o, DependencyPropertyChangedEventArgs e) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                t.OnClearTextChanged((string)e.OldValue, (string)e.NewValue);
            }
        }

        private static object OnCoerceClearText(DependencyObject o, object value) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                return t.OnCoerceClearText((string)value);
            }
            return value;
        }

        private static object OnCoerceObscureAnswerCharacter(DependencyObject o, object value) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                return t.OnCoerceObscureAnswerCharacter((char)value);
            }
            return value;
        }

        private static object OnCoerceObscureAnswer(DependencyObject o, object value) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                return t.OnCoerceObscureAnswer((bool)value);
            }
            return value;
        }

        private static void OnObscureAnswerChanged(DependencyObject o, DependencyPropertyChangedEventArgs e) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                t.OnObscureAnswerChanged((bool)e.OldValue, (bool)e.NewValue);
            }
        }

        private static void OnObscureAnswerCharacterChanged(DependencyObject o, DependencyPropertyChangedEventArgs e) {
            var t = o as ObscuredTextBox;
            if (t != null) {
                t.OnObscureAnswerCharacterChanged((char)e.OldValue, (char)e.NewValue);
            }
        }

        private void UpdateTextBox() {
            UpdateTextBox(ClearText);
        }

        private void UpdateTextBox(string newValue) {
            m_bChangingText = true;
            if (newValue != null) {
                // Assigning base Text moves the caret, so its position is saved and then restored.
                int selectionStart = SelectionStart;
                if (ObscureAnswer) {
                    // The mask matches the clear length, so "abc" shows as "●●●".
                    base.Text = new string(ObscureAnswerCharacter, newValue.Length);
                }
                else {
                    base.Text = newValue;
                }
                SelectionStart = selectionStart;
            } else {
                // Null is passed through unmasked.
                base.Text = newValue;
            }
            m_bChangingText = false;
        }
    }
}
