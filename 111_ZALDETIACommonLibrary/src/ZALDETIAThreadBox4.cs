// ZALDETIAThreadBox4, ZALDETIAThreadBox5, used by 070's certify, book, lead time, order, server save and archive
// restore, and others: the modal progress dialog a worker thread is handed and drives through Invoke
// (IASIProgressCallback4), holding the progress control ZALDETIAThreadControl4.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAThreadBox4 : Form, IASIProgressCallback4
    {
        public delegate void NoParameterDelegate();
        public delegate void UpdateControlDelegateInt(int value);
        public delegate void UpdateControlDelegateString(string value);
        public delegate void UpdateControlDelegateBool(bool value);

        protected readonly ZALDETIAThreadControl4 m_oProgress;

        public ZALDETIAThreadBox4(string message, string caption)
        {
            m_oProgress = new ZALDETIAThreadControl4(message) { Dock = DockStyle.Fill };
            Controls.Add(m_oProgress);
            Text = caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(400, 130);
            // The handle is made on the caller's thread so that the worker can Invoke on the dialog before ShowDialog.
            CreateHandle();
            UICreated = true;
        }

        /// <summary>True once the dialog can take Invoke calls.</summary>
        public bool UICreated { get; private set; }

        public bool Canceled => m_oProgress.Canceled;

        /// <summary>
        /// Whether the dialog offers its Cancel button at all.
        /// </summary>
        public bool CancelButtonVisible
        {
            get { return m_oProgress.Controls.Find("btnCancel", true)[0].Visible; }
            set { m_oProgress.Controls.Find("btnCancel", true)[0].Visible = value; }
        }

        public void AbortWorkWithOptionalMessage(string Message) { m_oProgress.AbortWorkWithOptionalMessage(Message); }

        public void InitializeByDelegateOnly() { m_oProgress.InitializeByDelegateOnly(); }

        /// <summary>Ends the dialog when the work is done.</summary>
        public void TerminateByDelegateOnly()
        {
            m_oProgress.TerminateByDelegateOnly();
            DialogResult = Canceled ? DialogResult.Cancel : DialogResult.OK;
            Close();
        }

        public void TerminateWithoutDelegate() { m_oProgress.TerminateWithoutDelegate(); }

        public void CancelButtonEnable(bool Value) { m_oProgress.CancelButtonEnable(Value); }

        public void SetMin(int min) { m_oProgress.SetMin(min); }

        public void SetMax(int max) { m_oProgress.SetMax(max); }

        public void SetCurrentValue(int value) { m_oProgress.SetCurrentValue(value); }

        public void SetLabelValue(string value) { m_oProgress.SetLabelValue(value); }

        /// <summary>For work whose length is not known: the bar runs on its own (078's StatusThreadHelper).</summary>
        public void SetProgressBarStyleToMarquee() { m_oProgress.SetProgressBarStyleToMarquee(); }

        public bool ProgressBarVisible
        {
            get { return m_oProgress.Controls.Find("progBarProgress", true)[0].Visible; }
            set { m_oProgress.Controls.Find("progBarProgress", true)[0].Visible = value; }
        }

        /// <summary>
        /// Whether a busy animation is wanted; the dialog has none besides the marquee bar, so the flag is only kept.
        /// </summary>
        public bool AnimationVisible { get; set; }

        /// <summary>Whether the dialog handles the worker's exceptions itself (its progress control says).</summary>
        public bool HandlesExceptions => m_oProgress.HandlesExceptions;
    }

    /// <summary>
    /// The same dialog for work whose length is not known: its bar runs on its own.
    /// </summary>
    public class ZALDETIAThreadBox5 : ZALDETIAThreadBox4, IASIProgressCallback5
    {
        public ZALDETIAThreadBox5(string message, string caption) : base(message, caption)
        {
            m_oProgress.SetProgressBarStyleToMarquee();
        }
    }

    /// <summary>
    /// The dialog a worker waits on before it drives it (ZALDETIAThreadBox5).
    /// </summary>
    public interface IASIProgressCallback5
    {
        bool UICreated { get; }
    }
}
