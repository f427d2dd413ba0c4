// FormEditFaxSecondary, used by the fax form to add or edit one more fax number or e-mail address. It is the one-line
// entry window FormNumberEntry under the fax form's names.
using System.Drawing;

namespace ZALDETIA.CenterpointUI
{
    public class FormEditFaxSecondary : FormNumberEntry
    {
        public FormEditFaxSecondary(Icon icon, string data, string title)
            : base(icon, title, 32767, data)
        {
        }

        /// <summary>The number or address as entered (the fax form checks it).</summary>
        public string Data
        {
            get { return this.Number; }
        }
    }
}
