namespace WeltaRia.BusinessLogic {
  public class SelectProductSelectionAnswerReturn {
    public QuestionInformation NewQuestion { get; set; }
    public AWindowset ProductSelectionWindowset { get; set; }
    public int NewQuestionIndex { get; set; }
    /// <summary>
    /// Null means existing options were not checked for validity; true or false is the result of
    /// that check.
    /// </summary>
    public bool? ApplyLineDefaults { get; set; } // Nullable to allow for not assessing whether existing QOs are still valid
  }
}
