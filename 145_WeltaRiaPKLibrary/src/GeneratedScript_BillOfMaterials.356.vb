Imports WeltaRia.AGLib
Imports WeltaRia.VSA.VSAExtensions

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

    ''''''''''''''''''''''
    ' This rule sets the value of the Wrapping Code to COMMODITY if the Door Glass Family is Standard Quick Ship, Standard Complete Line, No Glass, Bore No Glass, or Cut Out - No Glass, With Glass Moulding
    ' or if the Sidelite Glass Family is No Glass, Standard Complete Line, Cut Out - No Glass, With Glass Moulding, or Bore No Glass.
    ' This rule sets the value of the Wrapping Code to QUICKSHIP if the Door Glass Family is Novatech Quick Ship Glass, Specialty Quick Ship Glass, Verre Quick Ship Select, Trimlite Quick Ship Glass, or Vitre-Art Quick Ship Glass
    ' or if the Sidelite Glass Family is Novatech Quick Ship Glass, Specialty Quick Ship Glass, Verre Quick Ship Select, Trimlite Quick Ship Glass, or Vitre-Art Quick Ship Glass
    ' This rule sets the value of the Wrapping Code to SPECIAL ORDER if the Door Glass Family is Novatech Complete Line Glass, Specialty Complete Line Glass, Verre Complete Line Select, Trimlite Complete Line Glass, Vitre-Art Complete Line Glass, or ODL Complete Line Glass
    ' or if the Sidelite Glass Family is Novatech Complete Line Glass, Specialty Complete Line Glass, Verre Complete Line Select, Trimlite Complete Line Glass, Vitre-Art Complete Line Glass, or ODL Complete Line Glass.
    Private Function GetWindowInstructionValue_Case934(SourceWindow As AWindow, AssemblyID As Int32, InstructionID As Int32) As String
        'String to hold the return value of this function
        Dim ReturnValue As String = String.Empty

        ' Variables for source Window, Wrapping, and Grille components
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim SourceGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Wrapping and GrilleApp are fetched only to fill the rule context; no block in this
        ' function reads them directly.
        SourceWrapping = SourceWindow.ParentWrapping
        ' SourceWindow is dereferenced before any rule runs, so a Nothing window raises
        ' NullReferenceException here; callers must pass a real window.
        SourceGrilleApp = SourceWindow.Grilleapp

        ' Create local instance of BOMRule object that will be used to do majority of work
        Dim BR As New BOMRule

        ' Set BOMRule context to source component for this instruction
        BR.Window = SourceWindow
        ' The context must be complete before SetMainProperties and CSRuleVariableValue, which
        ' both receive BR; any block added below relies on it being set here.
        BR.Wrapping = SourceWrapping
        BR.GrilleApp = SourceGrilleApp

        ' String variable to hold value being set
        Dim ValueToSet As String = String.Empty

        ' Boolean variables to use for many decisions
        Dim Boolean1 As Boolean

        ' Create and set 'WindowInfo' object which has pre-calculated values for source Window for this instruction
        Dim WndInfo As New WindowInfo_WNAIV934(SourceWindow)

        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(72341, 0, 934, 0, 0, 0) 'WrappingCode, at index 0, for Wrappings, in assembly for 934
        ' The three blocks always run in order, and each match overwrites ReturnValue, so the last
        ' matching block wins: SPECIAL ORDER over QUICKSHIP over COMMODITY. For example, door
        ' "Standard Quick Ship" with sidelite "Novatech Complete Line Glass" passes blocks 1 and 3
        ' and returns "SPECIAL ORDER". When no family matches, the result is String.Empty.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Standard Quick Ship")
        ' Each If Not stops further comparisons once a family has matched. The door answer is
        ' fetched again for every comparison, so a new family value needs its own If Not step in
        ' this chain.
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "No Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Bore No Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Cut Out - No Glass, With Glass Moulding")
        End If
        If Not (Boolean1) Then
            ' The sidelite list is not the door list: it has no "Standard Quick Ship", so that
            ' sidelite answer alone does not reach COMMODITY. Comparisons are whole-string
            ' equality, so the text must equal the answer exactly.
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "No Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Cut Out - No Glass, With Glass Moulding")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Bore No Glass")
        End If
        ' A COMMODITY value set here can still be replaced by blocks 2 or 3 below.
        If Boolean1 Then
            ValueToSet = "COMMODITY"
            ReturnValue = ValueToSet
            ' The id here must stay equal to the one given to SetMainProperties for this block
            ' (72341), so the history entry refers to the precedence that set the value.
            AddHistoryLogEntryStandardValueRule(72341, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "COMMODITY") 'WrappingCode, at index 0, for Wrappings

        End If

        ' End Precedence #1 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(72342, 0, 934, 0, 0, 0) 'WrappingCode, at index 0, for Wrappings, in assembly for 934
        ' Boolean1 is assigned afresh, so a match in block 1 does not carry into this test.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Novatech Quick Ship Glass")
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Specialty Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Verre Quick Ship Select")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Trimlite Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Vitre-Art Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            ' No "ODL" family appears in either quick ship list, so an ODL answer can only reach
            ' SPECIAL ORDER in block 3.
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Quick Ship Select")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Quick Ship Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Quick Ship Glass")
        End If
        If Boolean1 Then
            ValueToSet = "QUICKSHIP"
            ReturnValue = ValueToSet
            ' The history id 72342 must match the SetMainProperties call that opens this block.
            AddHistoryLogEntryStandardValueRule(72342, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "QUICKSHIP") 'WrappingCode, at index 0, for Wrappings

        End If

        ' End Precedence #2 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(72343, 0, 934, 0, 0, 0) 'WrappingCode, at index 0, for Wrappings, in assembly for 934
        ' This last block decides the final value whenever it matches, whatever blocks 1 and 2
        ' found.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Novatech Complete Line Glass")
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Specialty Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Verre Complete Line Select")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Trimlite Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "Vitre-Art Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.SpecParagraphs, "Door Panel", "Door Glass Family")) = "ODL Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Novatech Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Specialty Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Verre Complete Line Select")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Trimlite Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "Vitre-Art Complete Line Glass")
        End If
        If Not (Boolean1) Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.SpecParagraphs, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass")
        End If
        If Boolean1 Then
            ValueToSet = "SPECIAL ORDER"
            ReturnValue = ValueToSet
            ' The history id 72343 must match the SetMainProperties call that opens this block.
            AddHistoryLogEntryStandardValueRule(72343, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "SPECIAL ORDER") 'WrappingCode, at index 0, for Wrappings

        End If

        ' End Precedence #3 for instruction

        Return ReturnValue

    End Function
    ''''''''''''''''''''''

    ''''''''''''''''''''''
    ' This rule sets the value of the Color / Finish Sidelite Stain Color to the value from a lookup on the Staining Colors lookup table,
    ' using Stain Color from the Color / Finish section of the Window as the lookup value
    ' when the Window Staining is Staining Kit
    Private Function GetWindowInstructionValue_Case694(SourceWindow As AWindow, AssemblyID As Int32, InstructionID As Int32) As String
        'String to hold the return value of this function
        Dim ReturnValue As String = String.Empty

        ' Variables for source Window, Wrapping, and Grille components
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim SourceGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow is dereferenced here as well, so a Nothing window fails before the staining
        ' rule is evaluated.
        SourceWrapping = SourceWindow.ParentWrapping
        SourceGrilleApp = SourceWindow.Grilleapp

        ' Create local instance of BOMRule object that will be used to do majority of work
        Dim BR As New BOMRule

        ' Set BOMRule context to source component for this instruction
        BR.Window = SourceWindow
        BR.Wrapping = SourceWrapping
        BR.GrilleApp = SourceGrilleApp

        ' String variables to hold value being set and an individual value to use in assignment
        Dim ValueToSet As String = String.Empty
        ' Holds the stain colour answer that becomes the lookup key below.
        Dim IndividualValue As String = String.Empty

        ' Boolean variables to use for many decisions
        Dim Boolean1 As Boolean

        ' Create and set 'WindowInfo' object which has pre-calculated values for source Window for this instruction
        Dim WndInfo As New WindowInfo_WNAIV694(SourceWindow)

        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60647, 0, 694, 0, 0, 0) 'VSA_SLT_SLS_StainColor, at index 0, for Windows, in assembly for 694
        ' Any staining mode other than "Staining Kit" skips the lookup, and the function returns
        ' String.Empty.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            'Set Lookup Object Table/Column and perform table/column precedence check

            BR.SetLookupProperties(384, 448, "Staining Colors")

            ' The stain colour is read from RuleSections.CommercialParagraphs, while the mode
            ' above comes from SpecParagraphs. Changing either section changes which answer is
            ' read.
            IndividualValue = CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainColorAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainColorAnswer, RuleSections.CommercialParagraphs, "Color / Finish", "Stain Color"))
            ' The column "448" must match the column given to SetLookupProperties (384, 448). Only
            ' the first key is used; the other two are String.Empty. Whatever DataAccess returns
            ' for the colour, including for an unlisted one, is returned unchanged.
            ValueToSet = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(IndividualValue, String.Empty, String.Empty, "448")
            ReturnValue = ValueToSet
            ' This is logged as a lookup-table rule named "Staining Colors", not as a standard
            ' value, and uses the same id 60647 as SetMainProperties.
            AddHistoryLogEntryLookupTableRule(60647, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "Staining Colors") 'VSA_SLT_SLS_StainColor, at index 0, for Windows

        End If

        ' End Precedence #1 for instruction


        Return ReturnValue

    End Function
    ''''''''''''''''''''''

    ''''''''''''''''''''''
    ' This rule sets the value of Stain Quantity to 1
    ' when the Number of Staining Kit is 1
    ' and the Window Staining is Staining Kit
    ' This rule sets the value of Stain Quantity to 2
    ' when the Number of Staining Kit is 2
    ' and the Window Staining is Staining Kit
    ' This rule sets the value of Stain Quantity to 3
    ' when the Number of Staining Kit is 3
    ' and the Window Staining is Staining Kit
    ' This rule sets the value of Stain Quantity to 4
    ' when the Number of Staining Kit is 4
    ' and the Window Staining is Staining Kit
    ' This rule sets the value of Stain Quantity to 5
    ' when the Number of Staining Kit is 5
    ' and the Window Staining is Staining Kit
    ' This rule sets the value of Stain Quantity to 6
    ' when the Number of Staining Kit is 6
    ' and the Window Staining is Staining Kit
    Private Function GetWindowInstructionValue_Case695(SourceWindow As AWindow, AssemblyID As Int32, InstructionID As Int32) As String
        'String to hold the return value of this function
        Dim ReturnValue As String = String.Empty

        ' Variables for source Window, Wrapping, and Grille components
        Dim SourceWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim SourceGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow is dereferenced here, so a Nothing window fails before any quantity block
        ' runs.
        SourceWrapping = SourceWindow.ParentWrapping
        SourceGrilleApp = SourceWindow.Grilleapp

        ' Create local instance of BOMRule object that will be used to do majority of work
        Dim BR As New BOMRule

        ' Set BOMRule context to source component for this instruction
        BR.Window = SourceWindow
        BR.Wrapping = SourceWrapping
        BR.GrilleApp = SourceGrilleApp

        ' String variable to hold value being set
        Dim ValueToSet As String = String.Empty

        ' Boolean variables to use for many decisions
        Dim Boolean1 As Boolean

        ' Create and set 'WindowInfo' object which has pre-calculated values for source Window for this instruction
        Dim WndInfo As New WindowInfo_WNAIV695(SourceWindow)

        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60648, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        ' Each of the six blocks needs mode "Staining Kit" plus one exact quantity text, so at
        ' most one block can match and their order does not change the result. The quantity is
        ' compared as text, not as a number: "7", "01", an empty answer, or any other mode leaves
        ' String.Empty.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "1")
        If Boolean1 Then
            ' This block tests quantity before mode, while the others test mode first; both
            ' conditions must hold, so the outcome is the same. QV3 here and QV2 in the colour
            ' rule both carry the "Staining mode" answer. The prefixes belong to each rule's own
            ' WindowInfo class, so property names cannot be copied across instructions.
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        End If
        If Boolean1 Then
            ' The returned quantity is the same text as the answer, for example "3" gives Stain
            ' Quantity "3".
            ValueToSet = "1"
            ReturnValue = ValueToSet
            ' The history id 60648 must match the SetMainProperties call for this block. Each
            ' later block uses the next id, up to 60653.
            AddHistoryLogEntryStandardValueRule(60648, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "1") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #1 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60649, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        ' Every later block reads the mode again after its own SetMainProperties call, so a
        ' seventh quantity would need a new id, a new block and a matching history entry.
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "2")
        End If
        If Boolean1 Then
            ValueToSet = "2"
            ReturnValue = ValueToSet
            AddHistoryLogEntryStandardValueRule(60649, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "2") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #2 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60650, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "3")
        End If
        If Boolean1 Then
            ValueToSet = "3"
            ReturnValue = ValueToSet
            AddHistoryLogEntryStandardValueRule(60650, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "3") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #3 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60651, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "4")
        End If
        If Boolean1 Then
            ValueToSet = "4"
            ReturnValue = ValueToSet
            AddHistoryLogEntryStandardValueRule(60651, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "4") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #4 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60652, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "5")
        End If
        If Boolean1 Then
            ValueToSet = "5"
            ReturnValue = ValueToSet
            AddHistoryLogEntryStandardValueRule(60652, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "5") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #5 for instruction


        'Set Main Object Properties and perform object/property precedence check
        BR.SetMainProperties(60653, 0, 695, 0, 0, 0) 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows, in assembly for 695
        Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV3_ColorFinish_StainingmodeAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV3_ColorFinish_StainingmodeAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining mode")) = "Staining Kit")
        If Boolean1 Then
            Boolean1 = (CSRuleVariableValue(BR, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.QuestionVariable, WndInfo.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.SpecParagraphs, "Color / Finish", "Staining Kit Quantity")) = "6")
        End If
        If Boolean1 Then
            ValueToSet = "6"
            ReturnValue = ValueToSet
            AddHistoryLogEntryStandardValueRule(60653, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.eSet, NonCS_BillOfMaterials.BomHistoryTargets.eString, "6") 'VSA_SLS_SLT_StainQuantity, at index 0, for Windows

        End If

        ' End Precedence #6 for instruction


        Return ReturnValue

    End Function
    ''''''''''''''''''''''

End Class
