' Holds the instruction-filtering cases that decide, for one window, whether an assembly
' instruction stays in the bill of materials. Each case wraps SourceWindow in its own
' WindowInfo_WNAIE object and tests configurator answers, product type, series or product-type
' text against fixed values. Custom conditions are evaluated through CustomCondition only when
' needed, and the result is cached on that object behind a CFNotSet_ flag. Every exclusion sets rc
' to False and records a numbered rule through AddHistoryLogEntryFilterRule with the Exclude
' action. The caller receives True to keep the instruction and False to drop it. Case427 passes rc
' and its winProps into rule-specific helper methods and takes back their result.
Option Explicit On
Imports System
Imports WeltaRia
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
#Region "User Scripts"

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Excludes a non-door product whose door-panel glass family is not one of the twelve listed
    ''' families, or a door whose sidelite glass family is not in the same twelve. For example, a
    ''' non-door with "ODL Complete Line Glass" fails the first test and the second test requires a
    ''' door, so it is kept, while a door whose sidelite answer is "Unanswered" is excluded.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case571(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE571 = New WindowInfo_WNAIE571(SourceWindow)
        bExclude =
              ((winProps.iPType <> ProductTypes.Door) _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Complete Line Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Quick Ship Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Quick Ship Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Quick Ship Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Novatech Complete Line Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Specialty Complete Line Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Trimlite Complete Line Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "ODL Complete Line Glass") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Quick Ship Select") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Verre Complete Line Select") _
                AndAlso (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Fusion Complete Line Glass"))
        ' The second test runs only when the first did not exclude. Because the two tests require
        ' opposite product types, at most one of them can be true.
        If bExclude = False Then
            bExclude =
              ((winProps.iPType = ProductTypes.Door) _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Specialty Quick Ship Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Vitre-Art Quick Ship Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Vitre-Art Complete Line Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Trimlite Complete Line Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Verre Complete Line Select") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Trimlite Quick Ship Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Specialty Complete Line Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "ODL Complete Line Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Novatech Quick Ship Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Verre Quick Ship Select") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Novatech Complete Line Glass") _
              AndAlso (winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer <> "Fusion Complete Line Glass"))
        End If

        ' One exclusion writes two history entries under different rule numbers. rc is False for
        ' both calls, so both entries record the exclusion.
        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(47580, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
            rc = False
            AddHistoryLogEntryFilterRule(88106, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the decorative shelf answer is exactly one of the three
    ''' listed shelf options. Any other value, including an empty answer, excludes it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case677(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE677 = New WindowInfo_WNAIE677(SourceWindow)
        bExclude =
              ((winProps.QV2_DoorPanel_DecorativeShelfAnswer <> "Exterior Decorative Shelf") _
          AndAlso (winProps.QV2_DoorPanel_DecorativeShelfAnswer <> "Exterior And Interior Decorative Shelves") _
          AndAlso (winProps.QV2_DoorPanel_DecorativeShelfAnswer <> "Interior Decorative Shelf"))

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(57662, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies two independent rules, either of which excludes. A demo-door answer of "No" logs
    ''' rule 80234, and a window that is not the main unit logs rule 80239. Both can fire for one
    ''' window, and nothing sets rc back to True once it is False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1050(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE1050 = New WindowInfo_WNAIE1050(SourceWindow)
        bExclude = (winProps.QV2_UnitType_DemoDoorAnswer = "No")

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(80234, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If
        ' The main-unit condition is evaluated and cached even when the first rule has already
        ' excluded, so CustomCondition runs on every call.
        If (winProps.CFNotSet_IsThisWindowTheMainUnit) Then
            winProps.CF_IsThisWindowTheMainUnit = CustomCondition(
                "IsThisWindowTheMainUnit",
                New CustomWindowBOMExclusionConditionParam(SourceWindow)
                )
            winProps.CFNotSet_IsThisWindowTheMainUnit = False

        End If
        bExclude = (winProps.CF_IsThisWindowTheMainUnit = False)

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(80239, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Inverse of Case1050, combined into one rule. It excludes when the demo-door answer is
    ''' anything but "Yes", or when it is "Yes" and the window is not the main unit. For example,
    ''' "Unanswered" excludes under 80235 without calling CustomCondition.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1051(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE1051 = New WindowInfo_WNAIE1051(SourceWindow)
        bExclude = (winProps.QV2_UnitType_DemoDoorAnswer <> "Yes")
        If bExclude = False Then
            ' CFNotSet_ marks that the cached CF_ value is not filled yet. It is cleared right
            ' after caching, so later checks on this winProps reuse the stored result.
            If (winProps.CFNotSet_IsThisWindowTheMainUnit) Then
                winProps.CF_IsThisWindowTheMainUnit = CustomCondition(
                    "IsThisWindowTheMainUnit",
                    New CustomWindowBOMExclusionConditionParam(SourceWindow)
                    )
                winProps.CFNotSet_IsThisWindowTheMainUnit = False

            End If
            bExclude = (winProps.CF_IsThisWindowTheMainUnit = False)
        End If

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(80235, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies three separate exclusion rules in turn. Rule 47414 covers missing knockers and
    ''' sliders. Rule 47422 covers a single operating-panel knocker on assemblies 17, 30, 31 and 32
    ''' when either custom condition AcI621Cf or AcI621Csa holds. Rule 70659 covers series 20. Each
    ''' rule recomputes bExclude, and the rules only ever lower rc.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case200(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE200 = New WindowInfo_WNAIE200(SourceWindow)
        bExclude =
              (winProps.QV2_Hardware_DoorKnockerAnswer = "Unanswered")
        bExclude = (bExclude _
            OrElse (winProps.QV2_Hardware_DoorKnockerAnswer = "None"))
        ' The null-or-empty guard keeps IndexOf from running on Nothing. The search ignores case,
        ' so a type such as "patio SLIDING door" matches and excludes.
        bExclude = (bExclude _
            OrElse _
            (String.IsNullOrEmpty(winProps.sPType) = False AndAlso _
             (winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)))
        ' The slider custom condition is consulted only when the answer and text tests did not
        ' exclude, so sliding product types never call CustomCondition here.
        If bExclude = False Then
            If (winProps.CFNotSet_IsThisASliderDoor) Then
                winProps.CF_IsThisASliderDoor = CustomCondition(
                    "IsThisASliderDoor",
                    New CustomWindowBOMExclusionConditionParam(SourceWindow)
                    )
                winProps.CFNotSet_IsThisASliderDoor = False

            End If
            bExclude = winProps.CF_IsThisASliderDoor
        End If


        ' The steel-slider product type is OR-ed in after the custom condition, so it excludes
        ' even when IsThisASliderDoor returned False.
        bExclude = (bExclude OrElse (winProps.iPType = ProductTypes.Steel_Slider_Door))
        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(47414, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        ' bExclude is overwritten here, so the outcome of rule 47414 does not carry into rule
        ' 47422.
        bExclude = (((AssemblyID = 17) _
                    AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
        If bExclude Then
            If (winProps.CFNotSet_AcI621Cf) Then
                winProps.CF_AcI621Cf = CustomCondition(
                    "AcI621Cf",
                    New CustomWindowBOMExclusionConditionParam(SourceWindow)
                    )
                winProps.CFNotSet_AcI621Cf = False

            End If
            ' The custom result replaces the assembly/quantity match. A match with AcI621Cf False
            ' leaves bExclude False, which lets the following blocks try again.
            bExclude = winProps.CF_AcI621Cf
        End If


        ' Each block runs only if the previous ones left bExclude False. Since AssemblyID has one
        ' value, at most one Cf block and one Csa block can pass the ID test. Example: AssemblyID
        ' 31 with the quantity answer matching, Cf False and Csa True fails the Cf block for 31,
        ' then passes the Csa block for 31 and excludes.
        If bExclude = False Then
            bExclude = (((AssemblyID = 30) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Cf) Then
                    winProps.CF_AcI621Cf = CustomCondition(
                        "AcI621Cf",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Cf = False

                End If
                bExclude = winProps.CF_AcI621Cf
            End If

        End If

        If bExclude = False Then
            bExclude = (((AssemblyID = 31) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Cf) Then
                    winProps.CF_AcI621Cf = CustomCondition(
                        "AcI621Cf",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Cf = False

                End If
                bExclude = winProps.CF_AcI621Cf
            End If

        End If

        If bExclude = False Then
            bExclude = (((AssemblyID = 32) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Cf) Then
                    winProps.CF_AcI621Cf = CustomCondition(
                        "AcI621Cf",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Cf = False

                End If
                bExclude = winProps.CF_AcI621Cf
            End If

        End If

        ' Second pass over the same four assemblies with the AcI621Csa condition. Because Cf is
        ' cached, a second Cf block could never change the result, but Csa is a separate condition
        ' with its own cache flag.
        If bExclude = False Then
            bExclude = (((AssemblyID = 17) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Csa) Then
                    winProps.CF_AcI621Csa = CustomCondition(
                        "AcI621Csa",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Csa = False

                End If
                bExclude = winProps.CF_AcI621Csa
            End If

        End If

        If bExclude = False Then
            bExclude = (((AssemblyID = 30) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Csa) Then
                    winProps.CF_AcI621Csa = CustomCondition(
                        "AcI621Csa",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Csa = False

                End If
                bExclude = winProps.CF_AcI621Csa
            End If

        End If

        If bExclude = False Then
            bExclude = (((AssemblyID = 31) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Csa) Then
                    winProps.CF_AcI621Csa = CustomCondition(
                        "AcI621Csa",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Csa = False

                End If
                bExclude = winProps.CF_AcI621Csa
            End If

        End If

        If bExclude = False Then
            bExclude = (((AssemblyID = 32) _
                        AndAlso (winProps.QV3_Hardware_DoorKnockerQuantityAnswer = "1 (Operating Panel)")))
            If bExclude Then
                If (winProps.CFNotSet_AcI621Csa) Then
                    winProps.CF_AcI621Csa = CustomCondition(
                        "AcI621Csa",
                        New CustomWindowBOMExclusionConditionParam(SourceWindow)
                        )
                    winProps.CFNotSet_AcI621Csa = False

                End If
                bExclude = winProps.CF_AcI621Csa
            End If

        End If

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(47422, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        ' Independent rule: series 20 excludes no matter what the earlier rules decided.
        bExclude = (winProps.iSeriesID = 20)
        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(70659, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the drawing-supplied-by-customer answer equals "Yes". Any
    ''' other answer, including "No" or an empty answer, excludes it under rule 76827.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1037(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE1037 = New WindowInfo_WNAIE1037(SourceWindow)
        bExclude = (winProps.QV2_UnitType_DrawingSuppliedbyCustomerAnswer <> "Yes")

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(76827, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts by excluding unconditionally and logging rule 57688. It then re-includes the
    ''' instruction when AcI439Cmag holds and AcI439Ccomp does not. The net result is that the
    ''' instruction is kept only for that combination, and the history holds both the exclude and
    ''' the include entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case541(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE541 = New WindowInfo_WNAIE541(SourceWindow)
        bExclude = True

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(57688, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If
        ' AcI439Cmag is always evaluated, while AcI439Ccomp is evaluated only when AcI439Cmag is
        ' True.
        If (winProps.CFNotSet_AcI439Cmag) Then
            winProps.CF_AcI439Cmag = CustomCondition(
                "AcI439Cmag",
                New CustomWindowBOMExclusionConditionParam(SourceWindow)
                )
            winProps.CFNotSet_AcI439Cmag = False

        End If
        bExclude = winProps.CF_AcI439Cmag
        If bExclude Then
            If (winProps.CFNotSet_AcI439Ccomp) Then
                winProps.CF_AcI439Ccomp = CustomCondition(
                    "AcI439Ccomp",
                    New CustomWindowBOMExclusionConditionParam(SourceWindow)
                    )
                winProps.CFNotSet_AcI439Ccomp = False

            End If
            bExclude = (winProps.CF_AcI439Ccomp = False)
        End If

        ' Here a True flag means the include rule applies. rc goes back to True and the Include
        ' action is logged, which is the only place in these cases where a rule restores rc.
        If bExclude Then

            rc = True
            AddHistoryLogEntryFilterRule(57687, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Include, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Excludes when a Dynastie moulding pattern is chosen with an executive-panel answer that is
    ''' neither "Custom Pattern" nor "Unanswered". The door panel is checked first, and the sidelite
    ''' only if the door did not exclude. Example: door executive panel "Unanswered" with Dynastie
    ''' slab is kept at the first step, but a sidelite executive answer "Flat" with a Dynastie
    ''' sidelite style then excludes.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case716(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE716 = New WindowInfo_WNAIE716(SourceWindow)
        bExclude =
              ((winProps.QV2_DoorPanel_ExecutivePanelAnswer <> "Custom Pattern") _
          AndAlso (winProps.QV3_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern"))
        ' Filtering out "Unanswered" after the first combination means an unanswered door
        ' executive panel never triggers the door-side exclusion.
        bExclude = (bExclude _
            AndAlso (winProps.QV2_DoorPanel_ExecutivePanelAnswer <> "Unanswered"))
        If bExclude = False Then
            bExclude = (winProps.QV5_SidelitePanel_SideliteExecutivePanelAnswer <> "Unanswered")
            bExclude = (bExclude _
                        AndAlso ((winProps.QV6_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") _
                        AndAlso (winProps.QV5_SidelitePanel_SideliteExecutivePanelAnswer <> "Custom Pattern")))
        End If

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(62232, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the relevant style is "Dynastie Moulding Pattern". Non-door
    ''' products are tested on the door-panel slab style and doors on the sidelite style, and both
    ''' failures log rule 57307.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case669(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE669 = New WindowInfo_WNAIE669(SourceWindow)
        bExclude =
              ((winProps.iPType <> ProductTypes.Door) _
          AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern"))
        If bExclude = False Then
            bExclude =
              ((winProps.iPType = ProductTypes.Door) _
          AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern"))
        End If

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(57307, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Routes by whether the product-type text contains "Sliding" (ignoring case). Exactly one of
    ''' the two helpers runs, and rc threads through it. A separate welded-PVC transom rule for
    ''' windows is then applied on top.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case427(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean


        Dim rc As Boolean = True
        Dim bExclude As Boolean
        Dim winProps As WindowInfo_WNAIE427 = New WindowInfo_WNAIE427(SourceWindow)
        ' The outer "= False" makes an empty or Nothing sPType count as non-sliding, so R79850
        ' runs for it.
        bExclude =
              (((String.IsNullOrEmpty(winProps.sPType) = False) AndAlso (winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) = False)

        If bExclude Then

            ' rc is passed ByVal, so the helper's decision only takes effect through this
            ' assignment of its return value.
            rc = CSAssemblyInstructionFiltering_Case427_R79850(SourceWindow, AssemblyID, InstructionID, rc, winProps)
        End If
        bExclude = (String.IsNullOrEmpty(winProps.sPType) = False) AndAlso (winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)

        If bExclude Then

            rc = CSAssemblyInstructionFiltering_Case427_R79849(SourceWindow, AssemblyID, InstructionID, rc, winProps)
        End If
        ' This rule can only lower rc, so an exclusion made by a helper is never undone here.
        bExclude =
              ((winProps.iPType = ProductTypes.Window) _
          AndAlso (winProps.QV3_Frame_TransomFrameMaterialAnswer = "Welded PVC"))

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(53826, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Excludes when the exterior frame is "Wood" and the HasOutswingMainWindow condition is False.
    ''' The custom condition is evaluated only for wood frames. If the rule does not fire, the
    ''' incoming rc is returned unchanged, so an earlier exclusion survives.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case427_R79850(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE427) As Boolean
        Dim bExclude As Boolean = (winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood")

        If bExclude Then
            If (winProps.CFNotSet_HasOutswingMainWindow) Then
                winProps.CF_HasOutswingMainWindow = CustomCondition(
                    "HasOutswingMainWindow",
                    New CustomWindowBOMExclusionConditionParam(SourceWindow)
                    )
                winProps.CFNotSet_HasOutswingMainWindow = False

            End If
            bExclude = (winProps.CF_HasOutswingMainWindow = False)
        End If

        If bExclude Then

            rc = False
            AddHistoryLogEntryFilterRule(24846, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclude, BomHistoryTargets.Instruction)
        End If

        Return rc
    End Function

End Class
#End Region
