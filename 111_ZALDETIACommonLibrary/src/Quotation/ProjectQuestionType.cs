//BCS-80802:  new enum with the same name but does not conflict with same-named class in library ZALDETIA.CommonLibrary

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// An enum that identifies the type of a project question for the purposes
    /// of end-user customization of questions.
    /// </summary>
	public enum ProjectQuestionType : int
    {
        /// <summary>Indicates the question is free text</summary>
        FreeText = 0,
        /// <summary>Indicates the question is a combo</summary>
        ComboBox,
        /// <summary>Indicates the question is a date picker</summary>
        DatePicker,
        /// <summary>Indicates the question is notes</summary>
        Notes
    }
}
