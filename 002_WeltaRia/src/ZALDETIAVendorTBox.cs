// ZALDETIAVendorTBox, used by DealerVendorRemoteDataAccess: runs the thread that waits on a vendor system behind the
// modal ZALDETIAThreadBox, whose caption names the vendor at work.
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public static class ZALDETIAVendorTBox
    {
        public static DialogResult Show(Thread t, string message, string caption, DealerVendorProcess vendor)
        {
            if (vendor != null && !string.IsNullOrEmpty(vendor.Name))
                caption = caption + " - " + vendor.Name;
            return ASITBox.Show(t, message, caption);
        }
    }
}
