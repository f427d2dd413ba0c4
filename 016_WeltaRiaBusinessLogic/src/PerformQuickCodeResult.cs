namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The result of performing a quickcode based off the format of the quick code.
    /// </summary>
    public enum PerformQuickCodeResult
    {
        /// <summary>
        /// OK is 0. InvalidQuickCode and NormalQuickCode tell apart what format was found.
        /// </summary>
        OK,
        InvalidQuickCode,
        NormalQuickCode,
        // 165's product selection form's names: an invalid code, and a normal code that asks its layout questions.
        INVALID_CODE = InvalidQuickCode,
        REQUIRES_QUESTIONS = NormalQuickCode,
        // Named by the configurator's screens (132): the same results (PerformQuickCode returns no others).
        InvalidCode = InvalidQuickCode,
        LayoutQuestion = NormalQuickCode,
        Success = OK,
        // Named by 132's steps configurator: a normal code (its layout questions asked next) and a code applied (the
        // unit rebuilt).
        NeedAdditionalInformation = NormalQuickCode,
        UnitInvalidated = OK
    }
}
