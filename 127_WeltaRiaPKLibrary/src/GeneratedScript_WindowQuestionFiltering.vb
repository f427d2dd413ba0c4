Imports WeltaRia.DataAccessInterface
Imports System.Windows
Imports WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
End Class
