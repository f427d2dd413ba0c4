// The editors PropControl uses and the part did not hold, written from their callers: a combo box that draws an
// image beside each item, and a combo box whose drop-down is a list of check boxes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DorroTo.PropControl
{
    /// <summary>An entry of a DropDownImage: its text and the index of its image in the ImageListIcon.</summary>
    public class DropDownImageItem
    {
        public DropDownImageItem(string text) : this(text, -1) { }
        public DropDownImageItem(string text, int imageIndex)
        {
            Text = text;
            ImageIndex = imageIndex;
        }
        public string Text { get; set; }
        public int ImageIndex { get; set; }
        public override string ToString() { return Text; }
    }

    public class DropDownImage : ComboBox
    {
        public DropDownImage()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
        }

        public ImageList ImageListIcon { get; set; }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0 && e.Index < Items.Count)
            {
                int x = e.Bounds.X;
                DropDownImageItem item = Items[e.Index] as DropDownImageItem;
                if (item != null && ImageListIcon != null && item.ImageIndex >= 0 && item.ImageIndex < ImageListIcon.Images.Count)
                    ImageListIcon.Draw(e.Graphics, x, e.Bounds.Y, item.ImageIndex);
                if (ImageListIcon != null)
                    x += ImageListIcon.ImageSize.Width;
                using (Brush brush = new SolidBrush(e.ForeColor))
                    e.Graphics.DrawString(Convert.ToString(Items[e.Index]), e.Font, brush, x, e.Bounds.Y);
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }

    /// <summary>One check box of a CheckBoxComboBox's list; Owner is the combo box.</summary>
    public class CheckBoxComboBoxItem : CheckBox
    {
        public CheckBoxComboBoxItem(CheckBoxComboBox owner, string text)
        {
            Owner = owner;
            Text = text;
        }

        public CheckBoxComboBox Owner { get; private set; }

        protected override void OnCheckedChanged(EventArgs e)
        {
            base.OnCheckedChanged(e);
            Owner.OnCheckBoxCheckedChanged(this, e);
        }
    }

    /// <summary>The check box items by position, or by their text.</summary>
    public class CheckBoxComboBoxItemList : List<CheckBoxComboBoxItem>
    {
        public CheckBoxComboBoxItem this[string text]
        {
            get { return Find(item => item.Text == text); }
        }
    }

    /// <summary>The drop-down of a CheckBoxComboBox: the parent of its check boxes.</summary>
    public class CheckBoxComboBoxListControl : Panel
    {
        public CheckBoxComboBoxListControl()
        {
            AutoScroll = true;
            BackColor = SystemColors.Window;
            Items = new CheckBoxComboBoxItemList();
        }

        public CheckBoxComboBoxItemList Items { get; private set; }
    }

    /// <summary>
    /// A combo box whose items are shown as check boxes. Its Text is the checked items' text joined by ", ";
    /// setting it checks the items named in it.
    /// </summary>
    public class CheckBoxComboBox : ComboBox
    {
        public delegate void CheckBoxDropDownClosedHandler(object sender, EventArgs data);

        /// <summary>Raised by a check box item when it is checked or unchecked; the sender is the item.</summary>
        public event EventHandler CheckBoxCheckedChanged;
        public new event CheckBoxDropDownClosedHandler DropDownClosed;

        private readonly CheckBoxComboBoxListControl m_ctlList = new CheckBoxComboBoxListControl();
        private ToolStripDropDown m_ddPopup;

        public CheckBoxComboBox()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            DropDownHeight = 1;
        }

        /// <summary>One check box per distinct entry of Items, kept in step with Items.</summary>
        public CheckBoxComboBoxItemList CheckBoxItems
        {
            get
            {
                CheckBoxComboBoxItemList list = m_ctlList.Items;
                List<string> texts = new List<string>();
                foreach (object o in Items)
                    texts.Add(Convert.ToString(o));
                for (int i = list.Count - 1; i >= 0; i--)
                {
                    if (!texts.Contains(list[i].Text))
                    {
                        m_ctlList.Controls.Remove(list[i]);
                        list.RemoveAt(i);
                    }
                }
                foreach (string text in texts)
                {
                    if (list[text] != null)
                        continue;
                    CheckBoxComboBoxItem item = new CheckBoxComboBoxItem(this, text);
                    item.SetBounds(0, list.Count * item.Height, Math.Max(Width, 100), item.Height);
                    list.Add(item);
                    m_ctlList.Controls.Add(item);
                }
                return list;
            }
        }

        public override string Text
        {
            get
            {
                List<string> checkedTexts = new List<string>();
                foreach (CheckBoxComboBoxItem item in CheckBoxItems)
                    if (item.Checked)
                        checkedTexts.Add(item.Text);
                return string.Join(", ", checkedTexts.ToArray());
            }
            set
            {
                List<string> names = new List<string>((value ?? string.Empty).Split(new string[] { ", " }, StringSplitOptions.None));
                foreach (CheckBoxComboBoxItem item in CheckBoxItems)
                    item.Checked = names.Contains(item.Text);
                Invalidate();
            }
        }

        internal void OnCheckBoxCheckedChanged(CheckBoxComboBoxItem item, EventArgs e)
        {
            Invalidate();
            if (CheckBoxCheckedChanged != null)
                CheckBoxCheckedChanged(item, e);
        }

        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            CheckBoxComboBoxItemList list = CheckBoxItems;
            if (m_ddPopup == null)
            {
                m_ddPopup = new ToolStripDropDown();
                m_ddPopup.Items.Add(new ToolStripControlHost(m_ctlList) { AutoSize = false });
                m_ddPopup.Closed += (s, a) => { if (DropDownClosed != null) DropDownClosed(this, EventArgs.Empty); };
            }
            int height = list.Count == 0 ? ItemHeight : Math.Min(list.Count * list[0].Height, 200);
            m_ddPopup.Items[0].Size = new Size(Width, height);
            m_ddPopup.Show(this, 0, Height);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            using (Brush brush = new SolidBrush(e.ForeColor))
                e.Graphics.DrawString(Text, e.Font, brush, e.Bounds.X, e.Bounds.Y);
            base.OnDrawItem(e);
        }
    }
}
