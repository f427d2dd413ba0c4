/*
 * Show builds a WTSIBox from the message, caption and starting text and shows it modally. It then
 * writes the edited text back through the ref argument and returns the form's DialogResult.
 */
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
	public class FENMEROInputBox
	{
		static public DialogResult Show(string sMessage, string sCaption, ref string sInput)
		{
			WTSIBox oIB = new WTSIBox(sMessage, sCaption, sInput);
			oIB.ShowDialog();
			sInput = oIB.InputText;
			return oIB.DialogResult;
		}

		static public DialogResult Show(string sMessage, string sCaption, ref string sInput, Icon oIcon)
		{
			WTSIBox oIB = new WTSIBox(sMessage, sCaption, sInput, oIcon);
			oIB.ShowDialog();
			sInput = oIB.InputText;
			return oIB.DialogResult;
		}

	}
}
