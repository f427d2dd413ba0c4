' Decides whether each assembly instruction applies to a window, one private function per
' filtering case, each returning True to keep the instruction and False to drop it. Every function
' wraps the incoming window in a case-specific WindowInfo object and reads that object's answers
' and IDs. Each failed rule sets the result to False and reports its rule number, the result and
' the assembly and instruction IDs through AddHistoryLogEntryFilterRule. Rules within one function
' are checked in sequence without early return, so several failures each produce their own log
' entry before the single False is returned.
Imports WeltaRia
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the instruction only when the frame's sill protector answer is exactly "Sill
    ''' Protector". Any other text, including an empty answer, drops it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case942(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' Starts as True so a window that breaks no rule keeps the instruction; rules below only
        ' ever lower it to False.
        Dim bConditionResult As Boolean = True
        Dim WNAIE942_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE942 As New WindowInfo_WNAIE942(WNAIE942_win)

        ' String "<>" in VB follows the file's Option Compare setting, so with the default binary
        ' compare "sill protector" in lower case would fail this rule.
        If WNAIE942.QV2_Frame_SillProtectorAnswer <> "Sill Protector" Then
            bConditionResult = False
            ' The log call is made only on failure and after the result is set, so the entry
            ' always records False for this rule.
            AddHistoryLogEntryFilterRule(72634, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case967(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE967_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE967 As New WindowInfo_WNAIE967(WNAIE967_win)

        ' The flag guards the custom condition so CustomCondition is only invoked when the wrapper
        ' reports that no value has been stored for it yet.
        If WNAIE967.CFNotSet_IsToplitePresent Then
            ' The stored result comes from the named custom condition evaluated against the
            ' original source window. The flag is then cleared so later reads on this wrapper
            ' reuse the stored value.
            WNAIE967.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WNAIE967.CFNotSet_IsToplitePresent = False
        End If
        ' A False or uncomputed-as-False custom result drops the instruction; True leaves the
        ' result unchanged.
        If WNAIE967.CF_IsToplitePresent = False Then
            bConditionResult = False

            AddHistoryLogEntryFilterRule(73441, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case804(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE804_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE804 As New WindowInfo_WNAIE804(WNAIE804_win)

        ' Whitelist of five series IDs. For example, iSeriesID 6 matches one exclusion test and
        ' passes. iSeriesID 7 differs from all five and fails.
        If WNAIE804.iSeriesID <> 19 AndAlso WNAIE804.iSeriesID <> 2 AndAlso WNAIE804.iSeriesID <> 6 AndAlso WNAIE804.iSeriesID <> 23 AndAlso WNAIE804.iSeriesID <> 24 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(68399, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case760(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE760_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE760 As New WindowInfo_WNAIE760(WNAIE760_win)

        ' Only series ID 1 keeps this instruction; every other value, including 0, is logged and
        ' dropped.
        If WNAIE760.iSeriesID <> 1 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(67776, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case831(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE831_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE831 As New WindowInfo_WNAIE831(WNAIE831_win)

        ' The IsNullOrEmpty test runs first and OrElse short-circuits, so a Nothing product type
        ' fails the rule instead of throwing on IndexOf. The search ignores case and matches
        ' anywhere in the text, so "SLIDING Door" passes and "Casement" fails.
        If String.IsNullOrEmpty(WNAIE831.sBasePType) OrElse WNAIE831.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(69178, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case830(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE830_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE830 As New WindowInfo_WNAIE830(WNAIE830_win)

        ' Same product-type rule as the neighbouring cases; only the logged rule number differs.
        If String.IsNullOrEmpty(WNAIE830.sBasePType) OrElse WNAIE830.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(69177, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case739(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE739_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE739 As New WindowInfo_WNAIE739(WNAIE739_win)

        ' A product type containing "sliding" in any position or case keeps the instruction; empty
        ' text never does.
        If String.IsNullOrEmpty(WNAIE739.sBasePType) OrElse WNAIE739.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(66799, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case743(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE743_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE743 As New WindowInfo_WNAIE743(WNAIE743_win)

        ' Identical sliding test; a window lacking it is dropped with this case's own rule number.
        If String.IsNullOrEmpty(WNAIE743.sBasePType) OrElse WNAIE743.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(66800, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case744(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE744_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE744 As New WindowInfo_WNAIE744(WNAIE744_win)

        ' First of two independent rules; failing here does not stop the series check below from
        ' also running and logging.
        If String.IsNullOrEmpty(WNAIE744.sBasePType) OrElse WNAIE744.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(66801, bConditionResult, AssemblyID, InstructionID)
        End If
        ' Second rule: only series 1 or 18 pass. A sliding type with series 5 therefore logs only
        ' this rule, while a non-sliding type with series 5 logs both.
        If WNAIE744.iSeriesID <> 1 AndAlso WNAIE744.iSeriesID <> 18 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(67703, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case740(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE740_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE740 As New WindowInfo_WNAIE740(WNAIE740_win)

        ' Unlike the case above, the product-type and series tests share one condition, so any
        ' combination of failures produces just one log entry. For example, type "Sliding" with
        ' series 18 fails here, though it would pass the series rule above.
        If String.IsNullOrEmpty(WNAIE740.sBasePType) OrElse WNAIE740.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 OrElse WNAIE740.iSeriesID <> 1 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(66802, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case1133(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE1133_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE1133 As New WindowInfo_WNAIE1133(WNAIE1133_win)

        ' The literal is a Single zero, so only an exact 0 drops the instruction; a coefficient
        ' such as 0.25 keeps it.
        If WNAIE1133.QV2_Glass_SliderSolarHeatGainCoefficientFloatValue = 0.0! Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(90327, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case1132(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE1132_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE1132 As New WindowInfo_WNAIE1132(WNAIE1132_win)

        ' Same zero test on the slider solar heat gain value, logged under this case's rule
        ' number.
        If WNAIE1132.QV2_Glass_SliderSolarHeatGainCoefficientFloatValue = 0.0! Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(90326, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case956(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE956_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE956 As New WindowInfo_WNAIE956(WNAIE956_win)

        ' Exclusion, not whitelist: both parts must hold to drop. Series 18 with any material
        ' other than "Aluminum" passes. Series 1 with "Aluminum" also passes.
        If WNAIE956.iSeriesID = 18 AndAlso WNAIE956.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84321, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case842(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE842_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE842 As New WindowInfo_WNAIE842(WNAIE842_win)

        ' Same series-and-material exclusion as the case above, differing only in the logged rule
        ' number.
        If WNAIE842.iSeriesID = 18 AndAlso WNAIE842.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84319, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case1064(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE1064_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE1064 As New WindowInfo_WNAIE1064(WNAIE1064_win)

        ' AndAlso skips the material read when the series is not 18.
        If WNAIE1064.iSeriesID = 18 AndAlso WNAIE1064.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84320, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case843(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE843_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE843 As New WindowInfo_WNAIE843(WNAIE843_win)

        ' Only the combination of series 18 and an exact "Aluminum" answer removes the
        ' instruction.
        If WNAIE843.iSeriesID = 18 AndAlso WNAIE843.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84314, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case844(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE844_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE844 As New WindowInfo_WNAIE844(WNAIE844_win)

        ' Same exclusion rule, with its own logged rule number.
        If WNAIE844.iSeriesID = 18 AndAlso WNAIE844.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84322, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case836(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE836_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE836 As New WindowInfo_WNAIE836(WNAIE836_win)

        ' Same exclusion; the material text must match exactly, per VB string comparison, to drop.
        If WNAIE836.iSeriesID = 18 AndAlso WNAIE836.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84315, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case837(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE837_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE837 As New WindowInfo_WNAIE837(WNAIE837_win)

        ' Same series 18 and "Aluminum" exclusion, logged separately.
        If WNAIE837.iSeriesID = 18 AndAlso WNAIE837.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84316, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case838(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE838_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE838 As New WindowInfo_WNAIE838(WNAIE838_win)

        ' Same exclusion rule again for this case.
        If WNAIE838.iSeriesID = 18 AndAlso WNAIE838.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84317, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case839(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE839_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE839 As New WindowInfo_WNAIE839(WNAIE839_win)

        ' Same exclusion; any non-18 series keeps the instruction regardless of material.
        If WNAIE839.iSeriesID = 18 AndAlso WNAIE839.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(84318, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case901(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE901_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE901 As New WindowInfo_WNAIE901(WNAIE901_win)


        ' First rule: series must be 1 or 18. The panel rule below is still evaluated even if this
        ' fails.
        If WNAIE901.iSeriesID <> 1 AndAlso WNAIE901.iSeriesID <> 18 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(70736, bConditionResult, AssemblyID, InstructionID)
        End If

        ' Fails only when all three comparisons differ, so matching any one listed answer passes.
        ' For example, panel sets "Exterior Only" passes even with an empty complete-door answer.
        ' Panel sets "Interior Only" with no complete-door answer fails.
        If WNAIE901.QV2_UnitType_SliderPanelSetsAnswer <> "Exterior and Interior" AndAlso WNAIE901.QV2_UnitType_SliderPanelSetsAnswer <> "Exterior Only" AndAlso WNAIE901.QV4_Frame_CompleteDoorAnswer <> "Complete Door (2 Sets of Panel)" Then
            bConditionResult = False

            AddHistoryLogEntryFilterRule(70747, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function
    Private Function CSAssemblyInstructionFiltering_Case899(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE899_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE899 As New WindowInfo_WNAIE899(WNAIE899_win)

        ' Same two-rule structure as case 901, with different logged rule numbers.
        If WNAIE899.iSeriesID <> 1 AndAlso WNAIE899.iSeriesID <> 18 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(70737, bConditionResult, AssemblyID, InstructionID)
        End If

        ' Any one of the two panel-set answers or the complete-door answer is enough to keep the
        ' instruction.
        If WNAIE899.QV2_UnitType_SliderPanelSetsAnswer <> "Exterior and Interior" AndAlso WNAIE899.QV2_UnitType_SliderPanelSetsAnswer <> "Exterior Only" AndAlso WNAIE899.QV4_Frame_CompleteDoorAnswer <> "Complete Door (2 Sets of Panel)" Then
            bConditionResult = False

            AddHistoryLogEntryFilterRule(70748, bConditionResult, AssemblyID, InstructionID)
        End If

        Return bConditionResult
    End Function

    Private Function CSAssemblyInstructionFiltering_Case892(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim bConditionResult As Boolean = True
        Dim WNAIE892_win As WeltaRia.AWindow = SourceWindow

        ' Create Source Window Info object
        Dim WNAIE892 As New WindowInfo_WNAIE892(WNAIE892_win)

        ' The reverse of the neighbouring cases: series 1 and 18 are the ones dropped here, while
        ' any other series passes this rule.
        If WNAIE892.iSeriesID = 1 OrElse WNAIE892.iSeriesID = 18 Then
            bConditionResult = False
            AddHistoryLogEntryFilterRule(70469, bConditionResult, AssemblyID, InstructionID)
        End If

        ' A window whose base product type is ProductTypes.EXTRAORDINARY skips the answer checks
        ' entirely and passes. For any other type, the operating-panel answer must exactly equal
        ' one of the five listed texts. For example, "Right Operating Panel" on a
        ' non-EXTRAORDINARY type fails and is logged.
        If WNAIE892.iBasePType <> ProductTypes.EXTRAORDINARY AndAlso WNAIE892.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso WNAIE892.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso WNAIE892.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso WNAIE892.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" AndAlso WNAIE892.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" Then
            bConditionResult = False

            AddHistoryLogEntryFilterRule(70471, bConditionResult, AssemblyID, InstructionID)
        End If

        ' A series 18 window that also fails the panel rule returns False after logging both rule
        ' numbers.
        Return bConditionResult
    End Function
End Class
