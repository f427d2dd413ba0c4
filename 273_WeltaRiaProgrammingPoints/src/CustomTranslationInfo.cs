/*
 * Hands a translation programming point the quote, the application object and the culture
 * currently in use, kept in a settable CultureInfo property.
 */
using System.Data.OleDb;
using ZALDETIA.ApplicationObject;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class CustomTranslationInfo : BaseQuoteProgrammingPointParams
    {
        public CustomTranslationInfo(clsQuotation quote, clsApplicationObject appObject, CultureInfo currentCulture)
            : base(appObject, quote)
        {
            CultureInfo = currentCulture;
        }

        public CultureInfo CultureInfo { get; set; }
    }
}
