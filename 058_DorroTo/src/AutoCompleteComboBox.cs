// AutoCompleteComboBox, used by 199's item search (class and planner lists). A combo box that completes what is typed
// with the first item starting with it; with LimitToList set, text that starts no item is not kept.
using System;
using System.Windows.Forms;

namespace DorroTo
{
    public class AutoCompleteComboBox : ComboBox
    {
        public enum StyleComboBox
        {
            DropDown,
            DropDownList
        }

        private StyleComboBox m_eStyle = StyleComboBox.DropDown;

        /// <summary>Whether only text that starts one of the items may stay in the box.</summary>
        public bool LimitToList { get; set; }

        /// <summary>DropDownList completes typed text from the list without opening it; DropDown also lets the list be opened.</summary>
        public StyleComboBox Style
        {
            get { return m_eStyle; }
            set { m_eStyle = value; }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (char.IsControl(e.KeyChar))
                return;
            string typed = Text.Substring(0, SelectionStart) + e.KeyChar;
            int index = FindString(typed);
            if (index >= 0)
            {
                e.Handled = true;
                SelectedIndex = index;
                Text = GetItemText(Items[index]);
                SelectionStart = typed.Length;
                SelectionLength = Text.Length - typed.Length;
            }
            else if (LimitToList)
            {
                e.Handled = true;
            }
        }

        protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
        {
            if (LimitToList && Text.Length > 0 && FindStringExact(Text) < 0)
            {
                int index = FindString(Text);
                Text = index >= 0 ? GetItemText(Items[index]) : string.Empty;
            }
            base.OnValidating(e);
        }
    }
}
