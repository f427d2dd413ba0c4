' Extension helpers: one looks up a named parametric item and returns its f or sB field depending
' on the item type, falling back to a default; the other appends a layer container to an ArrayList
' only when it holds primes.
Imports DorroTo.RenderControl.Primes
Imports System.Runtime.CompilerServices

Module Extensions

    <Extension()>
    Public Function TryGetValue(ByVal params As ParametricItemList, ByVal name As String, ByVal defaultVal As Object) As Object
        Dim pi As ParametricItem = params.Item(name)
        If pi IsNot Nothing Then
            Select Case pi.ItemType
                Case ParametricItemType.StringFloat
                    Return pi.f
                Case ParametricItemType.StringString
                    Return pi.sB
            End Select
        End If
        ' Reached when the parameter is missing and also when its type is neither StringFloat nor
        ' StringString.
        Return defaultVal
    End Function

    <Extension()>
    Public Sub SafeAdd(ByVal al As ArrayList, ByVal layer As LayerContainer)
        ' Layers with no primes are skipped silently.
        If layer.oPrimes.Count > 0 Then al.Add(layer)
    End Sub

End Module
