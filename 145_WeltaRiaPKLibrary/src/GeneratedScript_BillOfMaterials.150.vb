' Works out the text value of two instructions for a window. Case 31 runs a fixed series of colour
' and finish rules over the window's question answers. Its result is a fixed code, a lookup-table
' attribute or another assembly's instruction value. Case 258 returns a frame question's float
' value. Both bind a BOMRule to the window, its parent wrapping and its grille app, read answers
' through the inherited CSRuleVariableValue, and log each applied rule with the inherited
' AddHistoryLogEntry methods. In case 31 a later match overwrites an earlier one, so the last
' matching rule decides, and an empty string comes back when none match.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Ruler
Imports ZALDETIA.Ruler.CASRuler
Imports ZALDETIA.Interface
Imports ZALDETIA.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " CASE ID 31 "

    ''' <summary>
    ''' This routine will determine if the window 
    ''' being checked requires this instruction. 
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="AssemblyID"></param>
    ''' <param name="InstructionID"></param>
    ''' <returns></returns>
    ''' <remarks>The string value returned will be put into the 
    ''' History collection of this PD.</remarks>
    Private Function GetWindowInstructionValue_Case31(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer) As String

        ' variables used to assist in getting the value for the instruction on this wndow
        Dim cWindow As WeltaRia.AWindow = SourceWindow
        ' SourceWindow must not be Nothing: its parent wrapping and grille app are read from it
        ' before any rule runs, and reading a member through Nothing throws a
        ' NullReferenceException.
        Dim cWr As WeltaRia.MIREVELWrapping = Nothing
        Dim cGrilleapp As WeltaRia.AGrilleApp = Nothing


        ' set the return value to a default. 
        Dim ReturnValue As String = String.Empty

        ' set the Wrpping object
        cWr = cWindow.ParentWrapping

        ' set the Grilleapp object
        cGrilleapp = cWindow.Grilleapp

        ' Create the BOM rule object.
        Dim _Rule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()

        ' set required objects on the rule object
        _Rule.Window = cWindow
        _Rule.Wrapping = cWr
        _Rule.GrilleApp = cGrilleapp

        ' Begin adding code for processing the rule here.             

        ' Temporary variables
        Dim cSource As String = String.Empty

        ' using the WindowInfo object to help consolidate hard coded strings used to process questions in the rule
        Dim _WindowInfo As WindowInfo_WNAIV31 = New WindowInfo_WNAIV31(cWindow)
        ' The lookup helper is bound to this window and assembly, and in this method only rule
        ' 58743 uses it, to read an instruction value from the "Unit" assembly.
        Dim _BOMLookupHelper As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' _Result holds the value of the rule that just matched and is then copied into
        ' ReturnValue; ReturnValue starts empty, so an empty string is returned when no rule
        ' matches.
        Dim _Result As String = ""

        Dim _boolResult As Boolean

        ' Each rule block first re-points the single shared _Rule at a rule number, here 5525,
        ' which is also the first argument of its history entry. The block then tests the answers
        ' and, on a match, overwrites ReturnValue. Blocks run in this fixed order, so the last
        ' matching block wins.
        _Rule.SetMainProperties(5525, 0, 31, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads: Color is "White #141" and Paint is
        ' "No" or "Interior". Each comparison calls CSRuleVariableValue again. Short-circuiting
        ' skips the Paint read when Color fails. Example: Color "White #141", Paint "Interior"
        ' makes the first pair false and the second true.
        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV2_ColorFinish_ColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV2_ColorFinish_ColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Color")) = "White #141") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "No") OrElse (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV2_ColorFinish_ColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV2_ColorFinish_ColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Color")) = "White #141") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "Interior")
        ' The rule has three alternative conditions tried in turn, and each later one is evaluated
        ' only while every earlier one failed, so together they act as one OR chain.
        If _boolResult = False Then
            _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV4_ColorFinish_ExteriorSlabStandardColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV4_ColorFinish_ExteriorSlabStandardColorAnswer, _
                 RuleSections.SectionType_None, _
                 "Color / Finish", _
                 "Exterior Slab Standard Color")) = "White #141")
        End If

        ' Third alternative: a "Steel" slab whose exterior slab standard color is "No Paint" also
        ' yields W141, even when the Color answer is something else entirely.
        If _boolResult = False Then
            _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV6_UnitType_SlabMaterialAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV6_UnitType_SlabMaterialAnswer, _
                 RuleSections.SectionType_None, _
                 "Unit Type", _
                 "Slab Material")) = "Steel") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV4_ColorFinish_ExteriorSlabStandardColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV4_ColorFinish_ExteriorSlabStandardColorAnswer, _
                 RuleSections.SectionType_None, _
                 "Color / Finish", _
                 "Exterior Slab Standard Color")) = "No Paint")
        End If

        If _boolResult Then
            ' A fixed code result, so it is logged with the standard-value variant, whose last
            ' argument repeats the literal returned.
            _Result = "W141"

            ReturnValue = _Result

            ' Logged under the same number given to SetMainProperties, as a Get on the instruction
            ' target.
            AddHistoryLogEntryStandardValueRule(5525, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "W141")
        End If

        ' Rule 43336 mirrors 5525 with "Primed" in place of "White #141" and no Steel alternative.
        ' Because it runs later, Color "White #141" with Paint "No" and exterior slab color
        ' "Primed" first sets "W141", then ends as "PR".
        _Rule.SetMainProperties(43336, 0, 31, 0, 0, 0)

        ' Same precedence as rule 5525: Color is "Primed" and Paint is "No" or "Interior".
        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV2_ColorFinish_ColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV2_ColorFinish_ColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Color")) = "Primed") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "No") OrElse (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV2_ColorFinish_ColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV2_ColorFinish_ColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Color")) = "Primed") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "Interior")
        ' Fallback alternative, tried only when the Color/Paint test failed: exterior slab
        ' standard color "Primed".
        If _boolResult = False Then
            _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV4_ColorFinish_ExteriorSlabStandardColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV4_ColorFinish_ExteriorSlabStandardColorAnswer, _
                 RuleSections.SectionType_None, _
                 "Color / Finish", _
                 "Exterior Slab Standard Color")) = "Primed")
        End If

        If _boolResult Then
            _Result = "PR"

            ReturnValue = _Result

            ' Standard-value history entry for the literal "PR", under rule 43336.
            AddHistoryLogEntryStandardValueRule(43336, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "PR")
        End If

        ' Rule 5526 applies only when Paint is exactly "Yes (Exterior and Interior Same)", and its
        ' value comes from a lookup table rather than a literal.
        _Rule.SetMainProperties(5526, 0, 31, 0, 0, 0)

        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "Yes (Exterior and Interior Same)")

        If _boolResult Then
            Dim _partNumber As String

            ' SetLookupProperties runs before the lookup-section read. The attribute text "88"
            ' passed to LookupAttribute below matches its second number. The other lookups keep
            ' the same pairing: 166, 83, 459 and 461.
            _Rule.SetLookupProperties(68, 88, "Paint Color")

            ' The Paint Color answer is read with SectionType_Lookup and used as the part number
            ' key for the lookup.
            _partNumber = CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV7_ColorFinish_PaintColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV7_ColorFinish_PaintColorAnswer, _
                 RuleSections.SectionType_Lookup, _
                 "Color / Finish", _
                 "Paint Color"))

            ' LookupAttribute gets the part number, two empty strings and the attribute number as
            ' text. Whatever it returns becomes the result unchecked, an empty value included.
            _Result = _
                DataAccess.LookupAttribute(_partNumber, String.Empty, String.Empty, "88")

            ReturnValue = _Result


            ' Lookup results are logged with the lookup-table variant, whose last argument is the
            ' lookup name rather than the value.
            AddHistoryLogEntryLookupTableRule(5526, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Paint Color")
        End If

        _Rule.SetMainProperties(10923, 0, 31, 0, 0, 0)

        ' Not applies only to the first comparison, so this reads: Paint is neither "No" nor
        ' "Interior", and Exterior Paint Color is "Exterior painted all same color". Paint "No"
        ' fails at once, and the other two answers are not read.
        _boolResult = Not (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "No") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) <> "Interior") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV8_ColorFinish_ExteriorPaintColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV8_ColorFinish_ExteriorPaintColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Exterior Paint Color")) = "Exterior painted all same color")

        If _boolResult Then
            Dim _partNumber As String

            ' Lookup 141/166, keyed by the Exterior Color answer read next.
            _Rule.SetLookupProperties(141, 166, "Paint Exterior Color")

            _partNumber = CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV9_ColorFinish_ExteriorColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV9_ColorFinish_ExteriorColorAnswer, _
                 RuleSections.SectionType_Lookup, _
                 "Color / Finish", _
                 "Exterior Color"))

            _Result = _
                DataAccess.LookupAttribute(_partNumber, String.Empty, String.Empty, "166")

            ReturnValue = _Result


            AddHistoryLogEntryLookupTableRule(10923, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Paint Exterior Color")
        End If

        ' Rule 10926 is the "different colors" counterpart of 10923. The Exterior Paint Color
        ' answer holds a single value, so at most one of the two matches.
        _Rule.SetMainProperties(10926, 0, 31, 0, 0, 0)

        ' This adds one condition to the 10923 test: the exterior slab standard color must not be
        ' "No Paint". That same answer becomes the lookup key below.
        _boolResult = Not (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) = "No") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) <> "Interior") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV8_ColorFinish_ExteriorPaintColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV8_ColorFinish_ExteriorPaintColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Exterior Paint Color")) = "Exterior painted different colors") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV4_ColorFinish_ExteriorSlabStandardColorAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV4_ColorFinish_ExteriorSlabStandardColorAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Exterior Slab Standard Color")) <> "No Paint")

        If _boolResult Then
            Dim _partNumber As String

            _Rule.SetLookupProperties(63, 83, "Paint Exterior Slab Color Code")

            ' Unlike the other lookups, the key is the same answer already tested in the condition
            ' above.
            _partNumber = CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV4_ColorFinish_ExteriorSlabStandardColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV4_ColorFinish_ExteriorSlabStandardColorAnswer, _
                 RuleSections.SectionType_Lookup, _
                 "Color / Finish", _
                 "Exterior Slab Standard Color"))

            ' Attribute "83" pairs with the 63/83 lookup set just before.
            _Result = _
                DataAccess.LookupAttribute(_partNumber, String.Empty, String.Empty, "83")

            ReturnValue = _Result


            AddHistoryLogEntryLookupTableRule(10926, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Paint Exterior Slab Color Code")
        End If

        ' Rule 58743 depends on the product type as well as on a question answer.
        _Rule.SetMainProperties(58743, 0, 31, 0, 0, 0)

        ' iPType is compared with the direct-set window product type first. Only for that type is
        ' the sidelite answer read, and it must be "Full Lite".
        _boolResult = (_WindowInfo.iPType = WeltaRia.ProductTypes.PROD_Direct_Set_Window) AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV10_UnitType_DirectSetSideliteOptionsAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV10_UnitType_DirectSetSideliteOptionsAnswer, _
             RuleSections.SectionType_None, _
             "Unit Type", _
             "Direct Set Sidelite Options")) = "Full Lite")

        If _boolResult Then
            ' The value is copied from the "Exterior Frame Color" instruction of the "Unit"
            ' assembly, through the helper bound to this window and assembly.
            _Result = GetOtherAssemblyInstructionValue(_BOMLookupHelper, "Unit", "Exterior Frame Color")

            ReturnValue = _Result

            ' Logged with the virtual-function variant, which also records the function name and
            ' its two arguments.
            AddHistoryLogEntryVirtualFunctionRule(58743, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Get Other Assembly Instruction Value", "Unit", "Exterior Frame Color")
        End If

        ' Rule 61760 returns "NONE" for fiberglass slabs that get no finish.
        _Rule.SetMainProperties(61760, 0, 31, 0, 0, 0)

        ' With AndAlso above OrElse, this reads: Slab Material is "Fiberglass", and either the
        ' fiberglass painting answer is "No Paint", or Stain is none of its three listed answers
        ' and Paint is none of its three listed answers. Example: Fiberglass, a painting answer
        ' other than "No Paint", and Paint "Interior" passes if Stain is also unlisted.
        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV6_UnitType_SlabMaterialAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV6_UnitType_SlabMaterialAnswer, _
             RuleSections.SectionType_None, _
             "Unit Type", _
             "Slab Material")) = "Fiberglass") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV11_ColorFinish_ExteriorFiberglassSlabPaintingAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV11_ColorFinish_ExteriorFiberglassSlabPaintingAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Exterior Fiberglass Slab Painting")) = "No Paint") OrElse (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV6_UnitType_SlabMaterialAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV6_UnitType_SlabMaterialAnswer, _
             RuleSections.SectionType_None, _
             "Unit Type", _
             "Slab Material")) = "Fiberglass") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) <> "Stain Exterior Only") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) <> "Yes (Interior and Exterior)") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) <> "Yes (Interior and Exterior different)") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) <> "Exterior") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) <> "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV3_ColorFinish_PaintAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV3_ColorFinish_PaintAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Paint")) <> "Yes (Exterior and Interior Same)")

        ' This runs after the paint lookups, so "NONE" here replaces any value they set, and the
        ' staining rules below can in turn replace it.
        If _boolResult Then
            _Result = "NONE"

            ReturnValue = _Result

            ' Standard-value history entry for the literal "NONE", under rule 61760.
            AddHistoryLogEntryStandardValueRule(61760, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "NONE")
        End If

        ' Rule 61700 needs factory staining with staining on the exterior only, or on both sides
        ' in different colours.
        _Rule.SetMainProperties(61700, 0, 31, 0, 0, 0)

        ' Parsed as (mode "Factory Staining" and Stain "Stain Exterior Only") or (mode "Factory
        ' Staining" and Stain "Yes (Interior and Exterior different)"). The staining mode is read
        ' again when the first pair fails.
        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV13_ColorFinish_StainingmodeAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV13_ColorFinish_StainingmodeAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) = "Stain Exterior Only") OrElse (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV13_ColorFinish_StainingmodeAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV13_ColorFinish_StainingmodeAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) = "Yes (Interior and Exterior different)")

        If _boolResult Then
            Dim _partNumber As String

            ' Lookup 394/459, keyed by the Exterior Stain Color answer.
            _Rule.SetLookupProperties(394, 459, "Stain Door Exterior Color")

            _partNumber = CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV14_ColorFinish_ExteriorStainColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV14_ColorFinish_ExteriorStainColorAnswer, _
                 RuleSections.SectionType_Lookup, _
                 "Color / Finish", _
                 "Exterior Stain Color"))

            ' Attribute "459" pairs with the lookup set just above, and the result is taken as
            ' returned.
            _Result = _
                DataAccess.LookupAttribute(_partNumber, String.Empty, String.Empty, "459")

            ReturnValue = _Result


            AddHistoryLogEntryLookupTableRule(61700, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Stain Door Exterior Color")
        End If

        ' Rule 61702 covers the remaining factory answer, "Yes (Interior and Exterior)", and is
        ' keyed by the Factory Stain Color answer. Stain holds one answer, so it never matches
        ' together with 61700.
        _Rule.SetMainProperties(61702, 0, 31, 0, 0, 0)

        _boolResult = (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV13_ColorFinish_StainingmodeAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV13_ColorFinish_StainingmodeAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Staining mode")) = "Factory Staining") AndAlso (CSRuleVariableValue(_Rule, New RuleVariable( _
             "QV12_ColorFinish_StainAnswer", _
             RuleVariableTypes.RuleVarTypes_Q, _
             _WindowInfo.QV12_ColorFinish_StainAnswer, _
             RuleSections.SectionType_None, _
             "Color / Finish", _
             "Stain")) = "Yes (Interior and Exterior)")

        If _boolResult Then
            Dim _partNumber As String

            _Rule.SetLookupProperties(396, 461, "Stain Factory Colors")

            _partNumber = CSRuleVariableValue(_Rule, New RuleVariable( _
                 "QV15_ColorFinish_FactoryStainColorAnswer", _
                 RuleVariableTypes.RuleVarTypes_Q, _
                 _WindowInfo.QV15_ColorFinish_FactoryStainColorAnswer, _
                 RuleSections.SectionType_Lookup, _
                 "Color / Finish", _
                 "Factory Stain Color"))

            ' Attribute "461" pairs with the 396/461 lookup set just above.
            _Result = _
                DataAccess.LookupAttribute(_partNumber, String.Empty, String.Empty, "461")

            ReturnValue = _Result


            AddHistoryLogEntryLookupTableRule(61702, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Stain Factory Colors")
        End If

        ' Returns the value of the last rule that matched, or the empty string set at the start
        ' when none did.
        Return ReturnValue

    End Function

#End Region

#Region " CASE 258 "
    ''' <summary>
    ''' This routine will determine if the window 
    ''' being checked requires this instruction. 
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="AssemblyID"></param>
    ''' <param name="InstructionID"></param>
    ''' <returns></returns>
    ''' <remarks>The string value returned will be put into the 
    ''' History collection of this PD.</remarks>
    Private Function GetWindowInstructionValue_Case258(ByVal SourceWindow As WeltaRia.AWindow, _
       ByVal AssemblyID As Integer, _
       ByVal InstructionID As Integer) As String

        ' variables used to assist in getting the value for the instruction on this wndow
        Dim cWindow As WeltaRia.AWindow = SourceWindow
        ' The same precondition as case 31 applies: SourceWindow must not be Nothing.
        Dim cWr As WeltaRia.MIREVELWrapping = Nothing
        Dim cGrilleapp As WeltaRia.AGrilleApp = Nothing


        ' set the return value to a default. 
        Dim ReturnValue As String = String.Empty

        ' set the Wrpping object
        cWr = cWindow.ParentWrapping

        ' set the Grilleapp object
        cGrilleapp = cWindow.Grilleapp

        ' Create the BOM rule object.
        Dim _Rule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()

        ' set required objects on the rule object
        _Rule.Window = cWindow
        _Rule.Wrapping = cWr
        _Rule.GrilleApp = cGrilleapp

        ' Begin adding code for processing the rule here.             

        ' Temporary variables
        Dim cSource As String = String.Empty

        ' The helper ties the float read below to this window and assembly.
        Dim _BOMLookupHelper As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim _boolResult As Boolean
        Dim _Result As String = ""

        ' _boolResult is set to True directly, so the block below always runs and this instruction
        ' always takes the question's value.
        _boolResult = True

        If _boolResult Then
            ' Reads the current float value of the "Custom Exterior Jamb Extension Depth" question
            ' in the "Frame" section of the window, kept as text.
            _Result = GetWindowQuestionCurrentFloatValue(_BOMLookupHelper, "Frame", "Custom Exterior Jamb Extension Depth")

            ReturnValue = _Result

            ' Logged under rule 8374 with the virtual-function variant. No SetMainProperties call
            ' comes before it, unlike every rule in case 31.
            AddHistoryLogEntryVirtualFunctionRule(8374, ReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomHistory_Get, BomHistoryTargets.Target_Instruction, "Get Question Float Value (Window)", "Frame", "Custom Exterior Jamb Extension Depth")
        End If

        ' The text from the float read is returned as is, with no fallback value.
        Return ReturnValue

    End Function
#End Region

End Class
