/*
 * Three delegate types. Two take no arguments; OnRefreshLinesHander takes a quote and a
 * header-refresh flag.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public delegate void OnCalculateSetupCharges();

    public delegate void OnRefreshLinesHander(clsQuotation Quote, bool RefreshQuoteHeader);

    public delegate void OnRefreshSetupCharges();
}
