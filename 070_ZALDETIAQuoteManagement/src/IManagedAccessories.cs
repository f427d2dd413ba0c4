// IManagedAccessories: the managed accessories dialog the quote screen opens (FormSeparateShipDates, or a configured
// custom class), with the members the quote screen calls on it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.QuoteManagement
{
    public interface IManagedAccessories : IDisposable
    {
        void Initialize(Icon AppIcon, clsQuotation Quote, bool IsPOView, clsApplicationObject appObject);
        DialogResult ShowDialog();
        bool FormDirty { get; }
        List<ManagedAccessory> QuoteManagedAccessories();
    }
}
