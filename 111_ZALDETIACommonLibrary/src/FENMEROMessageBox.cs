// FENMEROMessageBox, used by 009, 078, 154, 233 and 132: a message box whose buttons the caller adds, each with its
// text, help text and the value Show returns when it is clicked.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>The icon a FENMEROMessageBox shows beside its text.</summary>
    public enum StandardMessageBoxIcons
    {
        None,
        Information,
        Question,
        Warning,
        Error
    }

    /// <summary>A button of a FENMEROMessageBox.</summary>
    public class FENMEROMessageBoxButton
    {
        public string Text { get; set; }
        /// <summary>What FENMEROMessageBox.Show returns when this button is clicked.</summary>
        public string Value { get; set; }
        /// <summary>Shown as the button's tool tip.</summary>
        public string HelpText { get; set; }
        /// <summary>The button Escape and closing the box choose.</summary>
        public bool IsCancelButton { get; set; }
    }

    public class FENMEROMessageBox : IDisposable
    {
        private readonly List<FENMEROMessageBoxButton> m_oButtons = new List<FENMEROMessageBoxButton>();
        private Form m_oForm;

        public string Caption { get; set; }
        public string Text { get; set; }
        public Icon FormIcon { get; set; }
        public StandardMessageBoxIcons Icon { get; set; }

        public void AddButton(FENMEROMessageBoxButton button)
        {
            m_oButtons.Add(button);
        }

        /// <summary>
        /// Shows the box and waits for a button: returns the clicked button's Value; closing the box returns the cancel
        /// button's Value (null where there is none).
        /// </summary>
        public string Show()
        {
            FENMEROMessageBoxButton cancel = m_oButtons.Find(b => b.IsCancelButton);
            string result = cancel != null ? cancel.Value : null;

            m_oForm = new Form
            {
                Text = Caption ?? string.Empty,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                StartPosition = FormStartPosition.CenterParent,
                MinimizeBox = false,
                MaximizeBox = false,
                ShowInTaskbar = false,
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                Padding = new Padding(10)
            };
            if (FormIcon != null)
                m_oForm.Icon = FormIcon;

            TableLayoutPanel layout = new TableLayoutPanel { AutoSize = true, ColumnCount = 2, RowCount = 2, Dock = DockStyle.Fill };
            Icon systemIcon = GetSystemIcon(Icon);
            if (systemIcon != null)
                layout.Controls.Add(new PictureBox { Image = systemIcon.ToBitmap(), SizeMode = PictureBoxSizeMode.AutoSize, Margin = new Padding(0, 0, 10, 0) }, 0, 0);
            layout.Controls.Add(new Label { Text = Text ?? string.Empty, AutoSize = true, MaximumSize = new Size(500, 0) }, 1, 0);

            FlowLayoutPanel buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Fill, Margin = new Padding(0, 10, 0, 0) };
            ToolTip toolTip = new ToolTip();
            for (int i = m_oButtons.Count - 1; i >= 0; i--)
            {
                FENMEROMessageBoxButton definition = m_oButtons[i];
                Button button = new Button { Text = definition.Text ?? string.Empty, AutoSize = true };
                if (!string.IsNullOrEmpty(definition.HelpText))
                    toolTip.SetToolTip(button, definition.HelpText);
                button.Click += (sender, e) => { result = definition.Value; m_oForm.DialogResult = DialogResult.OK; };
                if (definition.IsCancelButton)
                    m_oForm.CancelButton = button;
                buttons.Controls.Add(button);
            }
            layout.Controls.Add(buttons, 0, 1);
            layout.SetColumnSpan(buttons, 2);
            m_oForm.Controls.Add(layout);

            m_oForm.ShowDialog();
            return result;
        }

        private static Icon GetSystemIcon(StandardMessageBoxIcons icon)
        {
            switch (icon)
            {
                case StandardMessageBoxIcons.Information: return SystemIcons.Information;
                case StandardMessageBoxIcons.Question: return SystemIcons.Question;
                case StandardMessageBoxIcons.Warning: return SystemIcons.Warning;
                case StandardMessageBoxIcons.Error: return SystemIcons.Error;
                default: return null;
            }
        }

        public void Dispose()
        {
            if (m_oForm != null)
            {
                m_oForm.Dispose();
                m_oForm = null;
            }
        }
    }
}
