/*
 * Drives PropControl on a shown form through three of its editor types. Each test adds a category
 * and an attribute item, then selects the item with SelectControl, which puts the matching editor
 * among PropControl's own controls. It then changes that editor and checks what is written back to
 * the item's Attribute and what PropertyChanged reports. The check box list and text editors write
 * back on CurrentControlUpdate; the image list writes as soon as an item is chosen.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using DorroTo.PropControl;
using Xunit;

namespace Suite.Tests
{
    public class PropControlTests
    {
        [Fact]
        public void CheckBoxListEditorShowsAnswerAndWritesTheCheckedItemsBack()
        {
            using (Form form = new Form())
            {
                PropControl control = new PropControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                Guid category = control.AddCategory("Colors");
                PropAttributeItem item = new PropAttributeItem("Color", "Red");
                item.Type = PropAttributeType.DropDownCheckBox;
                item.Values.AddRange(new[] { "Red", "Green", "Blue" });
                // Values become the editor's check box items, and the Attribute "Red" is the
                // starting answer.
                control.AddCategoryAttribute(category, ref item);
                string changedItem = null, changedTo = null;
                // The event gives the changed item and its combo box, so "Blue:3" means Blue
                // changed in a box of three items.
                control.PropCheckBoxComboBoxItemChanged += (o, e) => changedItem = e.ChangedItem.Text + ":" + e.ParentCheckBoxComboBox.Items.Count;
                control.PropertyChanged += (o, e) => changedTo = e.Attribute.Attribute;

                Assert.True(control.SelectControl(item.ID));
                // Exactly one editor of the item's type is placed on the control.
                CheckBoxComboBox editor = control.Controls.OfType<CheckBoxComboBox>().Single();
                Assert.Equal("Red", editor.Text);
                Assert.Equal(3, editor.CheckBoxItems.Count);

                editor.CheckBoxItems["Blue"].Checked = true;
                Assert.Equal("Blue:3", changedItem);
                // The checked items are written back as their texts joined by ", " in item order:
                // Red, then Blue.
                control.CurrentControlUpdate();
                Assert.Equal("Red, Blue", item.Attribute);
                Assert.Equal("Red, Blue", changedTo);
            }
        }

        [Fact]
        public void ImageListEditorWritesTheChosenItemBack()
        {
            using (Form form = new Form())
            {
                PropControl control = new PropControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                Guid category = control.AddCategory("Glass");
                PropAttributeItem item = new PropAttributeItem("Grain", "0°");
                item.Type = PropAttributeType.DropDownImage;
                DropDownImageItem vertical = new DropDownImageItem("90°", 0);
                // Values mix a plain string and a DropDownImageItem, and both are listed by
                // ToString.
                item.Values.AddRange(new object[] { "0°", vertical });
                control.AddCategoryAttribute(category, ref item);
                string changedTo = null;
                control.PropertyChanged += (o, e) => changedTo = e.Attribute.Attribute;

                Assert.True(control.SelectControl(item.ID));
                DropDownImage editor = control.Controls.OfType<DropDownImage>().Single();
                Assert.Equal(new[] { "0°", "90°" }, editor.Items.Cast<object>().Select(o => o.ToString()));

                // Choosing an item writes its text to Attribute and keeps the chosen object in
                // Tag, with no CurrentControlUpdate call.
                editor.SelectedIndex = 1;
                Assert.Equal("90°", item.Attribute);
                Assert.Equal("90°", changedTo);
                Assert.Same(vertical, item.Tag);
            }
        }

        [Fact]
        public void TextWithCheckBoxEditorShowsEachRowsOwnTextAndWritesItBackWhole()
        {
            using (Form form = new Form())
            {
                PropControl control = new PropControl { Dock = DockStyle.Fill };
                form.Controls.Add(control);
                form.Show();
                Guid category = control.AddCategory("Delivery");
                // The stored answer is the check state, " - ", then the text; the editor splits it
                // between the check box and the text box.
                PropAttributeItem note = new PropAttributeItem("Note", "Checked - ship with the door");
                note.Type = PropAttributeType.TextBoxWithCheckBox;
                control.AddCategoryAttribute(category, ref note);
                PropAttributeItem other = new PropAttributeItem("Other", "");
                other.Type = PropAttributeType.TextBoxWithCheckBox;
                control.AddCategoryAttribute(category, ref other);
                string answer = null;
                control.PropertyChanged += (o, e) => answer = e.StringAnswer;

                Assert.True(control.SelectControl(note.ID));
                // One TextBox and one CheckBox serve every text-with-check-box row, and selecting
                // another row reloads them.
                TextBox text = control.Controls.OfType<TextBox>().Single();
                CheckBox box = control.Controls.OfType<CheckBox>().Single();
                Assert.Equal("ship with the door", text.Text);
                control.CurrentControlUpdate();
                Assert.Equal("Checked - ship with the door", note.Attribute);

                Assert.True(control.SelectControl(other.ID));
                Assert.Equal("", text.Text);
                // An empty answer gives empty text and an unchecked box, with nothing carried over
                // from the row shown before.
                Assert.False(box.Checked);

                Assert.True(control.SelectControl(note.ID));
                // Unchecking and updating stores an empty Attribute, while PropertyChanged reports
                // "False - ".
                box.Checked = false;
                control.CurrentControlUpdate();
                Assert.Equal("", note.Attribute);
                Assert.Equal("False - ", answer);
            }
        }
    }
}
