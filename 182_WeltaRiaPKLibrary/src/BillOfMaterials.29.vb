' Answers bill-of-materials questions about the current configuration for the generated
' BillOfMaterials script. Instruction lookups read the shared fields m_oCurrentAssembly,
' m_oCurrentWindowAssemblies and m_oCurrentPart, so those must already point at the assembly,
' window assemblies and part being built before the lookups or HasPaintedOverride run. The other
' helpers walk the VSACommon window sets and windows, reading question answers to build
' description strings, a hinge style code, a construction type, a toplite shape, or yes/no flags
' for paint, staining, cut slabs, welded PVC and multipoint hardware. Most scans swallow
' exceptions and return their default or whatever they had built so far.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports WeltaRia
Imports WeltaRia.CommonClassLibrary

' Use this class to override CS BillOfMaterials methods
Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region " Question Constants "

    ''' <summary>
    ''' Question name looked up inside the qgCOLORANDFINISH group by IsAnyWindowPainted.
    ''' </summary>
    Private Const qCOLORFINISHPaint As String = "Paint"
#End Region

    ''' <summary>
    ''' Returns "" when ow is Nothing or when no assembly or instruction matches. The name "Current"
    ''' is a sentinel that selects m_oCurrentAssembly instead of a search. The declared type is
    ''' Object, but the result is always a String.
    ''' </summary>
    Private Function getinstructionvaluebyname(ByVal ow As Window, ByVal assembly As String, ByVal oName As String) As Object
        Dim value As String = ""
        Dim foundAssembly As NonCS_BillOfMaterials.BOMAssembly
        Dim foundInstruction As NonCS_BillOfMaterials.BOMInstruction
        If ow IsNot Nothing Then
            foundAssembly = Nothing
            If assembly = "Current" Then
                foundAssembly = m_oCurrentAssembly
            Else
                ' There is no Exit For, so if two window assemblies share the name, the later one
                ' is used.
                For Each oAssembly As NonCS_BillOfMaterials.BOMAssembly In m_oCurrentWindowAssemblies
                    If oAssembly.Name = assembly Then
                        foundAssembly = oAssembly
                    End If
                Next
            End If
            foundInstruction = Nothing
            If foundAssembly IsNot Nothing Then
                ' Likewise, the last instruction with a matching name decides the value.
                For Each oInstruction As NonCS_BillOfMaterials.BOMInstruction In foundAssembly.Instructions
                    If oInstruction.Name = oName Then
                        value = oInstruction.Value.ToString()
                    End If
                Next
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Does a depth-first search in which each assembly's children are searched before its own name
    ''' is tested. For example, with Root holding a child Frame and assemblyName "Frame", the outer
    ''' call recurses into Root's children, the inner call matches Frame and returns its instruction
    ''' value, and the outer loop then exits with that value.
    ''' </summary>
    Private Function getinstructionvaluebyname_recursive(ByVal ow As Window, ByVal assembly As NonCS_BillOfMaterials.BOMAssemblyList, ByVal assemblyName As String, ByVal instructionName As String) As Object
        Dim value As String = ""
        If ow IsNot Nothing Then
            Dim foundAssembly As NonCS_BillOfMaterials.BOMAssembly = Nothing
            Dim foundInstruction As NonCS_BillOfMaterials.BOMInstruction
            If assemblyName = "Current" Then
                foundAssembly = m_oCurrentAssembly
            Else
                For Each oAssembly As NonCS_BillOfMaterials.BOMAssembly In assembly
                    If oAssembly.ChildAssemblies.Count > 0 Then
                        ' The recursive call passes the same names down, so "Current" is resolved
                        ' at the top level and never reaches a nested call.
                        value = CStr(getinstructionvaluebyname_recursive(ow, oAssembly.ChildAssemblies, assemblyName, instructionName))
                        ' An instruction whose value is "" cannot be told apart from no match, so
                        ' the search goes on to the next sibling.
                        If value <> "" Then
                            Exit For
                        End If
                    End If
                    If oAssembly.Name = assemblyName Then
                        foundAssembly = oAssembly
                    End If
                Next
            End If
            ' After an early Exit For, an assembly of this level matched before the exit can still
            ' overwrite the value returned from below when it holds the same instruction name.
            foundInstruction = Nothing
            If foundAssembly IsNot Nothing Then
                For Each oInstruction As NonCS_BillOfMaterials.BOMInstruction In foundAssembly.Instructions
                    If oInstruction.Name = instructionName Then
                        value = oInstruction.Value.ToString()
                    End If
                Next
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Only the first glass is read. "" is returned when there is no grille pattern, no glass or no
    ''' window.
    ''' </summary>
    Private Function GetGrillPatternAnswer(ByVal ow As Window, ByVal oq As String) As String
        Dim answer As String = ""
        If ow IsNot Nothing AndAlso ow.Grillepattern IsNot Nothing AndAlso ow.glass.Count > 0 Then
            Dim oGlass As Glass = ow.glass(0)
            answer = GetPatternValue(oGlass, oq)
        End If
        Return answer
    End Function

    ''' <summary>
    ''' Each window set overwrites the base word, so the last non-toplite set decides it, while
    ''' suffixes build up in set order. Sets [Double, Toplite] give "Double+TL", but [Toplite,
    ''' Double] give "Double" because the later set replaces "TL". Any window whose unit type answer
    ''' is set and not "Complete Unit" then replaces the whole string, and the last such window
    ''' wins.
    ''' </summary>
    Private Function GenerateASmallDescription(ByVal oc As VSACommon) As String
        Dim description As String = ""
        Try
            For Each oSet As Windowset In oc.WindowSets
                If oSet.BaseProductType <> ProductTypes.Toplite Then
                    ' Tests the text of the enum member name, so any product type whose name
                    ' contains "Double" or "Garden" counts as Double.
                    If oSet.BaseProductType.ToString().Contains("Double") Or oSet.BaseProductType.ToString().Contains("Garden") Then
                        description = "Double"
                    ElseIf oSet.BaseProductType.ToString().Contains("Triple") Then
                        description = "Triple"
                    ElseIf oSet.BaseProductType.ToString().Contains("Quad") Then
                        description = "Quad"
                    ElseIf oSet.BaseProductType.ToString().Contains("Sidelite") Then
                        description = "Sidelite"
                    ElseIf oSet.BaseProductType = ProductTypes.Thermos Then
                        description = "Thermos"
                    ElseIf oSet.BaseProductType = ProductTypes.Parts Then
                        description = "Parts"
                    Else
                        description = "Single"
                    End If
                End If
                ' Every configuration other than None and OneSidelite is written as "+2SL".
                If oSet.ProductConfiguration <> ProductConfigurations.None Then
                    If oSet.ProductConfiguration = ProductConfigurations.OneSidelite Then
                        description &= "+1SL"
                    Else
                        description &= "+2SL"
                    End If
                End If
                If oSet.BaseProductType = ProductTypes.Toplite Then
                    If description.Length > 0 Then
                        description &= "+TL"
                    Else
                        description = "TL"
                    End If
                End If
                For Each oWindow As Window In oSet.Windows
                    Dim oGroup As QuestionGroup
                    oGroup = oWindow.QuestionGroups(qgUNITTYPE)
                    If oGroup IsNot Nothing Then
                        ' The same constant names both the group and the question inside it.
                        Dim oQuestion As Question = oGroup.Questions(qgUNITTYPE)
                        If oQuestion.CurrentAnswerBackendName IsNot Nothing AndAlso oQuestion.CurrentAnswerBackendName <> "Complete Unit" Then
                            description = oQuestion.CurrentAnswerBackendName
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Return description
    End Function

    ''' <summary>
    ''' Unlike the description, this counts sidelites across all sets: each Sidelite set adds 1, and
    ''' the configuration adds 1 or 2. For example, a Single set with OneSidelite plus a Sidelite
    ''' set gives "Single + 2 Sidelites". A count of 3 or more still reads "2 Sidelites", and
    ''' sidelite-only sets leave unitType empty, giving " + 1 Sidelite".
    ''' </summary>
    Private Function GenerateNAVHingeStyleCode(ByVal oc As VSACommon) As String
        Dim unitType As String
        Dim hingeStyleCode As String = ""
        unitType = ""
        Dim sideliteCount As Integer = 0
        Try
            For Each oSet As Windowset In oc.WindowSets
                ' Toplite sets do not set unitType, but their configuration is still counted
                ' below.
                If oSet.BaseProductType <> ProductTypes.Toplite Then
                    If oSet.BaseProductType.ToString().Contains("Double") Or oSet.BaseProductType.ToString().Contains("Garden") Then
                        unitType = "Double"
                    ElseIf oSet.BaseProductType.ToString().Contains("Triple") Then
                        unitType = "Triple"
                    ElseIf oSet.BaseProductType.ToString().Contains("Quad") Then
                        unitType = "Quad"
                    ElseIf oSet.BaseProductType = ProductTypes.Sidelite Then
                        sideliteCount += 1
                    ElseIf oSet.BaseProductType = ProductTypes.Thermos Then
                        unitType = "Regular"
                    Else
                        unitType = "Single"
                    End If
                End If
                If oSet.ProductConfiguration <> ProductConfigurations.None Then
                    If oSet.ProductConfiguration = ProductConfigurations.OneSidelite Then
                        sideliteCount += 1
                    ElseIf oSet.ProductConfiguration = ProductConfigurations.TwoSidelites Then
                        sideliteCount += 2
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' A Thermos unit is reported as "Regular" with no sidelite suffix, whatever the count.
        ' After an exception the partial values are still formatted.
        If unitType = "Regular" Then
            hingeStyleCode = unitType
        ElseIf sideliteCount > 0 Then
            If sideliteCount = 1 Then
                hingeStyleCode = unitType & " + 1 Sidelite"
            Else
                hingeStyleCode = unitType & " + 2 Sidelites"
            End If
        Else
            hingeStyleCode = unitType
        End If
        Return hingeStyleCode
    End Function

    ''' <summary>
    ''' Returns True at the first window whose Paint answer is set and whose backend name is neither
    ''' "Unanswered" nor "No" (case-sensitive). Window sets that are Nothing are skipped, and an
    ''' exception returns False.
    ''' </summary>
    Public Function IsAnyWindowPainted(ByVal oc As VSACommon) As Boolean
        Try
            For Each oSet As Windowset In oc.WindowSets
                If oSet IsNot Nothing Then
                    For Each oWindow As Window In oSet.Windows
                        Dim oGroup As QuestionGroup
                        oGroup = oWindow.QuestionGroups(qgCOLORANDFINISH)
                        If oGroup IsNot Nothing Then
                            Dim oQuestion As Question = oGroup.Questions(qCOLORFINISHPaint)
                            If oQuestion IsNot Nothing AndAlso oQuestion.CurrentAnswer IsNot Nothing AndAlso (Not oQuestion.CurrentAnswerBackendName = "Unanswered" And Not oQuestion.CurrentAnswerBackendName = "No") Then
                                Return True
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Matches only the exact uppercase backend name "FACTORY STAINING". Any exception makes the
    ''' result False.
    ''' </summary>
    Public Function IsAnyWindowStained(ByVal oc As VSACommon) As Boolean
        Try
            For Each oSet As Windowset In oc.WindowSets
                If oSet IsNot Nothing Then
                    For Each oWindow As Window In oSet.Windows
                        If CSSharedFunctions.GetAnswerBackendName(oWindow, qgCOLORANDFINISH, "Staining mode") = "FACTORY STAINING" Then
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Either the door panel or the sidelite panel answer on any window is enough. Both compare
    ''' against the uppercase text "CUT SLAB".
    ''' </summary>
    Private Function IsAnyWindowWithCutSlab(ByVal oc As VSACommon) As Boolean
        Try
            For Each oSet As Windowset In oc.WindowSets
                If oSet IsNot Nothing Then
                    For Each oWindow As Window In oSet.Windows
                        If CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, "Custom Slab Made To Order") = "Cut Slab".ToUpper() Then
                            Return True
                        End If
                        If CSSharedFunctions.GetAnswerBackendName(oWindow, qgSIDELITEPANEL, qSIDELITECUSTOMSLABMADETOORDER) = "Cut Slab".ToUpper() Then
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads every part of the given assembly. A Painted instruction counts unless its
    ''' space-stripped code is one of the listed plain codes. A part whose Painted instruction
    ''' counts stops reading its own instructions, so its later PaintedOverride is not seen, but
    ''' later parts are still read.
    ''' </summary>
    Public Function HasPaintedParts(ByVal oW As Window, ByVal assembly As NonCS_BillOfMaterials.BOMAssembly) As Boolean
        Dim paintedOverride As String
        Dim hasPainted As Boolean = False
        paintedOverride = "NO"
        For Each oPart As NonCS_BillOfMaterials.BOMPart In assembly.Parts
            For Each oInstruction As NonCS_BillOfMaterials.BOMInstruction In oPart.Instructions
                If oInstruction.Name.ToUpper() = "PaintedOverride".ToUpper() Then
                    ' Each PaintedOverride seen overwrites the earlier ones, so the last one read
                    ' across all parts decides the override below.
                    paintedOverride = oInstruction.Value
                End If
                If oInstruction.Name = "Painted" Then
                    ' Stripping spaces lets "EXT: PR / INT: PR" match "EXT:PR/INT:PR".
                    Dim paintCode As String = oInstruction.Value.Replace(" ", "")
                    If paintCode = "W141" Or paintCode = "PR" Or paintCode = "No" Or paintCode = "W137" Or paintCode = "EXT:W141/INT:W141" Or paintCode = "EXT:PR/INT:PR" Then
                        ' Continue For moves on to this part's next instruction, so a
                        ' PaintedOverride listed after Painted on the same part is still read.
                        ' The outer loop still goes on to the later parts.
                        Continue For
                    End If
                    ' For this answer only, slider sashes, matched by name prefix, with one of
                    ' three exterior codes over a W141 interior are not counted as painted. This
                    ' lookup runs again for every Painted instruction.
                    If GetInstructionValue(oW, 11, 230) = "Belle-Vue Prestige" Then
                        If oPart.Name.StartsWith("Slider Sash - Left") OrElse oPart.Name.StartsWith("Slider Sash - Right") Then
                            If paintCode = "EXT:A19/INT:W141" Then
                                Continue For
                            End If
                            If paintCode = "EXT:A23/INT:W141" Then
                                Continue For
                            End If
                            If paintCode = "EXT:A33/INT:W141" Then
                                Continue For
                            End If
                        End If
                    End If
                    hasPainted = True
                    ' Leaves only this part's instruction loop, and the outer loop goes on to the
                    ' next part.
                    Exit For
                End If
            Next
        Next
        ' Any override other than "NO", in any case, forces True even when no Painted instruction
        ' was found.
        If paintedOverride.ToUpper() <> "NO" Then
            hasPainted = True
        End If
        Return hasPainted
    End Function

    ''' <summary>
    ''' Only the first non-toplite window in the parent configuration is read.
    ''' "Continuous-Structural" maps to "Structural", and any other answer maps to "Modular". With
    ''' no such window, or an exception before the assignment such as a missing group, the default
    ''' "Structural" is returned.
    ''' </summary>
    Public Function GetBaseProductConstruction(ByVal ow As Window) As String
        Dim construction As String = "Structural"
        Try
            For Each oWindow As Window In ow.ParentCommon.Windows
                If oWindow.ProductType <> ProductTypes.Toplite Then
                    construction = oWindow.QuestionGroups(qgUNITTYPE).Questions("Mulling Construction Method").CurrentAnswerBackendName
                    If construction = "Continuous-Structural" Then
                        construction = "Structural"
                        Exit For
                    End If
                    construction = "Modular"
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return construction
    End Function

    ''' <summary>
    ''' Reads m_oCurrentPart, not partID. The result is True when any instruction is named
    ''' PaintedOverride, case-insensitively, whatever its value, unlike HasPaintedParts, which
    ''' checks the value.
    ''' </summary>
    Public Function HasPaintedOverride(ByVal partID As Integer) As Boolean
        Dim hasOverride As Boolean = False
        If m_oCurrentPart IsNot Nothing Then
            For Each oInstruction As NonCS_BillOfMaterials.BOMInstruction In m_oCurrentPart.Instructions
                If oInstruction.Name.ToUpper() = "PaintedOverride".ToUpper() Then
                    Return True
                End If
            Next
        End If
        Return hasOverride
    End Function

    ''' <summary>
    ''' Toplite windows are checked on "Transom Frame Material" and sidelite windows on "Sidelite
    ''' Frame Material", both in the "Frame" group. Any other product type is ignored.
    ''' </summary>
    Public Function HasWeldedPVCUnit(ByVal oc As VSACommon) As Boolean
        Try
            For Each oSet As Windowset In oc.WindowSets
                For Each oWindow As Window In oSet.Windows
                    If oWindow.ProductType = ProductTypes.Toplite Then
                        ' As in the sidelite branch, a missing question or answer is skipped.
                        ' Any exception ends the whole scan with False, even if a later window
                        ' would match.
                        If oWindow.QuestionGroups("Frame").Questions("Transom Frame Material") IsNot Nothing AndAlso oWindow.QuestionGroups("Frame").Questions("Transom Frame Material").CurrentAnswer IsNot Nothing AndAlso oWindow.QuestionGroups("Frame").Questions("Transom Frame Material").CurrentAnswerBackendName = "Welded PVC" Then
                            Return True
                        End If
                    ElseIf oWindow.ProductType = ProductTypes.Sidelite AndAlso oWindow.QuestionGroups("Frame").Questions("Sidelite Frame Material") IsNot Nothing AndAlso oWindow.QuestionGroups("Frame").Questions("Sidelite Frame Material").CurrentAnswer IsNot Nothing AndAlso oWindow.QuestionGroups("Frame").Questions("Sidelite Frame Material").CurrentAnswerBackendName = "Welded PVC" Then
                        ' A sidelite window counts only when its material answer is set and its
                        ' backend name is exactly "Welded PVC".
                        Return True
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Walks oc.Windows directly rather than the window sets. Both sides are uppercased, so the
    ''' three hardware names match in any case. There is no Try here, so exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function HasMultipointHandle(ByVal oc As VSACommon) As Boolean
        Dim hasMultipoint As Boolean = False
        For Each oWindow As Window In oc.Windows
            Dim hardwareType As String
            hardwareType = CSSharedFunctions.GetAnswerBackendName(oWindow, qgHARDWARE, "Hardware Type")
            Select Case hardwareType.ToUpper()
                Case "Multipoint Lock Installed".ToUpper(), "Multipoint Lock Installed (Active Only)".ToUpper(), "MP Active / Dummy Handleset Semi-Active".ToUpper()
                    hasMultipoint = True
                    Exit For
            End Select
        Next
        Return hasMultipoint
    End Function

    ''' <summary>
    ''' Checks ProductType (not BaseProductType) and returns the Shape enum name of the first
    ''' toplite set. It returns "" when there is none or an exception occurs.
    ''' </summary>
    Public Function GetTopliteShape(ByVal oc As VSACommon) As String
        Dim shape As String = ""
        Try
            For Each oSet As Windowset In oc.WindowSets
                If oSet.ProductType = ProductTypes.Toplite Then
                    Return oSet.Shape.ToString()
                End If
            Next
        Catch ex As Exception
        End Try
        Return shape
    End Function

End Class
