' Computes the string value that each bill-of-materials case produces for a window part, with one
' private function per case number, all in a partial class that inherits NonCS_BillOfMaterials.
' Each case entry function reads the window's parent wrapping and grille application into a new
' BOMRule, then runs one or more rules. A rule either sets the result string rc, or parses rc to
' Single, applies one arithmetic step and converts it back. After each rule changes rc it writes a
' history entry through the inherited AddHistoryLogEntry methods, so the log holds the value as it
' stood after that step. Case 542 branches into helper functions by series ID and then by frame
' width, passing rc and the shared window data in and taking rc back; the other cases set
' constants, choose by series ID, sPType text or base type, or call named custom library
' functions.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    
    ''' <summary>
    ''' Entry point for case 542. It builds WindowInfo_WNPV542 and the lookup attributes once, then
    ''' passes them to one of two rule chains chosen by iSeriesID. The two series tests are exact
    ''' complements, so exactly one chain runs, and its return value becomes the result.
    ''' </summary>
    Private Function GetWindowPartValue_Case542(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        ' rc starts as String.Empty and is passed by value into the chosen chain; only the string
        ' the chain returns replaces it here.
        Dim rc As String = String.Empty
        
        ' SourceWindow must not be Nothing, because the ParentWrapping read that follows
        ' dereferences it and would throw NullReferenceException.
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        ' The wrapping and grille application are read straight from the window and stored on the
        ' BOMRule as they are, with no check for Nothing.
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create new instance of the WindowInfo structure
        Dim winProps As New WindowInfo_WNPV542(oWin)
        
        ' *** create new instance of the AttribInfo structure
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
            ' Any series other than 21 to 24 takes this chain; for example, iSeriesID 5 runs
            ' R89010 with its 68.5 width threshold.
            rc = GetWindowPartValue_Case542_R89010(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ' Series 21, 22, 23 and 24 take the chain with the 70.25 threshold. This test is the
            ' exact negation of the one above, so only one chain assigns rc.
            rc = GetWindowPartValue_Case542_R89011(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' First chain. It chooses by winProps.DV1_FrameWidthValue between the constant 1 (width up to
    ''' 68.5) and a width-scaled value (width above 68.5). A width of exactly 68.5 gets the
    ''' constant, because the first test is inclusive.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R89010(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' *** Original DV1 Parameter In Rule - False
        If winProps.DV1_FrameWidthValue <= 68.5! Then
            ' Widths at or below 68.5, such as 60, produce "1".
            rc = GetWindowPartValue_Case542_R88085(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.DV1_FrameWidthValue > 68.5! Then
            ' Widths above 68.5, such as 80, produce the scaled value computed in R88088.
            rc = GetWindowPartValue_Case542_R88088(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Each branch overwrites rc rather than combining with the value passed in, so the result
        ' comes only from the branch that ran.
        Return rc
    End Function
    
    ''' <summary>
    ''' Sets the constant "1" and discards the incoming rc.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R88085(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        If True Then
            sTemp = "1"
            rc = sTemp
            ' The history entry carries rule number 88084, which differs from the number in this
            ' function's name, with action Set and "1" as both value and operand.
            AddHistoryLogEntryStandardValueRule(88084, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Computes (Frame Width − 2.375) ÷ 68.5 × 1.1 as a string, one step at a time. Worked example:
    ''' width 80 gives 77.625, then about 1.1332117, then about 1.2465328, before SingleToString
    ''' formats each intermediate result.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R88088(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rcD1 As Single
        Dim rcD2 As Single
        Dim sTemp As String = String.Empty
        ' rcD1 and rcD2 are read only after FormatAsSingle succeeds on them in each step below.
        rcD1 = CType(0, Single)
        rcD2 = CType(0, Single)
        If True Then
            ' The width used in the arithmetic is read here as text through
            ' GetWindowDimensionValue. This is a separate read from the DV1_FrameWidthValue that
            ' chose this branch.
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sTemp
            ' The first history entry records the raw width string as a virtual-function step,
            ' before any arithmetic.
            AddHistoryLogEntryVirtualFunctionRule(88079, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "Get Dimension Value (Window)", "Frame Width")
            sTemp = "2.375"
            ' The arithmetic runs only when both the running text and the constant operand parse
            ' as Single; otherwise rc stays as text.
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' For example, 80 − 2.375 = 77.625.
                    rcD1 -= rcD2
                    rc = SingleToString(rcD1)
                Else
                    ' If the constant operand does not parse, rc becomes the operand's own text
                    ' rather than an error message.
                    rc = sTemp
                End If
            Else
                ' A non-empty rc that does not parse passes through this step unchanged. Only an
                ' empty rc is replaced by the m_sError message, filled with the rule number and
                ' the words "subtract from".
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88086", "subtract from")
                End If
            End If
            ' Logged after the subtraction, so the entry holds the result (77.625 in the example),
            ' with 2.375 as the operand.
            AddHistoryLogEntryStandardValueRule(88086, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Subtract, BomHistoryTargets.PKValue, "2.375")
            sTemp = "68.5"
            ' The subtraction result is parsed again from its text, so any rounding SingleToString
            ' applied carries into the division.
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' The divisor is the non-zero constant 68.5; for example, 77.625 ÷ 68.5 ≈
                    ' 1.1332117.
                    rcD1 /= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    ' This error text uses rule 88089 and "divide by", and appears only if rc
                    ' arrived at this step empty.
                    rc = String.Format(m_sError, "88089", "divide by")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(88089, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Divide, BomHistoryTargets.PKValue, "68.5")
            ' Final scaling by 1.1; for example, 1.1332117 × 1.1 ≈ 1.2465328. Just above the
            ' threshold, width 70 gives 67.625 ÷ 68.5 × 1.1 ≈ 1.0859489.
            sTemp = "1.1"
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    rcD1 *= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                ' A non-empty width text that never parsed keeps its exact text through all three
                ' steps, and each step still writes a history entry with it.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88087", "multiply by")
                End If
            End If
            ' Last history entry of this chain, holding the final scaled value the function
            ' returns.
            AddHistoryLogEntryStandardValueRule(88087, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Multiply, BomHistoryTargets.PKValue, "1.1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Second chain, used for series 21 to 24. It works like R89010 but with a threshold of 70.25;
    ''' a width of exactly 70.25 takes the constant branch.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R89011(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' *** Original DV1 Parameter In Rule - False
        If winProps.DV1_FrameWidthValue <= 70.25! Then
            ' For example, width 70 gives "1".
            rc = GetWindowPartValue_Case542_R89012(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.DV1_FrameWidthValue > 70.25! Then
            ' For example, width 80 runs R89013.
            rc = GetWindowPartValue_Case542_R89013(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Sets "1", replacing whatever rc came in.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R89012(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTemp As String = String.Empty
        If True Then
            sTemp = "1"
            rc = sTemp
            ' The history entry carries rule number 89009, with "1" as both value and operand.
            AddHistoryLogEntryStandardValueRule(89009, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Computes (Frame Width − 2.5) ÷ 68.75 × 1.1 with the same parse, operate and format steps as
    ''' R88088. Worked example: width 80 gives 77.5, then about 1.1272727, then 1.24.
    ''' </summary>
    Private Function GetWindowPartValue_Case542_R89013(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV542, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim rcD1 As Single
        Dim rcD2 As Single
        Dim sTemp As String = String.Empty
        rcD1 = CType(0, Single)
        rcD2 = CType(0, Single)
        If True Then
            ' The width text comes from GetWindowDimensionValue, not from winProps, just as in the
            ' first chain.
            sTemp = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sTemp
            ' Logged as rule 89014 with the raw width, before the subtraction.
            AddHistoryLogEntryVirtualFunctionRule(89014, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "Get Dimension Value (Window)", "Frame Width")
            sTemp = "2.5"
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' For example, 80 − 2.5 = 77.5.
                    rcD1 -= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    ' An empty rc yields the m_sError text for rule 89015. A non-empty rc that
                    ' does not parse is kept as it is and flows through the later steps.
                    rc = String.Format(m_sError, "89015", "subtract from")
                End If
            End If
            ' Logged with the subtraction result and "2.5" as the operand.
            AddHistoryLogEntryStandardValueRule(89015, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Subtract, BomHistoryTargets.PKValue, "2.5")
            sTemp = "68.75"
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' For example, 77.5 ÷ 68.75 ≈ 1.1272727. Just above the threshold, width 72
                    ' gives 69.5 ÷ 68.75 ≈ 1.0109091.
                    rcD1 /= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89017", "divide by")
                End If
            End If
            ' Logged after the division, so the entry shows the quotient with 68.75 as the
            ' operand.
            AddHistoryLogEntryStandardValueRule(89017, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Divide, BomHistoryTargets.PKValue, "68.75")
            sTemp = "1.1"
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' For example, 1.1272727 × 1.1 ≈ 1.24, and for width 72, 1.0109091 × 1.1 ≈
                    ' 1.112.
                    rcD1 *= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89018", "multiply by")
                End If
            End If
            ' Final entry of this chain, rule 89018, holding the value the function returns.
            AddHistoryLogEntryStandardValueRule(89018, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Multiply, BomHistoryTargets.PKValue, "1.1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 543 chooses between two custom library functions by whether winProps.sPType contains
    ''' "Sliding", ignoring case under the invariant culture. The two tests are exact complements,
    ''' so exactly one function runs, and its string is the result.
    ''' </summary>
    Private Function GetWindowPartValue_Case543(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** create new instance of the WindowInfo structure
        Dim winProps As New WindowInfo_WNPV543(oWin)
        
        ' *** create new instance of the AttribInfo structure
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        
        ' *** Original DV1 Parameter In Rule - True
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ' *** custom function from library file, returns string
            sTemp = CustomBOMValue("GETCURRENTAINST779", New CustomBOMValueParam(oAttributes))
            ' The custom function's string becomes rc without any parsing, so the result may be
            ' any text, including empty. IsNullOrEmpty is tested before IndexOf, so IndexOf is
            ' never called on Nothing.
            rc = sTemp
            ' Logged as rule 70935, naming the function that supplied the value.
            AddHistoryLogEntryCustomFunctionRule(70935, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "GETCURRENTAINST779")
        End If
        ' *** Original DV1 Parameter In Rule - True
        If String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
            ' *** custom function from library file, returns string
            sTemp = CustomBOMValue("GETCURRENTAINST895", New CustomBOMValueParam(oAttributes))
            ' Reached when sPType is Nothing, empty, or lacks "Sliding", for example "Casement".
            ' Text such as "SLIDING" or "Double Sliding" goes to the branch above instead.
            rc = sTemp
            ' Logged as rule 70936, naming the function that supplied the value.
            AddHistoryLogEntryCustomFunctionRule(70936, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "GETCURRENTAINST895")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 533 always yields the constant "1" and logs it as rule 70104; the window's properties
    ''' do not affect the result.
    ''' </summary>
    Private Function GetWindowPartValue_Case533(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            ' Each constant rule logs with action Set, and the same literal is both the stored
            ' value and the operand.
            AddHistoryLogEntryStandardValueRule(70104, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 536 always yields the constant "1" and logs it as rule 70135, regardless of the
    ''' window's properties.
    ''' </summary>
    Private Function GetWindowPartValue_Case536(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70135, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 535 always yields the constant "1" and logs it as rule 70136.
    ''' </summary>
    Private Function GetWindowPartValue_Case535(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70136, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 537 always yields the constant "1" and logs it as rule 70137.
    ''' </summary>
    Private Function GetWindowPartValue_Case537(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70137, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 534 always yields the constant "1" and logs it as rule 70243.
    ''' </summary>
    Private Function GetWindowPartValue_Case534(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70243, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 446 always yields the constant "1" and logs it as rule 70338.
    ''' </summary>
    Private Function GetWindowPartValue_Case446(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70338, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 528 always yields the constant "4" and logs it as rule 69930.
    ''' </summary>
    Private Function GetWindowPartValue_Case528(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            ' The value is returned as the literal text, never parsed or reformatted.
            sTemp = "4"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(69930, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "4")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 529 always yields the constant ".1" and logs it as rule 69934.
    ''' </summary>
    Private Function GetWindowPartValue_Case529(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            ' Returned exactly as ".1", without a leading zero, because constant rules copy the
            ' literal and never pass through SingleToString.
            sTemp = ".1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(69934, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, ".1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 514 always yields the constant "2" and logs it as rule 84551.
    ''' </summary>
    Private Function GetWindowPartValue_Case514(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "2"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(84551, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "2")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 530 always yields the constant "1" and logs it as rule 70073.
    ''' </summary>
    Private Function GetWindowPartValue_Case530(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70073, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 531 always yields the constant "1" and logs it as rule 70074.
    ''' </summary>
    Private Function GetWindowPartValue_Case531(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70074, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 532 always yields the constant "1" and logs it as rule 70103.
    ''' </summary>
    Private Function GetWindowPartValue_Case532(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(70103, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 523 sets "2" (rule 69889), then doubles it when winProps.iBasePType is 26 (rule 71734).
    ''' Any other base type gives "2"; base type 26 gives 2 × 2 = 4, formatted by SingleToString.
    ''' </summary>
    Private Function GetWindowPartValue_Case523(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rcD1 As Single
        Dim rcD2 As Single
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        ' rcD1 and rcD2 are read only after FormatAsSingle succeeds on them.
        rcD1 = CType(0, Single)
        rcD2 = CType(0, Single)
        
        ' *** create new instance of the WindowInfo structure
        Dim winProps As New WindowInfo_WNPV523(oWin)
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "2"
            ' This first rule always runs, so rc is non-empty before the optional multiplication.
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(69889, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "2")
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iBasePType = 26 Then
            sTemp = "2"
            ' rc holds "2" at this point. The multiplication parses it back to Single, so the
            ' doubled result's text comes from SingleToString rather than from a literal.
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    rcD1 *= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    ' The error message for rule 71734 replaces rc only if rc is empty at this
                    ' point.
                    rc = String.Format(m_sError, "71734", "multiply by")
                End If
            End If
            ' Logged only when the base type matches, with action Multiply and operand "2".
            AddHistoryLogEntryStandardValueRule(71734, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Multiply, BomHistoryTargets.PKValue, "2")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 522 follows the same logic as case 523 but logs rules 69890 and 71735: base type 26
    ''' gives 4, and any other base type gives 2.
    ''' </summary>
    Private Function GetWindowPartValue_Case522(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rcD1 As Single
        Dim rcD2 As Single
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        rcD1 = CType(0, Single)
        rcD2 = CType(0, Single)
        
        ' *** create new instance of the WindowInfo structure
        Dim winProps As New WindowInfo_WNPV522(oWin)
        
        ' *** Original DV1 Parameter In Rule - True
        If True Then
            sTemp = "2"
            rc = sTemp
            ' Always logged, so every call records at least this Set entry.
            AddHistoryLogEntryStandardValueRule(69890, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "2")
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iBasePType = 26 Then
            sTemp = "2"
            If FormatAsSingle(rc, rcD1) Then
                If FormatAsSingle(sTemp, rcD2) Then
                    ' For example, 2 × 2 = 4.
                    rcD1 *= rcD2
                    rc = SingleToString(rcD1)
                Else
                    rc = sTemp
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "71735", "multiply by")
                End If
            End If
            ' Logged only when iBasePType is 26, recording the doubled value with operand "2".
            AddHistoryLogEntryStandardValueRule(71735, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Multiply, BomHistoryTargets.PKValue, "2")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Case 524 yields "1" for series 5 or 21 (rule 69893) and "2" for every other series (rule
    ''' 69894). The two tests are exact complements, so exactly one assignment runs.
    ''' </summary>
    Private Function GetWindowPartValue_Case524(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWin As WeltaRia.AWindow
        Dim oWrap As WeltaRia.MIREVELWrapping
        Dim rc As String = String.Empty
        
        oWin = CType(SourceWindow, WeltaRia.AWindow)
        oWrap = Nothing
        oGrilleApp = Nothing
        
        ' **** Get the wrapping object to which the sash is attached ****
        oWrap = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        
        ' **** Initialize the BOMRule object ****
        oRule = New NonCS_BillOfMaterials.BOMRule
        
        ' **** Populate the BOMRule properties ****
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        
        ' *** create a variable to store dimensions
        Dim sTemp As String = String.Empty
        
        ' *** create new instance of the WindowInfo structure
        Dim winProps As New WindowInfo_WNPV524(oWin)
        
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            ' For example, iSeriesID 21 gives "1".
            sTemp = "1"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(69893, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "1")
        End If
        ' *** Original DV1 Parameter In Rule - True
        If winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 21 Then
            ' For example, iSeriesID 22 gives "2".
            sTemp = "2"
            rc = sTemp
            AddHistoryLogEntryStandardValueRule(69894, rc, AssemblyID, -1, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Set, BomHistoryTargets.PKValue, "2")
        End If
        Return rc
    End Function
    
End Class
