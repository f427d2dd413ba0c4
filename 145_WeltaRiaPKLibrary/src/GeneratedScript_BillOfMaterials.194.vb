' Works out bill-of-materials values for one window under a given assembly and instruction,
' returning each as text and writing a BOM history entry after each step. The 869 case chooses its
' arithmetic by the window's iGPI code. Codes 1 and 5 start from the "GetGrillNumberHighValue"
' custom routine, and code 5 then subtracts one. Code 2 adds the "GetGrillSupportHigh" and
' "GetGrillVDLO" routine results. The 678 case returns a fixed text. History entries carry the
' rule numbers, so the log follows the order in which the value was built.
Option Strict Off
Option Explicit On

Imports ADODB
Imports ZALDETIA.DataObjects
Imports WeltaRia.AShape2dPoint
Imports WeltaRia.PKLibrary.CADDrawRoutineEnum
Imports System.Linq

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WNA - Private methods that support WNA routine "
#End Region

#Region " WNA - Determine BOM value for Window/Instruction "
    Private Function GetWindowInstructionValue_Case869(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        Dim theWindow As WeltaRia.AWindow = SourceWindow
        Dim theVsaWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim theGrilleApp As WeltaRia.AGrilleApp = Nothing
        theVsaWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As BOMRule = New BOMRule With {.Window = theWindow, .Wrapping = theVsaWrapping, .GrilleApp = theGrilleApp}
        Dim sValue As String = String.Empty
        ' Single working values used as parse targets for FormatAsSingle; they start at zero
        ' before any branch runs.
        Dim dblOriginalValue, dblReturnValue As Single
        dblOriginalValue = 0
        dblReturnValue = 0

        ' The iGPI code read from this wrapper is the only thing that decides which branches below
        ' run.
        Dim windowInfo As WindowInfo_WNAIV869 = New WindowInfo_WNAIV869(theWindow)

        ' One parameter object is shared by every CustomBOMValue call in this method.
        Dim routineParameters As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Runs first so that the iGPI 5 branch below has a starting value to subtract from.
        If windowInfo.iGPI = 1 OrElse
           windowInfo.iGPI = 5 Then
            'GetGrillNumberHighValue
            sValue = CustomBOMValue("GetGrillNumberHighValue", New CustomBOMValueParam(routineParameters))
            sReturnValue = sValue

            'Custom Function Rule
            AddHistoryLogEntryCustomFunctionRule(70225, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Value, "GetGrillNumberHighValue")
        End If

        ' Example: a high value of "4" parses to 4, minus 1 gives "3". A non-numeric but non-empty
        ' result is left unchanged. An empty result becomes the m_sError text for rule 70226.
        If windowInfo.iGPI = 5 Then
            'Subtraction Value Rule
            sValue = "1"
            If FormatAsSingle(sReturnValue, dblOriginalValue) Then
                If FormatAsSingle(sValue, dblReturnValue) Then
                    dblOriginalValue -= dblReturnValue
                    sReturnValue = SingleToString(dblOriginalValue)
                Else
                    sReturnValue = sValue
                End If
            Else
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "70226", "subtract from")
                End If
            End If

            Const sDescriptionAdd226 As String = "1"
            'Standard Value Rule
            AddHistoryLogEntryStandardValueRule(70226, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtraction, BomHistoryTargets.Value, sDescriptionAdd226)
        End If

        ' Codes 1 and 5 never reach here, so this branch starts from whatever GetGrillSupportHigh
        ' returns.
        If windowInfo.iGPI = 2 Then
            'Add Value Rule

            'Case 2
            'GetGrillSupportHigh
            sValue = CustomBOMValue("GetGrillSupportHigh", New CustomBOMValueParam(routineParameters))
            sReturnValue = sValue

            'Custom Function Rule
            AddHistoryLogEntryCustomFunctionRule(70228, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Value, "GetGrillSupportHigh")

            'GetGrillVDLO
            sValue = CustomBOMValue("GetGrillVDLO", New CustomBOMValueParam(routineParameters))

            ' Example: a support height of "10" plus a VDLO of "2.5" gives "12.5". If VDLO does
            ' not parse, the VDLO text itself becomes the result. If the first value is empty, the
            ' result is the error text for rule 70230.
            If FormatAsSingle(sReturnValue, dblOriginalValue) Then
                If FormatAsSingle(sValue, dblReturnValue) Then
                    dblOriginalValue += dblReturnValue
                    sReturnValue = SingleToString(dblOriginalValue)
                Else
                    sReturnValue = sValue
                End If
            Else
                If sReturnValue.Length = 0 Then
                    sReturnValue = String.Format(m_sError, "70230", "add to")
                End If
            End If

            'Custom Function Add Rule
            AddHistoryLogEntryCustomFunctionRule(70230, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addition, BomHistoryTargets.Value, "GetGrillVDLO")
        End If

        ' Empty when iGPI is none of 1, 2 or 5.
        Return sReturnValue
    End Function
#End Region
#Region " WNA - Determine BOM value for Window/Instruction "

    Private Function GetWindowInstructionValue_Case678(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty
        Dim theWindow As WeltaRia.AWindow = SourceWindow
        Dim theVsaWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim theGrilleApp As WeltaRia.AGrilleApp = Nothing
        theVsaWrapping = theWindow.ParentWrapping
        theGrilleApp = theWindow.Grilleapp
        Dim theRule As BOMRule = New BOMRule With {.Window = theWindow, .Wrapping = theVsaWrapping, .GrilleApp = theGrilleApp}
        Dim sValue As String = String.Empty
        Dim bResult As Boolean = True

        ' bResult is set to True just above, so this value is always set and logged.
        If bResult Then
            'Case 678
            'Machined for BM
            sValue = "Machined for BM"
            sReturnValue = sValue

            'Standard Value Rule
            AddHistoryLogEntryStandardValueRule(57670, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Value, "Machined for BM")
        End If

        ' Always the text "Machined for BM" logged under rule 57670.
        Return sReturnValue
    End Function

#End Region

End Class
