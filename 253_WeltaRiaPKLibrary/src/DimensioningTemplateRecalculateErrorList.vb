Imports System.Collections.Generic
Imports System.Text
Imports WeltaRia.Interface

''' <summary>
''' Class personality of DimensioningTemplate Recalculate Error List
''' </summary>
Public Class DimensioningTemplateRecalculateErrorList
    Inherits ADimensioningTemplateRecalculateErrorList
#Region "Constructors"
#End Region

End Class
''' <summary>
''' Abstract class for defining DimensioningTemplate Recalculate Error List class
''' </summary>
Public MustInherit Class ADimensioningTemplateRecalculateErrorList
    Inherits List(Of IDimensioningTemplateRecalculateError)
    Implements IDimensioningTemplateRecalculateErrorList

#Region "Constructors"
    Public Sub New()
    End Sub
#End Region


#Region "Public Functions"
    ''' <summary>
    ''' Gets overall messages from recalculate errors in the list
    ''' </summary>
    Public Function GetOverallMessage() As String Implements IDimensioningTemplateRecalculateErrorList.GetOverallMessage
        Dim mb As New Text.StringBuilder
        For Each dtre As IDimensioningTemplateRecalculateError In Me
            ' AppendLine puts a line break after every message, including the last. Two errors
            ' "A" and "B" give "A", line break, "B", line break. An empty list gives an empty
            ' string. A Nothing entry throws NullReferenceException.
            mb.AppendLine(dtre.Message)
        Next
        Return mb.ToString
    End Function
    ''' <summary>
    ''' Converts recalculate error list to array 
    ''' </summary>
    Public Overloads Function ToArray() As IDimensioningTemplateRecalculateError() Implements IDimensioningTemplateRecalculateErrorList.ToArray
        ' List.ToArray copies the items, so later changes to the list do not show in the
        ' returned array.
        Return MyBase.ToArray

    End Function

#End Region
End Class
