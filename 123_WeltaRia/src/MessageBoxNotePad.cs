// MessageBoxNotePad, used by baseShippingControl (which lists the lines whose pricing kit options are unusable): a
// message box whose text sits in a scrollable, read-only note pad.
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia.CommonUI
{
    /// <summary>
    /// Builds a dialog whose caption and width come from the caller, with a fixed height of 320.
    /// The ButtonState picks the buttons, the IconState may add a system icon on the left, and the
    /// note pad fills whatever space is left. Each button sets a DialogResult, so clicking one
    /// closes the form when it is shown modally.
    /// </summary>
    internal class MessageBoxNotePad : Form
    {
        public enum IconState { None, Information, Warning, Error }
        public enum ButtonState { OK, OKCancel, YesNo }

        public MessageBoxNotePad(string Caption, string Text, IconState Icon, ButtonState Buttons, int Width)
        {
            this.Text = Caption;
            StartPosition = FormStartPosition.CenterParent;
            Size = new Size(Width, 320);
            MinimizeBox = MaximizeBox = false;

            TextBox notePad = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, Text = Text };
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
            // With right-to-left flow, the first button added sits rightmost, so No appears to the
            // right of Yes. YesNo sets no AcceptButton.
            if (Buttons == ButtonState.YesNo)
            {
                buttons.Controls.Add(new Button { Text = "No", DialogResult = DialogResult.No });
                buttons.Controls.Add(new Button { Text = "Yes", DialogResult = DialogResult.Yes });
            }
            else
            {
                if (Buttons == ButtonState.OKCancel)
                    buttons.Controls.Add(new Button { Text = "Cancel", DialogResult = DialogResult.Cancel });
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
                buttons.Controls.Add(ok);
                AcceptButton = ok;
            }
            // None yields null, so no picture box is added.
            Icon iconImage = Icon == IconState.Error ? SystemIcons.Error : Icon == IconState.Warning ? SystemIcons.Warning : Icon == IconState.Information ? SystemIcons.Information : null;
            if (iconImage != null)
            {
                PictureBox picture = new PictureBox { Image = iconImage.ToBitmap(), Dock = DockStyle.Left, Width = 48, SizeMode = PictureBoxSizeMode.CenterImage };
                Controls.Add(picture);
            }
            Controls.Add(notePad);
            Controls.Add(buttons);
            // Docking runs from the back of the z-order to the front. Bringing the note pad to the
            // front docks it last, so its Fill takes only the space the icon and buttons leave.
            notePad.BringToFront();
        }
    }
}
