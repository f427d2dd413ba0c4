// ASITBox, used by 005, 009, 054, 078, 154, 168 and 269: runs a worker thread behind the modal ZALDETIAThreadBox,
// which starts it on Load and closes when it ends.
using System.Threading;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public static class ASITBox
    {
        public static DialogResult Show(Thread t, string message, string caption)
        {
            return Show(t, message, caption, false, null, false, null);
        }

        /// <summary>data is handed to the thread's start (a ParameterizedThreadStart thread).</summary>
        public static DialogResult Show(Thread t, string message, string caption, object data)
        {
            return Show(t, message, caption, false, data, false, null);
        }

        public static DialogResult Show(Thread t, string message, string caption, bool cancelButton, object data)
        {
            return Show(t, message, caption, cancelButton, data, false, null);
        }

        /// <summary>With giveDialogToData the dialog is handed to setDialog with the data before it shows, so the
        /// thread can report its progress on it.</summary>
        public static DialogResult Show(Thread t, string message, string caption, bool cancelButton, object data, bool giveDialogToData, ZALDETIAThreadBox.SetThreadBoxInData setDialog)
        {
            using (ZALDETIAThreadBox box = new ZALDETIAThreadBox())
            {
                if (data != null)
                    box.Initialize(t, message, caption, cancelButton, data);
                else
                    box.Initialize(t, message, caption, cancelButton);
                if (giveDialogToData && setDialog != null)
                    setDialog(data, box);
                return box.ShowDialog();
            }
        }
    }
}
