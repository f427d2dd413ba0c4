''' <summary>
''' The question filtering PK library's class (id 210), on 127's GeneratedScript_WindowQuestionFiltering: the class that
''' 150's Library, 082's Common and the other PK libraries ask PK 210 for by name. It adds no rule of its own, so the
''' generated and base rules run unchanged.
''' </summary>
Public Class WindowQuestionFiltering
    Inherits GeneratedScript_WindowQuestionFiltering
End Class
