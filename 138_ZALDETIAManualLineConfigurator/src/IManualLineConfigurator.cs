/*
 * Contract for editing one manual quote line: LoadLine, StartNewLine or CreateNewLine sets
 * CurrentLine, ValidateLine returns error text, and SaveCommand produces SavedLine.
 */
using System.Windows.Input;

using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.ManualLineConfigurator
{
    public interface IManualLineConfigurator
    {
        IManualLine CurrentLine { get; set; }
        clsLineItemMaster SavedLine { get; set; }

        ICommand SaveCommand { get; set; }

        void LoadLine(clsQuotation quote, clsLineItemMaster lineItemMaster, bool isReadOnly);
        void StartNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster);
        void CreateNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster, IManualLine line);
        string ValidateLine();
    }
}
