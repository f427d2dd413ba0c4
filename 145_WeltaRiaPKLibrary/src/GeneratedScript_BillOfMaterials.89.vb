' Each function decides whether one part of an assembly stays in a window's bill of materials,
' returning True to keep it and False to drop it. Each one starts from True, reads the window's
' answers through a freshly built per-case WindowInfo object, and clears the flag when a rule
' matches, logging the rule number with AddHistoryLogEntryFilterRule right after. Once rc is False
' nothing here sets it back to True, so later rules can only add log entries. Cases 554 and 555
' pass rc and winProps into helper functions chosen by complementary tests, so exactly one helper
' runs per call.
Imports WeltaRia
Imports WeltaRia.ProductTypes


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the part only for center-panel operating units. The answer must equal one of the two
    ''' literals exactly, so any other value, including an unanswered one, drops the part and logs
    ''' rule 74211.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case561(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE561 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE561(SourceWindow)

        If Not winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
            Not winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            rc = False
            AddHistoryLogEntryFilterRule(74211, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Keeps the part only when the screen option is exactly "Two Screens" or "Two Sliding
    ''' Screens"; otherwise it logs rule 74234.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case562(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE562 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE562(SourceWindow)

        If Not winProps.QV2_Screen_ScreenOptionAnswer = "Two Screens" AndAlso _
            Not winProps.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then

            rc = False
            AddHistoryLogEntryFilterRule(74234, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Does not read the window at all: assemblies 172 and 174 always drop the part, and every
    ''' other assembly keeps it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case563(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True

        ' Notes: PK-141-1
        If AssemblyID = 172 OrElse AssemblyID = 174 Then
            rc = False
            AddHistoryLogEntryFilterRule(84847, rc, AssemblyID, , PartID)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Series 1 and 18 drop the part for any assembly, and assemblies 169 and 172 drop it for any
    ''' series. For example, series 5 with assembly 169 still returns False under rule 83805.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case565(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE565 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE565(SourceWindow)

        If winProps.iSeriesID = 1 OrElse _
           winProps.iSeriesID = 18 OrElse _
           AssemblyID = 172 OrElse AssemblyID = 169 Then

            rc = False
            AddHistoryLogEntryFilterRule(83805, rc, AssemblyID, , PartID)
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Runs two independent rules in order, so a window failing both logs 74248 and then 83806. The
    ''' second rule cannot restore a part the first one dropped.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case566(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE566 =
            New GeneratedScript_BillOfMaterials.WindowInfo_WNPE566(SourceWindow)

        If Not winProps.QV2_Screen_ScreenOptionAnswer = "Two Screens" AndAlso
           Not winProps.QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" Then

            rc = False
            AddHistoryLogEntryFilterRule(74248, rc, AssemblyID, , PartID)
        End If


        ' Notes: PK-2615
        If winProps.iSeriesID = 1 OrElse
           winProps.iSeriesID = 18 Then

            rc = False
            AddHistoryLogEntryFilterRule(83806, rc, AssemblyID, , PartID)
        End If


        Return rc

    End Function


    ''' <summary>
    ''' The two tests are exact complements, so series 21 to 24 go to R89345 and every other series
    ''' goes to R89343. The helper's return value becomes the result.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case554(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE554 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE554(SourceWindow)

        If Not winProps.iSeriesID = 21 AndAlso
           Not winProps.iSeriesID = 22 AndAlso
           Not winProps.iSeriesID = 23 AndAlso
           Not winProps.iSeriesID = 24 Then

            rc = CSAssemblyPartFiltering_Case554_R89343(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If winProps.iSeriesID = 21 OrElse
           winProps.iSeriesID = 22 OrElse
           winProps.iSeriesID = 23 OrElse
           winProps.iSeriesID = 24 Then

            rc = CSAssemblyPartFiltering_Case554_R89345(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' In VB AndAlso binds tighter than OrElse, so the first test reads as "assembly is 214, 215 or
    ''' 216, and unit type is not Frame Extensions". The second rule is checked whatever the first
    ''' one decided.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case554_R89343(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer,
        ByVal rc As Boolean,
        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE554
    ) As Boolean

        If AssemblyID = 214 AndAlso Not winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions" OrElse
           AssemblyID = 215 AndAlso Not winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions" OrElse
           AssemblyID = 216 AndAlso Not winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions" Then

            ' The custom condition is evaluated at most once per winProps object. The NotSet flag
            ' is cleared after storing the result, so later reads of CF_AcI1062Cregular on the
            ' same object reuse the cached value.
            If winProps.CFNotSet_AcI1062Cregular Then
                winProps.CF_AcI1062Cregular =
                            CustomCondition("AcI1062Cregular", _
                                New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam( _
                                SourceWindow))
                winProps.CFNotSet_AcI1062Cregular = False
            End If
            If winProps.CF_AcI1062Cregular Then

                rc = False
                AddHistoryLogEntryFilterRule(73071, rc, AssemblyID, , PartID)

            End If

        End If


        ' Series 18 with an aluminum extension drops the part under rule 84309 regardless of
        ' assembly or unit type. Both rules may log for one window.
        If winProps.iSeriesID = 18 AndAlso _
           winProps.QV4_Frame_LumaExtensionMaterialAnswer = "Aluminum" Then

            rc = False
            AddHistoryLogEntryFilterRule(84309, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' By operator precedence the three OrElse branches together drop the part in every case except
    ''' when the jamb width is "Other (Jamb Extension Included)", the extension width is "Custom"
    ''' and the custom overall width is above 9.75. For example, a custom width of 10 keeps the
    ''' part, while 9.75 or 9 drops it under rule 89344.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case554_R89345(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer,
        ByVal rc As Boolean,
        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE554
    ) As Boolean

        If Not winProps.QV5_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" OrElse
           winProps.QV5_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso
           Not winProps.QV6_Frame_OtherJambExtensionWidthAnswer = "Custom" OrElse
           winProps.QV5_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso
           winProps.QV6_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso
           winProps.QV7_Frame_CustomJambOverallWidthFloatValue <= 9.75 Then

            rc = False
            AddHistoryLogEntryFilterRule(89344, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Assemblies 141, 155, 156 and 158 go to R86213, which checks sidelite answers, and all other
    ''' assemblies go to R86215, which checks door panel answers. The two tests are complements, so
    ''' exactly one runs.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case555(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE555 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE555(SourceWindow)

        If Not AssemblyID = 155 AndAlso
           Not AssemblyID = 156 AndAlso
           Not AssemblyID = 141 AndAlso
           Not AssemblyID = 158 Then

            rc = CSAssemblyPartFiltering_Case555_R86215(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        If AssemblyID = 155 OrElse _
           AssemblyID = 156 OrElse _
           AssemblyID = 141 OrElse _
           AssemblyID = 158 Then

            rc = CSAssemblyPartFiltering_Case555_R86213(SourceWindow, AssemblyID, PartID, rc, winProps)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Applies only to windows whose product type is not PATIO_SERIES_DOOR. For these, the part is
    ''' dropped if the prestige moulding is "None" or the slab style is "Dynastie Moulding Pattern"
    ''' or "Executive Panel". Patio doors always keep the part here.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case555_R86215(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer,
        ByVal rc As Boolean,
        ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE555) As Boolean

        If Not winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV2_DoorPanel_PrestigeMouldingStyleAnswer = "None" OrElse
           Not winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV3_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" OrElse
           Not winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV3_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" Then

            rc = False
            AddHistoryLogEntryFilterRule(86214, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' The mirror of R86215 for the sidelite assemblies, but it applies only when the product type
    ''' is PATIO_SERIES_DOOR. Matching uses the sidelite moulding and sidelite style answers, and a
    ''' match logs rule 86212.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case555_R86213(
         ByVal SourceWindow As WeltaRia.AWindow,
         ByVal AssemblyID As Integer,
         ByVal PartID As Integer,
         ByVal rc As Boolean,
         ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE555) As Boolean

        If winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "None" OrElse
           winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV6_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" OrElse
           winProps.iPType = ProductTypes.PATIO_SERIES_DOOR AndAlso
           winProps.QV6_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" Then

            rc = False
            AddHistoryLogEntryFilterRule(86212, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Two rules run in sequence, and either can drop the part. Assembly 52 is judged by its
    ''' sidelite answers, while every other assembly is judged by its door panel answers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case556(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE556 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE556(SourceWindow)

        ' Grouped by precedence, the part is dropped when any of these hold: a non-52 assembly
        ' whose slab style is none of the three XE slabs; assembly 52 whose sidelite style is none
        ' of the five XE styles; either prestige moulding answer is "None"; or the slab material
        ' is "Fiberglass". The last three apply to every assembly.
        If Not (AssemblyID = 52) AndAlso
           Not winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" AndAlso
           Not winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" AndAlso
           Not winProps.QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" OrElse
           AssemblyID = 52 AndAlso
           Not winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" AndAlso
           Not winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" AndAlso
           Not winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" AndAlso
           Not winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" AndAlso
           Not winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" OrElse
           winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "None" OrElse
           winProps.QV6_DoorPanel_PrestigeMouldingStyleAnswer = "None" OrElse
           winProps.QV8_UnitType_SlabMaterialAnswer = "Fiberglass" Then

            rc = False
            AddHistoryLogEntryFilterRule(73227, rc, AssemblyID, , PartID)

        End If

        ' A non-52 assembly keeps the part only if the door moulding is P14 or P17. Assembly 52
        ' keeps it only if the sidelite moulding is P14 or P17. For example, assembly 52 with
        ' sidelite "P17" passes this rule even when the door moulding is "P22".
        If Not winProps.QV6_DoorPanel_PrestigeMouldingStyleAnswer = "P14" AndAlso
           Not (AssemblyID = 52) AndAlso
           Not winProps.QV6_DoorPanel_PrestigeMouldingStyleAnswer = "P17" OrElse
           AssemblyID = 52 AndAlso
           Not winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "P14" AndAlso
           Not winProps.QV5_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "P17" Then

            rc = False
            AddHistoryLogEntryFilterRule(73228, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Combines a screen-answer rule with a custom condition. Both are always evaluated, so a
    ''' window failing both logs 73451 and 73469.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case558(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE558 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE558(SourceWindow)

        ' Drops the part when the answer is empty or contains neither "one" nor "two" in any
        ' letter case. The IsNullOrEmpty test comes first and short-circuits, so IndexOf is never
        ' called on Nothing. Matching is by substring, so "Two Sliding Screens" passes through its
        ' "Two".
        If (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("one", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso _
           (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("two", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then

            rc = False
            AddHistoryLogEntryFilterRule(73451, rc, AssemblyID, , PartID)

        End If

        ' Lazy evaluation of the custom condition, cached on this call's winProps in the same way
        ' as in R89343. Unlike that rule, the part is dropped when the condition is False.
        If winProps.CFNotSet_ICAP526 Then
            winProps.CF_ICAP526 =
                CustomCondition("ICAP526",
                    New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP526 = False
        End If
        If Not winProps.CF_ICAP526 Then

            rc = False
            AddHistoryLogEntryFilterRule(73469, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Has the same screen-answer test as Case558 but no custom condition, and it logs rule 73452.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case559(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE559 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE559(SourceWindow)

        If (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("one", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso _
           (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("two", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then

            rc = False
            AddHistoryLogEntryFilterRule(73452, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Has the same screen-answer test as Case559 and logs rule 73453.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case557(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE557 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE557(SourceWindow)

        If (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("one", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso _
           (String.IsNullOrEmpty(winProps.QV2_Screen_ScreenOptionAnswer) OrElse _
            Not (winProps.QV2_Screen_ScreenOptionAnswer.IndexOf("two", StringComparison.InvariantCultureIgnoreCase) >= 0)) Then

            rc = False
            AddHistoryLogEntryFilterRule(73453, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' Keeps the part only when the sash lock answer is exactly "Sash Lock". Cases 546 and 547
    ''' repeat this logic and differ only in the rule number they log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case545(
       ByVal SourceWindow As WeltaRia.AWindow,
       ByVal AssemblyID As Integer,
       ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE545 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE545(SourceWindow)

        If Not winProps.QV2_Hardware_SashLockAnswer = "Sash Lock" Then

            rc = False
            AddHistoryLogEntryFilterRule(71739, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    Private Function CSAssemblyPartFiltering_Case546(
        ByVal SourceWindow As WeltaRia.AWindow,
        ByVal AssemblyID As Integer,
        ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE546 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE546(SourceWindow)

        If Not winProps.QV2_Hardware_SashLockAnswer = "Sash Lock" Then

            rc = False
            AddHistoryLogEntryFilterRule(71740, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    Private Function CSAssemblyPartFiltering_Case547(
       ByVal SourceWindow As WeltaRia.AWindow,
       ByVal AssemblyID As Integer,
       ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE547 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE547(SourceWindow)

        If Not winProps.QV2_Hardware_SashLockAnswer = "Sash Lock" Then

            rc = False
            AddHistoryLogEntryFilterRule(71741, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function


    ''' <summary>
    ''' The doubled quote inside the literal is an escaped quote character, so the answer must read
    ''' 6 5/8 followed by a single inch mark. Series 21 to 24 drop the part even when the jamb width
    ''' matches.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case548(
       ByVal SourceWindow As WeltaRia.AWindow,
       ByVal AssemblyID As Integer,
       ByVal PartID As Integer) As Boolean

        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE548 = New GeneratedScript_BillOfMaterials.WindowInfo_WNPE548(SourceWindow)

        If Not winProps.QV2_Frame_JambWidthAnswer = "6 5/8""" OrElse _
            winProps.iSeriesID = 21 OrElse _
            winProps.iSeriesID = 22 OrElse _
            winProps.iSeriesID = 23 OrElse _
            winProps.iSeriesID = 24 Then

            rc = False
            AddHistoryLogEntryFilterRule(88813, rc, AssemblyID, , PartID)

        End If

        Return rc

    End Function

End Class
