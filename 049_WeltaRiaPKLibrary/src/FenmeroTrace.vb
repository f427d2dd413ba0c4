Imports System.Runtime.CompilerServices
Imports ZALDETIA.CommonLibrary

''' <summary>
''' Trace switches are looked up by their first constructor argument. Renaming a switch
''' disconnects any existing setting for it.
''' </summary>
Public Module FenmeroTrace

    ' This is used to trace the stile and rail checking it is enabled by adding in the FenmeroTrace.ini
    Public StileAndRail As TraceSwitch = New TraceSwitch("StileAndRail", "StileAndRail")
    ' This is used to trace the Groove Addition/ Search & Modify / Size checking it is enabled by adding in the CW_Trace.ini
    Public Grooves As TraceSwitch = New TraceSwitch("Grooves", "Grooves")
    'This is used to trace the Eds System renaming for grille and glass components it is enabled by adding in the CW_Trace.ini
    Public EdsSystemAdp As TraceSwitch = New TraceSwitch("EdsSystemAdp", "EdsSystemAdp")
    'This is used to trace the Dimension code it is enabled by adding in the CW_Trace.ini
    Public DimensionChange As TraceSwitch = New TraceSwitch("DimensionChange", "DimensionChange")
    ''' <summary>
    ''' Same pattern as the switches above: the name given here is the one its level is
    ''' configured under.
    ''' </summary>
    Public DesignPressure As New TraceSwitch("DesignPressure", "DesignPressure")
    Public Descriptions As New TraceSwitch("Descriptions", "Descriptions")

#Region " Overload Versions to FENMERO Trace "

    ''' <summary>
    ''' CallerMemberName fills memberName with the calling member's name whenever the caller
    ''' leaves it out.
    ''' </summary>
    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal unit As AWindow, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub

    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal message As String, _
                           ByVal unit As AWindow, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub

    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal message As String, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub

    'Leaving the string character for now in case someone wants to trace
    'the 'message' as an enum value.
    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal messageFormat As String, _
                           ByVal args() As Object, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub

    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal messageFormat As String, _
                           ByVal args() As Object, ByVal unit As AWindow, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub

    Public Sub WriteLineIf(ByVal condition As Boolean, ByVal messageFormat As String, _
                           ByVal args() As Object, ByVal obj As Object, <CallerMemberName> Optional ByVal memberName As String = Nothing)
    End Sub
#End Region

#Region "Information Reporters"

    ''' <summary>
    ''' Returns "Null" instead of throwing, so it can be placed directly inside trace messages.
    ''' Example: "SU Type: 'X' SU Name: 'A' VI: '1'".
    ''' </summary>
    Public Function ReportSubUnitInfo(ByVal unit As AWindow) As String

        If unit Is Nothing Then Return "Null"

        Return String.Format("SU Type: '{0}' SU Name: '{1}' VI: '{2}'",
                             unit.SubUnitType.ToString,
                             unit.SubUnitName,
                             unit.VisualIndicator)
    End Function
#End Region

End Module
