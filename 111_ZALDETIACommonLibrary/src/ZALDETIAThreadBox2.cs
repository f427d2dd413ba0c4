// ZALDETIAThreadBox2, used by 171's splash: the modal progress dialog that a login's worker thread is handed as its
// progress display, reports to through Invoke, and closes when done.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAThreadBox2 : Form, IASIProgressCallback2, IASIProgressCallback
    {
        public delegate void UpdateStatusMessageDelegate(string messageText);
        public delegate void NoParameterDelegate();

        private readonly Label label1;
        private readonly ProgressBar progressBar1;
        private readonly Button btnCancel;

        public ZALDETIAThreadBox2(string message, string caption)
        {
            label1 = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter, Text = message };
            progressBar1 = new ProgressBar { Dock = DockStyle.Bottom, Style = ProgressBarStyle.Marquee };
            btnCancel = new Button { Dock = DockStyle.Bottom, Text = "Cancel" };
            btnCancel.Click += (s, e) => { Canceled = true; DialogResult = DialogResult.Cancel; };
            Controls.Add(label1);
            Controls.Add(progressBar1);
            Controls.Add(btnCancel);
            Text = caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(360, 120);
            // The handle is made here, on the caller's thread, so that the worker can Invoke on the dialog as soon as
            // it starts, even before ShowDialog shows it; a Terminate that came first then closes it at once.
            CreateHandle();
            UICreated = true;
        }

        /// <summary>True once the dialog can take Invoke calls.</summary>
        public bool UICreated { get; private set; }

        /// <summary>True once the user pressed Cancel.</summary>
        public bool Canceled { get; private set; }

        public void ResizeForm(Size size)
        {
            Size = size;
        }

        /// <summary>Shows a message over the given window (the dialog itself is closed by then).</summary>
        public void ShowMessageAboveMe(IWin32Window owner, string message, string caption)
        {
            MessageBox.Show(owner, message, caption);
        }

        public void SetTextByDelegateOnly(string messageText)
        {
            label1.Text = messageText;
        }

        public void InitializeByDelegateOnly()
        {
            progressBar1.Style = ProgressBarStyle.Marquee;
        }

        /// <summary>Ends the dialog when the work is done; its result is OK (Cancel means the user cancelled).</summary>
        public void TerminateByDelegateOnly()
        {
            if (!Canceled)
                DialogResult = DialogResult.OK;
            Close();
        }

        private void OnUIThread(Action action)
        {
            if (InvokeRequired)
                Invoke(action);
            else
                action();
        }

        public void Initialize(int minimum, int maximum)
        {
            OnUIThread(() => { progressBar1.Style = ProgressBarStyle.Blocks; progressBar1.Minimum = minimum; progressBar1.Maximum = maximum; });
        }

        public void SetText(string text)
        {
            OnUIThread(() => SetTextByDelegateOnly(text));
        }

        public void Increment(int val)
        {
            OnUIThread(() => progressBar1.Increment(val));
        }

        public void StepTo(int val)
        {
            OnUIThread(() => progressBar1.Value = Math.Max(progressBar1.Minimum, Math.Min(progressBar1.Maximum, val)));
        }

        public void Destroy()
        {
            OnUIThread(TerminateByDelegateOnly);
        }
    }
}
