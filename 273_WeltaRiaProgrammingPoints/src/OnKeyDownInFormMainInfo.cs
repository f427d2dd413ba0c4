/*
 * Quote-level parameter object that wraps a Windows Forms KeyEventArgs with a separate Handled
 * flag. That flag starts false and is distinct from the Handled property on the event args
 * themselves.
 */
using System;
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    public class OnKeyDownInFormMainInfo : BaseQuoteProgrammingPointParams
    {
        public OnKeyDownInFormMainInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, KeyEventArgs eventArgs)
            : base(appObject, quote)
        {
            EventArgs = eventArgs;
        }

        public bool Handled { get; set; }
        public KeyEventArgs EventArgs { get; set; }
    }
}
