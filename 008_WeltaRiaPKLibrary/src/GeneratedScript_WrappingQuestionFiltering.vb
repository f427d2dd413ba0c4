''' <summary>
''' The generated question filtering layer under 008's GeneratedScript_TransformLogic and 184's
''' BrickmouldDimensionCalculator, which override NonCS_WindowQuestionFiltering's hooks (WindowTransformRules,
''' WrappingQuestionFiltering, ...) through it. It adds no rule of its own, so the base hooks run unchanged where its
''' heirs override none.
''' </summary>
Public Class GeneratedScript_WrappingQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
End Class
