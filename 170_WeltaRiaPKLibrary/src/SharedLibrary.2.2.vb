' Returns the number of transoms for a windowset. Any product configuration other than the vinyl
' casement garden window gives 0. Otherwise it uses the "Garden Window Transom Count" layout
' question when that question exists and is above zero, and 1 when it does not.
Imports WeltaRia

Partial Public Class SharedLibrary

    Partial Public Class BayBowGWHelpers


        Public Shared Function GetGardenWindowTransomCount(ByVal windowset As AWindowset) As Integer
            If windowset.ProductConfiguration = ParadigmPlus.ProductConfigurations.paVinylCasementGardenWindow Then
                If Not IsNothing(windowset.LayoutQuestions("Garden Window Transom Count")) AndAlso windowset.LayoutQuestions("Garden Window Transom Count").CurrentFloatValue > 0 Then
                    ' CInt rounds to the nearest whole number and sends halves to the even
                    ' neighbour, so 2.6 gives 3, 2.5 gives 2, and 0.4 gives 0 even though it
                    ' passed the test above.
                    Return CInt(windowset.LayoutQuestions("Garden Window Transom Count").CurrentFloatValue)
                Else
                    Return 1
                End If
            Else
                Return 0
            End If
        End Function

    End Class
End Class
