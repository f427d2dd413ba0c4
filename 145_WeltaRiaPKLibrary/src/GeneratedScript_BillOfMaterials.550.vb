' Works out part values for a window's bill of materials: each GetWindowPartValue_Case function
' takes a source window plus assembly and part IDs and returns the value as a string. Most return
' a fixed quantity. The others start from a looked-up measurement, either the overall width from
' CustomBOMValue or the frame and glass heights, and run it through a chain of arithmetic steps.
' Every step writes into one running string, strReturnValue, and a history entry is logged right
' after it, so the history holds each intermediate value in order. Numbers are parsed with
' FormatAsSingle and written back with SingleToString, so callers only ever see strings.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Math
Imports ZALDETIA.Services
Imports ZALDETIA.Data
Imports ZALDETIA.DataObjects
Imports ZALDETIA.Foundation.Utilities
Imports WeltaRia
Imports ZALDETIA.PKAutomation

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Bill of Material Functions"
#Region "General Window Functions"
#Region "Part Values"
    ''' <summary>
    ''' Returns the fixed quantity "1" whatever the window's size. AssemblyID and PartID do not
    ''' affect the result; they are only passed on to the history entry. Every history call in this
    ''' class passes -1 in the same two argument positions.
    ''' </summary>
    Private Function GetWindowPartValue_Case332(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        ' Reads properties of SourceWindow, so a Nothing window throws a NullReferenceException
        ' here, before any value or history entry exists.
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        ' The rule object groups the window with its parent wrapping and grille app, which were
        ' read just above.
        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            ' Logged as SetValue on the part list, so the history shows a value being set rather
            ' than computed. The last argument repeats the literal that was assigned.
            AddHistoryLogEntryStandardValueRule(55319, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Divides the window's overall width by 12, then rounds with a 0.5 step in the Up direction.
    ''' For example, a width of 40 gives 40 / 12 ≈ 3.333 before rounding is applied.
    ''' </summary>
    Private Function GetWindowPartValue_Case274(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        Dim numResult As Single = 0
        Dim numValue As Single = 0

        ' Ties the window to AssemblyID for the lookup. The custom value call receives it wrapped
        ' in a CustomBOMValueParam.
        Dim objLookupAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The custom function's string becomes the starting value unchanged. It is logged
            ' before any check, so an empty or non-numeric width still appears in the history.
            strResult = CustomBOMValue("GetOverallWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(objLookupAttributes))
            strReturnValue = strResult
            AddHistoryLogEntryCustomFunctionRule(51225, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "GetOverallWidth")
            ' strResult is reused to hold the divisor text; the width has already moved into
            ' strReturnValue.
            strResult = "12"
            ' Both operands must convert to Single. If the running value does not convert, it is
            ' kept as it is. Only when it is empty is it replaced by m_sError, formatted with this
            ' step's number and the verb "divide by". If the divisor does not convert, its text
            ' becomes the result.
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult /= numValue
                    ' Rounding runs only on the branch where the division happened. A
                    ' carried-forward or error value is logged and returned without rounding.
                    numResult = Round(numResult, 0.5F, RoundingDirections.Up)
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    strReturnValue = String.Format(m_sError, "51226", "divide by")
                End If
            End If
            ' This Divide entry is written whichever branch ran, so it records the final string,
            ' including any error text.
            AddHistoryLogEntryStandardValueRule(51226, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.PartList, "12")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Performs the same width-divided-by-12 calculation as Case274, with its history and error
    ''' number pair being 51227 and 51228. A change to the rule in one of these functions should be
    ''' checked against the others that share it.
    ''' </summary>
    Private Function GetWindowPartValue_Case275(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        Dim numResult As Single = 0
        Dim numValue As Single = 0

        Dim objLookupAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' Lookup attributes built above feed the custom function; the width string it returns
            ' is the only input that varies between windows.
            strResult = CustomBOMValue("GetOverallWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(objLookupAttributes))
            strReturnValue = strResult
            AddHistoryLogEntryCustomFunctionRule(51227, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "GetOverallWidth")
            strResult = "12"
            ' A width that does not convert is passed through unchanged, so an empty or unusable
            ' width never reaches the division.
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult /= numValue
                    numResult = Round(numResult, 0.5F, RoundingDirections.Up)
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    ' The error text carries 51228, the same number as the Divide history entry
                    ' below, so an error showing in the result can be matched to its log line.
                    strReturnValue = String.Format(m_sError, "51228", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51228, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.PartList, "12")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1", logged under 51847. Apart from that number it matches Case332.
    ''' </summary>
    Private Function GetWindowPartValue_Case277(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(51847, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1", logged under 51846. The numbers for Case277 and Case278 run opposite to the
    ''' case order, so history entries should be looked up by number, not by position.
    ''' </summary>
    Private Function GetWindowPartValue_Case278(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(51846, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Fixed quantity "1" logged under 53008. The window's wrapping and grille app are still read
    ''' first, so a window without them behaves the same as in the computed cases.
    ''' </summary>
    Private Function GetWindowPartValue_Case279(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(53008, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 50309. Case267 uses 50308 and Case269 uses 50310 for the
    ''' same constant.
    ''' </summary>
    Private Function GetWindowPartValue_Case268(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50309, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 50310. There is no lookup, so the result never depends on
    ''' AssemblyID or PartID.
    ''' </summary>
    Private Function GetWindowPartValue_Case269(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50310, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 50632.
    ''' </summary>
    Private Function GetWindowPartValue_Case270(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50632, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Computes (frame height − left glass height − 3) / 2 / 79, rounded with a 0.25 step in the Up
    ''' direction. For example, a frame height of 60 and a glass height of 40 give 60 − 40 = 20,
    ''' then 17, then 8.5, then 8.5 / 79 ≈ 0.1076 before rounding. Each step reads the previous
    ''' step's string, so the order of the blocks is the order of the formula.
    ''' </summary>
    Private Function GetWindowPartValue_Case271(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        Dim numResult As Single = 0
        Dim numValue As Single = 0

        ' One lookup attribute object serves both the window dimension lookup and the glass
        ' dimension lookup below.
        Dim objLookupAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' Frame Height comes from GetWindowDimensionValue. It is logged as a virtual function
            ' rule, with the dimension name passed as the argument list.
            strResult = GetWindowDimensionValue(objLookupAttributes, "Frame Height")
            strReturnValue = strResult
            AddHistoryLogEntryVirtualFunctionRule(50656, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "Get Dimension Value (Window)", _
                    New String() {"Frame Height"})
            ' The left glass height is fetched before the frame height is checked, so the glass
            ' lookup runs even when the first value turns out to be unusable.
            strResult = GetGlassDimension(objLookupAttributes, "Left Glass", "Height")
            ' Subtracts the glass height. If the frame height does not convert, it carries
            ' forward, and an empty one becomes the 50655 error text. If the glass height does not
            ' convert, the glass string replaces the running value.
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult -= numValue
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    strReturnValue = String.Format(m_sError, "50655", "subtract from")
                End If
            End If
            ' The log records the glass lookup's name and both of its arguments next to the value
            ' after subtraction.
            AddHistoryLogEntryVirtualFunctionRule(50655, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.PartList, "Get Glass Dimension", _
                    New String() {"Left Glass", "Height"})
            ' The fixed 3 is taken from the output of the glass step, not from the raw frame
            ' height.
            strResult = "3"
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult -= numValue
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    ' Any error text set by an earlier step is non-empty, so it passes through
                    ' here unchanged. This step's own message with 50657 appears only when the
                    ' running value is empty.
                    strReturnValue = String.Format(m_sError, "50657", "subtract from")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(50657, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.PartList, "3")
        End If

        ' This block continues on the same strReturnValue, so it must stay after the subtraction
        ' block. Moving it earlier would halve the frame height alone.
        If True Then
            strResult = "2"
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    ' No rounding is applied at this stage; the fractional half is kept for the
                    ' next division.
                    numResult /= numValue
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    strReturnValue = String.Format(m_sError, "57604", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(57604, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.PartList, "2")
        End If

        If True Then
            ' The divisor 79 is applied to the already halved value. Rounding happens only here,
            ' at the end of the chain, so earlier fractions are not lost.
            strResult = "79"
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult /= numValue
                    ' The step here is 0.25, unlike the 0.5 step used in the width-based
                    ' functions.
                    numResult = Round(numResult, 0.25F, RoundingDirections.Up)
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    strReturnValue = String.Format(m_sError, "50658", "divide by")
                End If
            End If
            ' This final Divide entry holds the returned value, whether it is numeric or error
            ' text from any earlier step.
            AddHistoryLogEntryStandardValueRule(50658, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.PartList, "79")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' The only fixed-value function here that returns "2" rather than "1"; it is logged under
    ''' 50969 with the literal "2".
    ''' </summary>
    Private Function GetWindowPartValue_Case272(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "2"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50969, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "2")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Repeats the width / 12 rule of Case274 and Case275, logged under 51221 for the lookup and
    ''' 51224 for the division.
    ''' </summary>
    Private Function GetWindowPartValue_Case273(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        Dim numResult As Single = 0
        Dim numValue As Single = 0

        Dim objLookupAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If True Then
            ' The overall width arrives as a string. An empty return leads to the 51224 error text
            ' below.
            strResult = CustomBOMValue("GetOverallWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(objLookupAttributes))
            strReturnValue = strResult
            AddHistoryLogEntryCustomFunctionRule(51221, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "GetOverallWidth")
            strResult = "12"
            If FormatAsSingle(strReturnValue, numResult) Then
                If FormatAsSingle(strResult, numValue) Then
                    numResult /= numValue
                    numResult = Round(numResult, 0.5F, RoundingDirections.Up)
                    strReturnValue = SingleToString(numResult)
                Else
                    strReturnValue = strResult
                End If
            Else
                If strReturnValue.Length = 0 Then
                    ' The error number matches the Divide entry logged after this If block.
                    strReturnValue = String.Format(m_sError, "51224", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(51224, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.PartList, "12")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" logged under 49488. Case259 uses 49487 and Case260 uses 49489, so these numbers
    ''' do not follow the case order.
    ''' </summary>
    Private Function GetWindowPartValue_Case262(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49488, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 85258, the largest history number in this class.
    ''' </summary>
    Private Function GetWindowPartValue_Case263(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(85258, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 49570. Case265 uses 49569, so this pair also runs opposite to the
    ''' case order.
    ''' </summary>
    Private Function GetWindowPartValue_Case264(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49570, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 49569.
    ''' </summary>
    Private Function GetWindowPartValue_Case265(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49569, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 49717.
    ''' </summary>
    Private Function GetWindowPartValue_Case266(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49717, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 50308, next to the 50309 used by Case268.
    ''' </summary>
    Private Function GetWindowPartValue_Case267(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50308, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 50144. Case253 and Case254 follow with 50145 and 50146.
    ''' </summary>
    Private Function GetWindowPartValue_Case252(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50144, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 50145.
    ''' </summary>
    Private Function GetWindowPartValue_Case253(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50145, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Returns "1" with history number 50146.
    ''' </summary>
    Private Function GetWindowPartValue_Case254(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(50146, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 49487.
    ''' </summary>
    Private Function GetWindowPartValue_Case259(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49487, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 49489.
    ''' </summary>
    Private Function GetWindowPartValue_Case260(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49489, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 49490.
    ''' </summary>
    Private Function GetWindowPartValue_Case261(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            AddHistoryLogEntryStandardValueRule(49490, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
    ''' <summary>
    ''' Constant "1" logged under 32766. Like the other fixed cases, the window is dereferenced
    ''' first, so it must not be Nothing.
    ''' </summary>
    Private Function GetWindowPartValue_Case242(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim strReturnValue As String = String.Empty

        Dim objWindow As AWindow = SourceWindow
        Dim WindowWrapping As MIREVELWrapping = Nothing
        Dim WindowGrilleApp As AGrilleApp = Nothing
        WindowWrapping = objWindow.ParentWrapping
        WindowGrilleApp = objWindow.Grilleapp

        Dim objRule As New NonCS_BillOfMaterials.BOMRule
        objRule.Window = objWindow
        objRule.Wrapping = WindowWrapping
        objRule.GrilleApp = WindowGrilleApp

        Dim strResult As String = String.Empty
        If True Then
            strResult = "1"
            strReturnValue = strResult
            ' SetValue with literal "1". This is the last history entry, and the history number is
            ' its only difference from the other fixed-quantity functions.
            AddHistoryLogEntryStandardValueRule(32766, strReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartList, "1")
        End If

        Return strReturnValue
    End Function
#End Region
#End Region
#End Region

End Class
