' Computes the text values of bill-of-materials instructions for a single window. Each
' GetWindowInstructionValue_CaseNNN function starts from an empty result and applies its rules in
' a fixed order. A rule either replaces the whole result or appends a fragment to it, so a later
' Replace throws away everything built before it. Every change is followed by a history log entry
' that records the rule number, the result so far, whether it was a Replace or an Append, and
' where the fragment came from. Question-based conditions first call SetMainProperties to tag the
' shared BOMRule with the current instruction, and only then read an answer through
' CSRuleVariableValue. Case 951 moves its rule bodies into helper functions, which take the
' running value and return it extended.
Imports System.Math
Imports WeltaRia
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Instructions"


#Region "Window Level"

#Region "Virtual Functions"

#End Region

#Region "Switch Cases"
    ''' <summary>
    ''' Chooses between "MTO", "PTO" and "NONE" using three Replace rules. Because each rule
    ''' replaces the result, the last rule whose condition holds decides the value. Example: grille
    ''' info iGAI = 3 on a non-window product whose door glass family is "Custom" gives "MTO", then
    ''' "PTO", then "NONE", and "NONE" is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case877(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        ' The parent wrapping and grille app are read before any rule runs. A Nothing SourceWindow
        ' therefore raises NullReferenceException here rather than returning an empty result.
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        ' These wrappers hold the grille and window values that the rule conditions below compare
        ' against.
        Dim giProps As New GrilleAppInfo_WNAIV877(iGrille)
        Dim wProps As New WindowInfo_WNAIV877(iWindow)


        'Instruction #80605, Rule #0: Set Window MTO / PTO Info
        bTemp = True
        If bTemp Then
            sTemp = "MTO"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(70413, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "MTO")
        End If

        'Instruction #80605, Rule #16: Set PTO
        bTemp = giProps.iGAI = 3
        ' Only the grille info value 3 turns the result into "PTO". Any other value leaves "MTO"
        ' in place.
        If bTemp Then
            sTemp = "PTO"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(70411, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "PTO")
        End If

        'Instruction #80611, Rule #1: Quick Ship
        oRule.SetMainProperties(80611, 0, 877, 0, 0, 0)
        ' For a product that is not a window, the rule matches when the door glass family answer
        ' is neither "Standard Quick Ship" nor "Standard Complete Line". The answer is looked up
        ' separately for each comparison.
        bTemp = wProps.iPType <> ProductTypes.Window AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Empty, "Door Panel", "Door Glass Family")) <> "Standard Quick Ship"
        bTemp = bTemp AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, wProps.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Empty, "Door Panel", "Door Glass Family")) <> "Standard Complete Line"
        ' The sidelite check runs only when the door check failed, so that a window product is
        ' judged by its sidelite glass family instead. A non-window product with a standard door
        ' family fails both checks, because the second check requires a window.
        If Not bTemp Then
            bTemp = wProps.iPType = ProductTypes.Window AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Empty, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Quick Ship"
            bTemp = bTemp AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, wProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Empty, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Complete Line"
        End If

        ' Example: a window product whose sidelite family is "Standard Quick Ship" keeps "MTO" or
        ' "PTO". A window product whose sidelite family is any other non-standard answer becomes
        ' "NONE".
        If bTemp Then
            sTemp = "NONE"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(80611, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "NONE")
        End If

        Return rString
    End Function

    ''' <summary>
    ''' Has one unconditional rule, so the function always returns "ALUCAP" and writes one Replace
    ''' entry to the history log.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case953(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes


        'Instruction #72727, Rule #0: Set to ALUCAP
        bTemp = True
        If bTemp Then
            sTemp = "ALUCAP"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(72727, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "ALUCAP")
        End If

        Return rString
    End Function

    ''' <summary>
    ''' Builds a frame code by appending fragments. "BM" comes first, then "I" or "K" for installed
    ''' or loose brickmould, then one suffix chosen by the brickmould or nail fin answer. Example:
    ''' "Installed Brickmould" with "Wood Brickmould, 1 1/2\"" gives "BM" + "I" + "1W" = "BMI1W".
    ''' The last rule replaces the whole code with "NF" for "Nail Fin Only".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case952(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim wProps As New WindowInfo_WNAIV952(iWindow)


        'Instruction #72711, Rule #1: Set to BM for Brickmould or Nail Fin Only
        bTemp = True
        ' The unconditional "BM" is appended to an empty string, so every appended fragment that
        ' follows comes after it.
        If bTemp Then
            sTemp = "BM"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72711, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "BM")
        End If

        'Instruction #72712, Rule #2
        oRule.SetMainProperties(72712, 0, 952, 0, 0, 0)
        ' Both this rule and the next one compare the same answer against different texts, so at
        ' most one of "I" and "K" is appended. If neither answer matches, the code goes straight
        ' from "BM" to the suffix.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_BrickmouldInstallationAnswer, RuleSections.Empty, "Frame", "Brickmould Installation")) = "Installed Brickmould"
        If bTemp Then
            sTemp = "I"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72712, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "I")
        End If

        'Instruction #72713, Rule #3
        oRule.SetMainProperties(72713, 0, 952, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_BrickmouldInstallationAnswer, RuleSections.Empty, "Frame", "Brickmould Installation")) = "Loose Brickmould"
        If bTemp Then
            sTemp = "K"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72713, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "K")
        End If

        'Instruction #72714, Rule #4
        oRule.SetMainProperties(72714, 0, 952, 0, 0, 0)
        ' The comparison text must match exactly, including the trailing inch mark. In a VB string
        ' literal the doubled quote stands for a single double-quote character. Rules 4 to 10 test
        ' the same answer against different texts, so at most one suffix is appended.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4"""
        If bTemp Then
            sTemp = "-E"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72714, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "-E")
        End If

        'Instruction #72715, Rule #5
        oRule.SetMainProperties(72715, 0, 952, 0, 0, 0)
        ' "NE" is appended only for the brickmould variant that includes a nail fin. Example:
        ' "Loose Brickmould" with this answer gives "BMKNE".
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4"""
        If bTemp Then
            sTemp = "NE"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72715, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "NE")
        End If

        'Instruction #72716, Rule #6
        oRule.SetMainProperties(72716, 0, 952, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4"""
        If bTemp Then
            sTemp = "JE"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72716, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "JE")
        End If

        'Instruction #72717, Rule #7
        oRule.SetMainProperties(72717, 0, 952, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2"""
        If bTemp Then
            sTemp = "1W"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72717, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "1W")
        End If

        'Instruction #72718, Rule #8
        oRule.SetMainProperties(72718, 0, 952, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2"""
        If bTemp Then
            sTemp = "1C"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72718, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "1C")
        End If

        'Instruction #72719, Rule #9
        oRule.SetMainProperties(72719, 0, 952, 0, 0, 0)
        ' In this text the inch mark comes right after the leading 2, not at the end as in the
        ' other answers. The literal has to be kept exactly as written for the comparison to
        ' match.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould"
        If bTemp Then
            sTemp = "2W"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72719, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "2W")
        End If

        'Instruction #72720, Rule #10
        oRule.SetMainProperties(72720, 0, 952, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2"""
        If bTemp Then
            sTemp = "2C"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72720, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "2C")
        End If

        'Instruction #72721, Rule #11: Don't append, just reset
        oRule.SetMainProperties(72721, 0, 952, 0, 0, 0)
        ' "Nail Fin Only" matches none of the suffix rules above, so the result is "BM" plus at
        ' most "I" or "K" at this point. That prefix is then discarded.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only"
        If bTemp Then
            sTemp = "NF"
            ' This is a Replace, not an Append, so a nail-fin-only frame returns exactly "NF"
            ' whatever the brickmould installation answer is.
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(72721, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "NF")
        End If

        Return rString
    End Function

    ''' <summary>
    ''' Builds a jamb code made of "FE", optional "I" and "E" for the exterior extension, optional
    ''' "3" or "4" for interior application, and then "C-" followed by the custom jamb overall
    ''' width. Example: "Custom" with "Loose 3 Sides" and a width value of text w gives "FEIE3C-"
    ''' followed by w.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case954(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim wProps As New WindowInfo_WNAIV954(iWindow)
        ' oAttributes ties the lookup to this window and assembly.
        ' GetWindowQuestionCurrentFloatValue needs it for the final rule.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        'Instruction #72722, Rule #13: Set Fairlite
        bTemp = True
        If bTemp Then
            sTemp = "FE"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72722, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "FE")
        End If

        'Instruction #72740, Rule #14
        oRule.SetMainProperties(72740, 0, 954, 0, 0, 0)
        ' "Custom" satisfies this rule and the next one, so a custom exterior extension appends
        ' both "I" and "E". "None" gives only "I", and "Extend all to the exterior" gives only
        ' "E".
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CustomExteriorJambExtensionWidthAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_CustomExteriorJambExtensionWidthAnswer, RuleSections.Empty, "Frame", "Custom Exterior Jamb Extension Width")) = "None" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CustomExteriorJambExtensionWidthAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_CustomExteriorJambExtensionWidthAnswer, RuleSections.Empty, "Frame", "Custom Exterior Jamb Extension Width")) = "Custom"
        If bTemp Then
            sTemp = "I"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72740, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "I")
        End If

        'Instruction #72741, Rule #15
        oRule.SetMainProperties(72741, 0, 954, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CustomExteriorJambExtensionWidthAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_CustomExteriorJambExtensionWidthAnswer, RuleSections.Empty, "Frame", "Custom Exterior Jamb Extension Width")) = "Extend all to the exterior" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CustomExteriorJambExtensionWidthAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_CustomExteriorJambExtensionWidthAnswer, RuleSections.Empty, "Frame", "Custom Exterior Jamb Extension Width")) = "Custom"
        If bTemp Then
            sTemp = "E"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72741, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "E")
        End If

        'Instruction #72723, Rule #16
        oRule.SetMainProperties(72723, 0, 954, 0, 0, 0)
        ' Rules 16 and 17 look at the same interior answer with disjoint value pairs. Applied and
        ' loose application both give the same digit, so at most one of "3" and "4" is appended.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Empty, "Frame", "Interior Jamb Extension Application Method")) = "Applied 3 Sides" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Empty, "Frame", "Interior Jamb Extension Application Method")) = "Loose 3 Sides"
        If bTemp Then
            sTemp = "3"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72723, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "3")
        End If

        'Instruction #72724, Rule #17
        oRule.SetMainProperties(72724, 0, 954, 0, 0, 0)
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Empty, "Frame", "Interior Jamb Extension Application Method")) = "Applied 4 Sides" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Empty, "Frame", "Interior Jamb Extension Application Method")) = "Loose 4 Sides"
        If bTemp Then
            sTemp = "4"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72724, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "4")
        End If

        'Instruction #72725, Rule #18: Set to C-
        bTemp = True
        ' The "C-" prefix and the width are appended unconditionally, so every result from this
        ' function ends with them, even when no optional rule matched. Example: "FEC-" followed by
        ' the width.
        If bTemp Then
            sTemp = "C-"
            rString &= sTemp
            AddHistoryLogEntryStandardValueRule(72725, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "C-")
            ' The float value comes back as text and is appended as it is. The separate log entry
            ' under 72726 records it as a virtual-function step with the question it read.
            sTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
            rString &= sTemp
            AddHistoryLogEntryVirtualFunctionRule(72726, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
        End If

        Return rString
    End Function

    ''' <summary>
    ''' Picks a code from the wrap size. Both dimensions below 98 gives "TLI", and either dimension
    ''' at 98 or more gives "TLK". The two conditions are complements, so for ordinary numbers
    ''' exactly one of them fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case968(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim wpProps As New WrapInfo_WNAIV968(iWrap)


        'Instruction #73444, Rule #19: Set to TLI If width and height less than 8'
        bTemp =
            wpProps.fWrapWidth < 98.0F AndAlso
            wpProps.fWrapHeight < 98.0F
        ' Example: width 97.5 and height 97.9 gives "TLI".
        If bTemp Then
            sTemp = "TLI"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(73444, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "TLI")
        End If

        'Instruction #73445, Rule #20: Set to TLK if height or width larger than 8'
        bTemp =
            wpProps.fWrapHeight >= 98.0F OrElse
            wpProps.fWrapWidth >= 98.0F
        ' Example: width 97.5 and height 98.0 gives "TLK", because exactly 98 counts as the larger
        ' size. The Replace also means the result never holds both codes.
        If bTemp Then
            sTemp = "TLK"
            rString = sTemp
            AddHistoryLogEntryStandardValueRule(73445, rString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Result, "TLK")
        End If

        Return rString
    End Function

    ''' <summary>
    ''' Runs four rules whose bodies live in helper functions. Each helper receives the current
    ''' rString and returns it extended, and the returned value is assigned back. The order of these
    ''' calls therefore sets the order of the fragments in the result. Skipping the assignment would
    ''' lose that helper's fragment.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case951(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rString As String = String.Empty

        Dim iWindow As AWindow = SourceWindow
        Dim iWrap As MIREVELWrapping = Nothing
        Dim iGrille As AGrilleApp = Nothing
        iWrap = iWindow.ParentWrapping
        iGrille = iWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = iWindow
        oRule.Wrapping = iWrap
        oRule.GrilleApp = iGrille
        Dim vTemp As Object = Nothing
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim wProps As New WindowInfo_WNAIV951(iWindow)
        ' oAttributes is passed to every helper and to the custom condition, so it must be created
        ' before the first rule.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        'Instruction #72733, Rule #1
        oRule.SetMainProperties(72733, 0, 0, 0, 0, 0)
        ' The brickmould hinge attachment is added only when the brickmould or nail fin question
        ' holds a real choice, meaning neither "Unanswered" nor "None".
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) <> "Unanswered" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, wProps.QV2_Frame_BrickmouldorNailFinAnswer, RuleSections.Empty, "Frame", "Brickmould or Nail Fin")) <> "None"
        If bTemp Then
            rString = GetWindowInstructionValue_Case951_R72733(AssemblyID, InstructionID, rString, oRule, wProps, oAttributes)
        End If

        'Instruction #72738, Rule #5
        oRule.SetMainProperties(72738, 0, 0, 0, 0, 0)
        ' This rule is independent of rule 1, so a frame with both brickmould and aluminum capping
        ' gets both hinge attachment fragments, brickmould first.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Question, wProps.QV3_Frame_ExteriorFrameMaterialAnswer, RuleSections.Empty, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside"
        If bTemp Then
            rString = GetWindowInstructionValue_Case951_R72738(AssemblyID, InstructionID, rString, oRule, wProps, oAttributes)
        End If

        'Instruction #72739, Rule #6: Add the jamb extension OptionCode
        oRule.SetMainProperties(72739, 0, 0, 0, 0, 0)
        ' Only the "Other (Jamb Extension Included)" answer adds the jamb extension fragment.
        ' Every other jamb width leaves the value unchanged.
        bTemp = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, wProps.QV4_Frame_JambWidthAnswer, RuleSections.Empty, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"
        If bTemp Then
            rString = GetWindowInstructionValue_Case951_R72739(AssemblyID, InstructionID, rString, oRule, wProps, oAttributes)
        End If

        'Instruction #73448, Rule #4: Add Oth Labor - Install Toplite Kit(s)
        If wProps.CFNotSet_IsToplitePresent Then
            wProps.CF_IsToplitePresent = CustomCondition("IsToplitePresent", New CustomBOMValueConditionParam(oAttributes))
            wProps.CFNotSet_IsToplitePresent = False
        End If
        ' The cached flag decides whether the toplite labor fragment is appended last.
        bTemp = wProps.CF_IsToplitePresent
        If bTemp Then
            rString = GetWindowInstructionValue_Case951_R73448(AssemblyID, InstructionID, rString, oRule, wProps, oAttributes)
        End If

        Return rString
    End Function

#Region "Rules in Split Instruction 951"
    ''' <summary>
    ''' Appends the brickmould hinge attachment, looked up from another instruction of the current
    ''' assembly, followed by a single space that separates it from any later fragment. rc is passed
    ''' ByVal, so the change reaches the caller only through the return value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case951_R72733(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                  ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV951, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'rc is the current instruction value
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = False

        'Instruction #72733, Rule #1: Add hinged attachment for Brickmould material
        bTemp = True
        If bTemp Then
            ' The looked-up value is appended even when it is empty, and the space is still added
            ' after it. In that case rc gains just " ".
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Hinge Attachment - Brickmould")
            rc &= sTemp
            ' The lookup and the separator are logged as separate steps with their own rule
            ' numbers, 72731 and 72732, so the history shows the text after each append.
            AddHistoryLogEntryVirtualFunctionRule(72731, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "Get Other Assembly Instruction Value", "Current Assembly", "Hinge Attachment - Brickmould")
            sTemp = " "
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(72732, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, " ")
        End If


        Return rc

    End Function

    ''' <summary>
    ''' Same pattern as the brickmould helper, but looks up the aluminum capping hinge attachment.
    ''' It logs the lookup under 72734 and the trailing space under 72736. Example: rc "X " followed
    ''' by lookup text "Y" becomes "X Y ".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case951_R72738(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                  ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV951, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'rc is the current instruction value
        Dim sTemp As String = String.Empty
        Dim bTemp As Boolean = False

        'Instruction #72738, Rule #5: Add hinged attachment for Aluminum Capping material
        bTemp = True
        If bTemp Then
            sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Hinge Attachment - Aluminum Capping")
            rc &= sTemp
            ' The log entry records rc after the lookup has been appended and before the space is
            ' added.
            AddHistoryLogEntryVirtualFunctionRule(72734, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, "Get Other Assembly Instruction Value", "Current Assembly", "Hinge Attachment - Aluminum Capping")
            sTemp = " "
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(72736, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Result, " ")
        End If


        Return rc

    End Function

#End Region

#End Region

#End Region

#End Region

End Class
