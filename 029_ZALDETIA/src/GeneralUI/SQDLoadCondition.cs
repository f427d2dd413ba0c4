/*
 * Names the steps at which selected quote data gets loaded.
 */
namespace ZALDETIA.GeneralUI {
    public enum SQDLoadCondition { 
        LoadForm,
        AddRow,
        EditRow,
        RemoveRow,
        // Named by 009 (FormLISelect).
        FORNEWLINES, ONLYUPDATESAVAILABLE
    }
}
