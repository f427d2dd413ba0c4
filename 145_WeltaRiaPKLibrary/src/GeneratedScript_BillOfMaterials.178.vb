' Builds bill-of-materials instruction strings for a window by running rule sections in a fixed
' order. Each section appends a literal code, a fetched instruction value or a looked-up value to
' a running result, and logs the whole string built so far to the history. The case-1053 function
' assembles a glass-moulding code from these parts: the current assembly's moulding width and
' height, shape keywords found in the door or sidelite glass-size answer, the moulding answer, a
' material lookup and a custom condition. The case-573 function sends each assembly ID to one of
' two rule functions; the rule shown adds 2 to the current assembly's glass height. Sections that
' read answers first re-tag the shared BOMRule with SetMainProperties, so each read and its log
' entry carry the same rule number.
Option Strict Off
Option Explicit On

Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''################################################################
    ''Script Fragments


#Region "GetInstructionValue"

    ''Script Fragment: GetWindowInstructionValue_Case1053  
    ''Script Fragment: GetWindowInstructionValue_Case1053  
    Private Function GetWindowInstructionValue_Case1053(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
                                              ByVal InstructionID As Integer) As String


        ''1.  Local variable declaration
        Dim sReturn As String = String.Empty
        ' The result is built left to right in sReturn. Sections only assign or append and never
        ' remove text, so section order is the order of codes in the output. Example: a
        ' non-VSADoor window whose moulding width and height come back as 30 and 64, whose door
        ' glass size answer contains Arch and whose door moulding answer is Contemporary PVC. It
        ' gives H-30X64AR-EGM-W-M, then the door material lookup result, then -UNUSED if that
        ' section's test also holds.
        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oApp As AGrilleApp = Nothing
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim rc As String = String.Empty


        ''2.  Source Information
        Dim oWindow As AWindow = SourceWindow

        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        ' oRule carries the window, its parent wrapping and its application. This one object is
        ' passed to every CSRuleVariableValue call below, and each section re-tags it before
        ' reading.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp

        ''3.  Variables
        Dim lookupAttValue As String

        Dim otherAssemblyValue As String = String.Empty
        Dim nConditionNumber As Integer
        Dim msg As String = ""
        Dim wPropertyValue As String = String.Empty


        ''4.  Wrapper Classes
        Dim hasCF As Boolean

        ' theWindow wraps the source window. It supplies the product type, the answer values read
        ' below, and the stored flag and value for the IsGlassMouldingIncluded custom condition.
        ' It is created anew on each call.
        Dim theWindow As New WindowInfo_WNAIV1053(oWindow)


        ''5.  OtherAssembly
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '------------------------------------------------------------
        ' "H-"
        '  
        hasCF = True

        ' The prefix section has no real condition, because hasCF is set True just above, so H-
        ' opens every result. Its log entry uses GetValue where every later section uses
        ' Concatenate, matching that this step assigns sReturn instead of appending to it.
        If hasCF Then
            rc = "H-"
            sReturn = rc
            ' Each history entry receives the whole string built so far, not just the added piece,
            ' so the log shows the result growing step by step.
            Me.AddHistoryLogEntryStandardValueRule(80641, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.FinalValue, "H-")
            ' Width and height come from the current assembly's own instructions through
            ' GetOtherAssemblyInstructionValue and are joined by an X, e.g. 30 and 64 give
            ' H-30X64.
            rc = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Width")
            sReturn &= rc
            Me.AddHistoryLogEntryVirtualFunctionRule(80634, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "Get Other Assembly Instruction Value", _
                                             "Current Assembly", _
                                             "Glass Moulding Width")
            ' The X is appended whatever the fetched values are, e.g. an empty height gives H-30X.
            rc = "X"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80636, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "X")
            rc = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Height")
            sReturn &= rc
            Me.AddHistoryLogEntryVirtualFunctionRule(80635, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "Get Other Assembly Instruction Value", _
                                             "Current Assembly", _
                                             "Glass Moulding Height")
        End If
        ''------------------------------------------------------------
        ' "RT"
        '  * QV2 Door Panel Glass Size INCLUDES Round Top/QV4 Sidelite Panel Glass Size INCLUDES Round Top
        oRule.SetMainProperties(80642, 0, 1053, 0, 0, 0)

        ' Product type picks the answer to test: non-VSADoor products test the door panel glass
        ' size, and VSADoor products test the sidelite glass size. AndAlso binds tighter than
        ' OrElse, so the two branches combine as door case OrElse sidelite case. The IsNullOrEmpty
        ' test comes first so that, through short-circuiting, IndexOf runs only on a non-empty
        ' value. The match is a case-insensitive substring search.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("Round Top", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round Top", StringComparison.InvariantCultureIgnoreCase) >= 0))

        ' Shape sections are independent rather than exclusive. An answer containing both Round
        ' Top and Arch appends RT here and AR later, giving RTAR; an answer with no keyword adds
        ' no shape code.
        If hasCF Then
            rc = "RT"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80642, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "RT")
        End If
        ''------------------------------------------------------------
        ' "HM"
        '  * QV2 Door Panel Glass Size INCLUDES Half Moon/QV4 Sidelite Panel Glass Size INCLUDES Half Moon
        oRule.SetMainProperties(80643, 0, 1053, 0, 0, 0)

        ' Same test as the Round Top section with Half Moon as the keyword. The rule tag is set
        ' first so the reads and the log entry share the same number.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0))

        If hasCF Then
            rc = "HM"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80643, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "HM")
        End If
        ''------------------------------------------------------------
        ' "OV"
        '  * QV2 Door Panel Glass Size INCLUDES OVAL/QV4 Sidelite Panel Glass Size INCLUDES OVAL

        oRule.SetMainProperties(80644, 0, 1053, 0, 0, 0)

        ' The keyword is written OVAL, but the case-insensitive comparison means an answer
        ' containing Oval or oval still matches.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0))

        If hasCF Then
            rc = "OV"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80644, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "OV")
        End If
        ''------------------------------------------------------------
        ' "ST"
        '  * QV2 Door Panel Glass Size INCLUDES Scroll Top/QV4 Sidelite Panel Glass Size INCLUDES Scroll Top
        oRule.SetMainProperties(80645, 0, 1053, 0, 0, 0)
        ' Scroll Top keyword, with the same door-versus-sidelite choice by product type.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("Scroll Top", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll Top", StringComparison.InvariantCultureIgnoreCase) >= 0))

        If hasCF Then
            rc = "ST"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80645, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "ST")
        End If
        ''------------------------------------------------------------
        ' "CT"
        '  * QV2 Door Panel Glass Size INCLUDES Camberl Top/QV4 Sidelite Panel Glass Size INCLUDES Camberl Top
        oRule.SetMainProperties(80646, 0, 1053, 0, 0, 0)
        ' The answer must contain Camberl Top with these exact letters; only letter case is
        ' ignored, since IndexOf does no other normalisation.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("Camberl Top", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camberl Top", StringComparison.InvariantCultureIgnoreCase) >= 0))

        If hasCF Then
            rc = "CT"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80646, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "CT")
        End If
        ''------------------------------------------------------------
        ' "AR"
        '  * QV2 Door Panel Glass Size INCLUDES Arch/QV4 Sidelite Panel Glass Size INCLUDES Arch
        oRule.SetMainProperties(80647, 0, 1053, 0, 0, 0)
        ' Arch matches anywhere inside the answer, including inside longer words. For example, an
        ' answer containing Archway also qualifies.
        hasCF = ((theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV2_DoorPanel_GlassSizeAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0))) OrElse _
            (theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size"))) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.ACVValue, theWindow.QV4_SidelitePanel_SideliteGlassSizeAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0))

        If hasCF Then
            rc = "AR"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80647, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "AR")
        End If
        ''------------------------------------------------------------
        ' "-EGM-W-"
        '  
        hasCF = True

        ' Fixed separator with no condition, placed after the shape codes. It appears even when no
        ' shape matched, e.g. H-30X64-EGM-W- followed by the moulding-type code.
        If hasCF Then
            rc = "-EGM-W-"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(80648, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "-EGM-W-")
        End If
        ''------------------------------------------------------------
        ' "C"
        '  * QV5 Sidelite Panel Sidelite Glass Moulding(radio group)(QV6 Door Panel Glass Moulding(radio group) == PVC Interior / PVC Exterior)(????)
        oRule.SetMainProperties(81150, 0, 1053, 0, 0, 0)
        ' The moulding-type codes C, M and W compare the whole answer with =, not a substring
        ' search. VSADoor products use the sidelite moulding answer and all others use the door
        ' moulding answer.
        hasCF = ((theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV5_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV5_SidelitePanel_SideliteGlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior")) OrElse _
            (theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV6_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV6_DoorPanel_GlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior")

        ' C, M and W test the answer against three different values. When the answer reads the
        ' same in all three sections, at most one of these letters is appended.
        If hasCF Then
            rc = "C"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(81150, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "C")
        End If
        ''------------------------------------------------------------
        ' "M"
        '  * QV5 Sidelite Panel Sidelite Glass Moulding(radio group)(QV6 Door Panel Glass Moulding(radio group) IS Contemporary PVC)(????)
        oRule.SetMainProperties(81151, 0, 1053, 0, 0, 0)
        ' Contemporary PVC selects M, with the same product-type routing as the C section.
        hasCF = ((theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV5_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV5_SidelitePanel_SideliteGlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Moulding")) = "Contemporary PVC")) OrElse _
            (theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV6_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV6_DoorPanel_GlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Moulding")) = "Contemporary PVC")

        If hasCF Then
            rc = "M"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(81151, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "M")
        End If
        ''------------------------------------------------------------
        ' "W"
        '  * QV5 Sidelite Panel Sidelite Glass Moulding(radio group)(QV6 Door Panel Glass Moulding(radio group) IS Stainable Woodgrain Glass Moulding)(????)
        oRule.SetMainProperties(81152, 0, 1053, 0, 0, 0)
        ' Stainable Woodgrain Glass Moulding selects W, again as a whole-value match.
        hasCF = ((theWindow.iPType = ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV5_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV5_SidelitePanel_SideliteGlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Moulding")) = "Stainable Woodgrain Glass Moulding")) OrElse _
            (theWindow.iPType <> ProductTypes.VSADoor) AndAlso _
            (CSRuleVariableValue(oRule, _
            New RuleVariable("QV6_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV6_DoorPanel_GlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Moulding")) = "Stainable Woodgrain Glass Moulding")

        If hasCF Then
            rc = "W"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(81152, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "W")
        End If
        ''------------------------------------------------------------
        ' Glass Moulding Material Code DOOR
        '  
        oRule.SetMainProperties(81148, 0, 1053, 0, 0, 0)
        ' Exactly one of the two material lookups runs. The door lookup needs a non-VSADoor
        ' product and the sidelite lookup needs a VSADoor product.
        hasCF = (theWindow.iPType <> ProductTypes.VSADoor)

        If hasCF Then

            ' The lookup properties are set on oRule before the answer is read. The 378 given here
            ' is the same value passed as the last LookupAttribute argument below.
            oRule.SetLookupProperties(331, 378, "Glass Moulding Material Code DOOR")
            ' This read uses RuleSections.ThisProduct, while the condition tests above read the
            ' same answer variable with RuleSections.CurrentProduct.
            lookupAttValue = CSRuleVariableValue(oRule, _
            New RuleVariable("QV6_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.ACVValue, _
            theWindow.QV6_DoorPanel_GlassMouldingAnswer, RuleSections.ThisProduct, "Door Panel", "Glass Moulding"))
            ' The door moulding answer is the lookup key and both middle arguments are empty. The
            ' result is appended as returned, so an empty lookup result adds nothing.
            rc = DataAccess.LookupAttribute(lookupAttValue, String.Empty, _
                                            String.Empty, "378")
            sReturn &= rc
            ' Uses the lookup-table form of the history entry, naming the lookup instead of a
            ' literal value.
            Me.AddHistoryLogEntryLookupTableRule(81148, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "Glass Moulding Material Code DOOR")
        End If
        ''------------------------------------------------------------
        ' Glass Moulding Material SIDELITE
        '  
        oRule.SetMainProperties(81149, 0, 1053, 0, 0, 0)
        hasCF = (theWindow.iPType = ProductTypes.VSADoor)

        If hasCF Then

            ' Sidelite counterpart of the door lookup, using 379 in both places.
            oRule.SetLookupProperties(332, 379, "Glass Moulding Material SIDELITE")
            lookupAttValue = CSRuleVariableValue(oRule, _
            New RuleVariable("QV5_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.ACVValue, _
            theWindow.QV5_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.ThisProduct, "Sidelite Panel", "Sidelite Glass Moulding"))
            ' The sidelite moulding answer is the key, and the result is appended directly to
            ' sReturn.
            rc = DataAccess.LookupAttribute(lookupAttValue, String.Empty, _
                                            String.Empty, "379")
            sReturn &= rc
            Me.AddHistoryLogEntryLookupTableRule(81149, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "Glass Moulding Material SIDELITE")
        End If
        ''------------------------------------------------------------
        ' "-UNUSED"
        '  * IsGlassMouldingIncluded() == PVC Interior / PVC Exterior. QV6 Door Panel Glass Moulding(radio group) == PVC Interior / PVC Exterior *** Includes [PVC Interior Only] [PVC Exterior Only] [PVC Interior and PVC Exterior] QV5 Sidelite Panel Sidelite Glass Moulding(radio group) == PVC Interior / PVC Exterior
        oRule.SetMainProperties(85642, 0, 1053, 0, 0, 0)
        ' Unlike the other conditional sections, this one ignores product type. It tests the door
        ' moulding answer first, then the sidelite moulding answer. A match counts only when the
        ' IsGlassMouldingIncluded custom condition also returns true.
        hasCF = (CSRuleVariableValue(oRule, _
            New RuleVariable("QV6_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV6_DoorPanel_GlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Door Panel", "Glass Moulding")) = "PVC Interior / PVC Exterior")
        If hasCF Then
            ' The custom condition is evaluated lazily and at most once per theWindow. After the
            ' first evaluation the NotSet flag is cleared, and later checks read the stored CF
            ' value.
            If theWindow.CFNotSet_IsGlassMouldingIncluded Then
                theWindow.CF_IsGlassMouldingIncluded = Me.CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(oAttributes))
                theWindow.CFNotSet_IsGlassMouldingIncluded = False
            End If
            ' If the door answer matched but the custom condition is false, hasCF becomes False
            ' and the sidelite test below still runs.
            hasCF = theWindow.CF_IsGlassMouldingIncluded
        End If
        If Not hasCF Then

            ' Reached when the door answer did not match or the condition was false. Example: both
            ' answers match and the condition returned false at the door check. The sidelite check
            ' then reuses that stored false, so -UNUSED is not appended.
            hasCF = (CSRuleVariableValue(oRule, _
            New RuleVariable("QV5_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.ACVValue, theWindow.QV5_SidelitePanel_SideliteGlassMouldingAnswer, _
            RuleSections.CurrentProduct, "Sidelite Panel", "Sidelite Glass Moulding")) = "PVC Interior / PVC Exterior")

            If hasCF Then
                ' If the door branch already evaluated the condition, the NotSet flag is False
                ' here, and the stored result is used without calling CustomCondition again.
                If theWindow.CFNotSet_IsGlassMouldingIncluded Then
                    theWindow.CF_IsGlassMouldingIncluded = Me.CustomCondition("IsGlassMouldingIncluded", New CustomBOMValueConditionParam(oAttributes))
                    theWindow.CFNotSet_IsGlassMouldingIncluded = False
                End If
                hasCF = theWindow.CF_IsGlassMouldingIncluded
            End If
        End If

        If hasCF Then
            rc = "-UNUSED"
            sReturn &= rc
            Me.AddHistoryLogEntryStandardValueRule(85642, sReturn, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Concatenate, BomHistoryTargets.FinalValue, "-UNUSED")
        End If
        ' Every path that reaches here has H- and -EGM-W- in the result, so the returned string is
        ' not empty.
        Return sReturn
    End Function


    ''Script Fragment: GetWindowInstructionValue_Case573  
    ''Script Fragment: GetWindowInstructionValue_Case573  
    Private Function GetWindowInstructionValue_Case573(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, _
                                              ByVal InstructionID As Integer) As String


        ''1.  Local variable declaration
        Dim sReturn As String = String.Empty
        ' Dispatches by AssemblyID: IDs 55 to 59 go to rule 72629 and every other ID goes to rule
        ' 72628. The two If conditions are exact complements, so exactly one rule runs, and its
        ' return value becomes the result. The empty sReturn is handed to it as the starting
        ' value.
        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oApp As AGrilleApp = Nothing
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim rc As String = String.Empty


        ''2.  Source Information
        Dim oWindow As AWindow = SourceWindow

        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        ' oRule is built the same way as in the case-1053 function and passed to the chosen rule
        ' together with the assembly attributes.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp


        ''3.  OtherAssembly
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ''------------------------------------------------------------
        If (AssemblyID <> 56) AndAlso (AssemblyID <> 55) AndAlso (AssemblyID <> 57) AndAlso (AssemblyID <> 58) AndAlso (AssemblyID <> 59) Then
            ' e.g. AssemblyID 54 passes all five inequality tests and lands here.
            sReturn = GetWindowInstructionValue_Case573_R72628(AssemblyID, InstructionID, sReturn, oRule, oAttributes)
        End If
        ''------------------------------------------------------------
        If (AssemblyID = 56) OrElse (AssemblyID = 55) OrElse (AssemblyID = 57) OrElse (AssemblyID = 58) OrElse (AssemblyID = 59) Then
            ' e.g. AssemblyID 57 matches the third comparison and lands here instead.
            sReturn = GetWindowInstructionValue_Case573_R72629(AssemblyID, InstructionID, sReturn, oRule, oAttributes)
        End If
        Return sReturn
    End Function


#End Region

#Region "Rules"

    ''Rule #: GetWindowInstructionValue_Case573_R72628
    ''Rule #: GetWindowInstructionValue_Case573_R72628
    Private Function GetWindowInstructionValue_Case573_R72628(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ''Local Variable For Rule
        Dim sReturn As String = String.Empty
        ''Local Variable For rule: 72628
        Dim asSingleValue, tempSingleValue As Single
        Dim otherAssemblyValue As String = String.Empty

        asSingleValue = 0
        tempSingleValue = 0

        ' The rule's condition is the constant True, so the body runs on every call.
        If True = True Then
            ' The height is kept in otherAssemblyValue because rc is reused for the constant on
            ' the next steps.
            otherAssemblyValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc = otherAssemblyValue

            ' The fetched height is logged with action GetValue before any addition.
            Me.AddHistoryLogEntryVirtualFunctionRule(47423, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.FinalValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")

            rc = "2"


            ' The addition happens only when both the constant and the fetched height parse as
            ' Single. For example, a height of 36.5 gives 2 + 36.5 = 38.5, turned back into text
            ' by SingleToString.
            If FormatAsSingle(rc, asSingleValue) Then
                If FormatAsSingle(otherAssemblyValue, tempSingleValue) Then
                    asSingleValue = asSingleValue + tempSingleValue
                    rc = SingleToString(asSingleValue)
                Else
                    ' When the height does not parse, the raw height text is returned unchanged,
                    ' without the 2 added.
                    rc = otherAssemblyValue
                End If
            ElseIf rc.Length = 0 Then
                ' When the constant does not parse and is empty, the result is the m_sError
                ' template filled with the rule number 49344 and the words add to.
                rc = String.Format(m_sError, "49344", "add to")
            End If

            ' Logged with action Add and the literal 2, after rc already holds the final value.
            Me.AddHistoryLogEntryStandardValueRule(49344, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.FinalValue, "2")

        End If
        ' Returns rc, which the case-573 function assigns as its own result.
        Return rc
    End Function

#End Region

End Class
