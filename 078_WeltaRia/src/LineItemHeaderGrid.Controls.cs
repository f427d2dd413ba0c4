/*
 * Two drop-down editors plug into iGrid cells through IiGDropDownControl: one picks a single date
 * in a MonthCalendar, the other edits text in a TextEditPopup. Each creates its control lazily on
 * first access and wires its events there. GetDropDownControl stores the grid it is given, copies
 * that grid's right-to-left setting and the passed font onto the control, and returns the control.
 * The stored grid is what the event handlers later use to commit or cancel the current cell edit,
 * so GetDropDownControl has to run before any of them fire. Items pass through unchanged as
 * values: a DateTime for the calendar, a string for the text popup.
 */
using System;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace WeltaRia {
    public partial class LineItemHeaderGrid {
        /// <summary>
        /// Item, value and selection are the same DateTime; text typed into the cell becomes an
        /// item through DateTime.Parse.
        /// </summary>
        public class DropDownCalendar : System.ComponentModel.Component, IiGDropDownControl {
            /// <summary>
            /// Only the Calendar property creates this and wires its handlers, so other code reads
            /// Calendar rather than this field.
            /// </summary>
            private MonthCalendar fCalendar = null;
            /// <summary>
            /// Assigned in GetDropDownControl; both calendar event handlers dereference it.
            /// </summary>
            private iGrid fGrid;

            public DropDownCalendar() {
            }

            #region IiGDropDownControl Members

            object IiGDropDownControl.GetItemByValue(object value, bool firstByOrder) {
                return value;
            }

            /// <summary>
            /// Text that DateTime.Parse rejects yields null instead of an exception, since every
            /// failure is caught.
            /// </summary>
            object IiGDropDownControl.GetItemByText(string text) {
                try {
                    return DateTime.Parse(text);
                } catch {
                    return null;
                }
            }

            /// <summary>
            /// No item has an image, matching the null ImageList below.
            /// </summary>
            int IiGDropDownControl.GetItemImageIndex(object item) {
                return -1;
            }

            public object GetItemValue(object item) {
                return item;
            }

            Control IiGDropDownControl.GetDropDownControl(iGrid grid, System.Drawing.Font font, Type interfaceType) {
                fGrid = grid;
                Calendar.Font = font;
                Calendar.RightToLeft = fGrid.RightToLeft;
                return Calendar;
            }

            void IiGDropDownControl.OnShow() {
            }

            void IiGDropDownControl.OnShowing() {
            }

            void IiGDropDownControl.OnHide() {
            }

            /// <summary>
            /// Picking a date commits the cell edit at once, so one selection ends the edit.
            /// </summary>
            private void fCalendar_DateSelected(object sender, DateRangeEventArgs e) {
                fGrid.CommitEditCurCell();
            }

            /// <summary>
            /// Enter commits and Escape cancels; other keys are left to the calendar.
            /// </summary>
            private void fCalendar_KeyDown(object sender, KeyEventArgs e) {
                switch (e.KeyCode) {
                    case Keys.Enter:
                        fGrid.CommitEditCurCell();
                        break;
                    case Keys.Escape:
                        fGrid.CancelEditCurCell();
                        break;
                }
            }

            /// <summary>
            /// MaxSelectionCount of 1 keeps the selection to one day, so SelectionStart alone is
            /// the chosen date returned by SelectedItem.
            /// </summary>
            private MonthCalendar Calendar {
                get {
                    if (fCalendar == null) {
                        fCalendar = new MonthCalendar();
                        fCalendar.DateSelected += new DateRangeEventHandler(fCalendar_DateSelected);
                        fCalendar.KeyDown += new KeyEventHandler(fCalendar_KeyDown);
                        fCalendar.MaxSelectionCount = 1;
                    }
                    return fCalendar;
                }
            }

            object IiGDropDownControl.SelectedItem {
                get {
                    return Calendar.SelectionStart;
                }
                set {
                    // An empty (null) cell opens on today; any non-DateTime value throws
                    // ArgumentException. Start and end of the range are both set to the value,
                    // giving a one-day selection.
                    if (value == null) { value = DateTime.Today; }
                    if ((value is DateTime) == false) { throw new System.ArgumentException(); }
                    Calendar.SetSelectionRange((DateTime)value, (DateTime)value);
                }
            }

            int IiGDropDownControl.Width {
                // Sized to one month plus 2 in each direction; a month of 220 by 160 gives 222 by
                // 162.
                get { return Calendar.SingleMonthSize.Width + 2; }
            }

            int IiGDropDownControl.Height {
                get { return Calendar.SingleMonthSize.Height + 2; }
            }

            System.Windows.Forms.ImageList IiGDropDownControl.ImageList {
                get { return null; }
            }

            bool IiGDropDownControl.Sizeable {
                get { return false; }
            }

            bool IiGDropDownControl.CommitOnHide {
                get { return false; }
            }

            bool IiGDropDownControl.AutoSubstitution {
                get { return true; }
            }

            bool IiGDropDownControl.HideColHdrDropDown {
                get { return true; }
            }

            bool IiGDropDownControl.CloseButton {
                get { return true; }
            }

            string IiGDropDownControl.Text {
                get { return Calendar.Text; }
            }

            #endregion
        }

        /// <summary>
        /// Same pattern as DropDownCalendar around a TextEditPopup: item, value and text are all
        /// the popup's string, and the drop-down's size is the popup's own width and height.
        /// </summary>
        public class TextPopup : System.ComponentModel.Component, IiGDropDownControl {
            /// <summary>
            /// Assigned in GetDropDownControl; the accept and cancel handlers use it.
            /// </summary>
            private iGrid m_oGrid = null;
            private TextEditPopup m_oTextBox = null;

            public TextPopup() {
            }

            #region IiGDropDownControl Members

            bool IiGDropDownControl.AutoSubstitution {
                get { return true; }
            }

            bool IiGDropDownControl.CommitOnHide {
                get { return false; }
            }

            int IiGDropDownControl.Height {
                get { return Popup.Height; }
            }

            System.Windows.Forms.ImageList IiGDropDownControl.ImageList {
                get { return null; }
            }

            object IiGDropDownControl.SelectedItem {
                get { return Popup.Text; }
                set {
                    // Null becomes an empty string and any other value its ToString, so a
                    // non-string cell value is edited in its text form.
                    if (value == null)
                        Popup.Text = string.Empty;
                    else
                        Popup.Text = value.ToString();
                }
            }

            bool IiGDropDownControl.Sizeable {
                get { return false; }
            }

            int IiGDropDownControl.Width {
                get { return Popup.Width; }
            }

            /// <summary>
            /// Created on first access, with the accept and cancel events wired only then, so each
            /// handler is attached once.
            /// </summary>
            private TextEditPopup Popup {
                get {
                    if (m_oTextBox == null) {
                        m_oTextBox = new TextEditPopup();
                        m_oTextBox.AcceptButtonClicked += new EventHandler(Popup_AcceptButtonClicked);
                        m_oTextBox.EditCanceled += new EventHandler(Popup_EditCanceled);
                    }
                    return m_oTextBox;
                }
            }

            public object GetItemValue(object item) {
                return item;
            }

            Control IiGDropDownControl.GetDropDownControl(iGrid grid, System.Drawing.Font font, Type interfaceType) {
                m_oGrid = grid;
                Popup.Font = font;
                Popup.RightToLeft = m_oGrid.RightToLeft;
                return this.Popup;
            }

            object IiGDropDownControl.GetItemByText(string text) {
                try {
                    // The typed text is already the item and is returned unchanged.
                    return text;
                } catch {
                    return null;
                }
            }

            object IiGDropDownControl.GetItemByValue(object value, bool firstByOrder) {
                return value;
            }


            int IiGDropDownControl.GetItemImageIndex(object item) {
                return -1;
            }

            void IiGDropDownControl.OnHide() {
            }

            void IiGDropDownControl.OnShow() {
            }


            void IiGDropDownControl.OnShowing() {
            }


            /// <summary>
            /// The popup's accept button commits the cell edit, while its EditCanceled event
            /// cancels it.
            /// </summary>
            private void Popup_AcceptButtonClicked(object sender, EventArgs e) {
                m_oGrid.CommitEditCurCell();
            }

            private void Popup_EditCanceled(object sender, EventArgs e) {
                m_oGrid.CancelEditCurCell();
            }


            bool IiGDropDownControl.HideColHdrDropDown {
                get { return true; }
            }

            bool IiGDropDownControl.CloseButton {
                get { return true; }
            }

            string IiGDropDownControl.Text {
                get { return Popup.Text; }
            }

            #endregion
        }
    }
}
