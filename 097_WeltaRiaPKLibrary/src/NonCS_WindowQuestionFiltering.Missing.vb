Imports System.Runtime.CompilerServices

''' <summary>
''' The trace call the stile and rail filtering makes on a FenmeroTrace switch (a changed value of a parametric, as
''' "StartX changed: 1 -> 2"): it writes through FenmeroTrace when the switch traces information. Used by GFWOther.
''' </summary>
Friend Module TraceSwitchExtensions
    <Extension()>
    Friend Sub TraceInfoFormatted(ByVal source As TraceSwitch, ByVal traceSwitch As TraceSwitch, ByVal format As String,
                                  ByVal name As String, ByVal oldValue As Object, ByVal newValue As Object, ByVal unit As AWindow)
        FenmeroTrace.WriteLineIf(traceSwitch.TraceInfo, format, New Object() {name, oldValue, newValue}, unit)
    End Sub
End Module

''' <summary>
''' The PK library ids the base filtering calls through the library by name, as 150's Library names them (205: the
''' windowset's initial setup, WindowsetInitialSetup).
''' </summary>
Public Class Enumerations
    Public Enum ClassLibraries
        PrivateWindowsetLibrary = 205
    End Enum
End Class

''' <summary>
''' Which of an answer's names a lookup is given: the one the user sees (the stile and rail rail-shape filtering's only kind).
''' </summary>
Public Enum AnswerType
    AnswerVisible = 0
End Enum

''' <summary>
''' The stile and rail parametrics' shape of an answer of their questions (the Gallery's Panel Shapes): the ADP shape named as
''' the answer is, as NonCS_WindowQuestionFiltering.GetADPShapeFromAnswer names an answer's shape; None when no shape has
''' that name. Used by FilterHeadRailShapes.
''' </summary>
Public NotInheritable Class SnRParametricLibrary
    Private Sub New()
    End Sub

    Public Shared Function GetAnswerNameID(ByVal groupName As String, ByVal questionName As String, ByVal answerName As String,
                                           ByVal nameType As AnswerType) As ExtendedShapes
        Dim shape As ExtendedShapes = ExtendedShapes.None
        If [Enum].TryParse(answerName, False, shape) AndAlso [Enum].IsDefined(GetType(ExtendedShapes), shape) Then Return shape
        Return ExtendedShapes.None
    End Function
End Class
