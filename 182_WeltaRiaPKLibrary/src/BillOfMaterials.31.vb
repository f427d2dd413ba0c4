' Supplies bill-of-materials helpers for window assemblies: counting slider grille bars, choosing
' a Toplite labour code, matching a window's frame width and height against call-string codes,
' computing SDL glueing labour, and reworking insulated-glass ("IG Unit") assemblies between stock
' modes. Width checks run from isCallFrameWidth into checkFrameWidthDirect or
' checkFrameWidthInterval, which validate the codes and turn them into widths through
' getFrameWidthFromCallWidthCode, where 199 means no width was found. The IG routines read
' instructions through getAssemblyInstructionValue and key on the "Hinge - Glass Stock Mode" value
' "PTO", on part IDs containing "_PTOAAA", and on InnerGrilleIncluded. They change assemblies in
' place by renaming or removing parts, trimming routing workstations and removing Grills
' sub-assemblies.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.DTO.Models
Imports ZALDETIA.Framework.Extensions
Imports System.Data.SqlClient
Imports ZALDETIA.Framework
Imports WeltaRia.PKLibrary.CSBOMLookupRoutineExtensions
Imports WeltaRia.PKLibrary.CSBOMValueExtensions
Imports ZALDETIA.Framework.Configuration
Imports System.Data.Common

Partial Public Class BillOfMaterials : Inherits GeneratedScript_BillOfMaterials

    '10/11/2018
    ''' <summary>
    ''' Get the sum of the numbers of bars involved in both the horizontal and vertical slider grills.
    ''' </summary>
    ''' <param name="oW">The ParadigmPlus.Window for which we'll process the slider grill horizontal and vertical counts.</param>
    Private Function GetNbGrilleBarsCurrentAssembly(oW As Window, assemblyID As Integer) As Integer

        Dim nbGrilleBars As Integer = 0S

        ' The sum comes from m_oCurrentAssembly's instructions, not from the arguments. If any
        ' count fails Integer.Parse, the catch ends the loop and returns the total reached so far.
        Try
            Dim sgBox As NonCS_BillOfMaterials.BOMInstruction
            For Each sgBox In m_oCurrentAssembly.Instructions
                Select Case sgBox.Name
                    Case "Slider Grill Horizontal Count", "Slider Grill Vertical Count"
                        nbGrilleBars += Integer.Parse(sgBox.Value)

                    Case Else
                End Select
            Next

        Catch ex As Exception
        End Try

        Return nbGrilleBars

    End Function


    ''' <summary>
    ''' The labour code is "TLI" if any collected Toplite answer contains INSTALLED and "TLK" if one
    ''' contains KNOCKED. INSTALLED wins when both appear, so "Knocked,Installed" gives "TLI". When
    ''' a Toplite is present but neither word appears, the code defaults to "TLI". Otherwise it
    ''' stays blank.
    ''' </summary>
    Private Function GetTopliteSliderAttachmentCode(ow As Window) As String

        ' Per business rules for Toplite code 
        ' DOUBLE - Limited Non Lite Kit - Quote - Installed              TLI
        ' DOUBLE - Limited Non Lite Kit - Quote -                        TLI
        ' DOUBLE - Limited No Lite Kit - Quote - Knocked                 TLK
        '
        '   If anything "Installed", then labor code is null (blank)
        '   Else the labor code is "K"

        Dim laborCode As String = ""

        Dim strToplite As String = ""
        Dim toplites As Boolean = False

        ' Only windows one mull level deep are read. Each distinct backend name is appended with a
        ' comma separator. The duplicate test is a substring Contains, so a name already inside
        ' the joined string is skipped.
        If ow IsNot Nothing AndAlso ow.TopMulls.Count > 0 Then
            ' Single nesting of mulls only
            For Each oM As Mull In ow.TopMulls

                For Each Window As Window In oM.TopWindows
                    Dim toplite As String = ""
                    If Window IsNot Nothing Then
                        toplite = CSSharedFunctions.GetAnswerBackendName(Window, qgUNITTYPE, "Toplite Installation")
                    End If

                    If toplite <> "" Then
                        If Not strToplite.Contains(toplite) Then
                            If strToplite.Length > 0 Then
                                strToplite &= ","
                            End If
                            strToplite &= toplite
                        End If
                    End If
                Next
            Next
        End If

        If CSSharedFunctions.IsToplitePresent(ow) Then
            toplites = True
        End If

        If strToplite.ToUpper.Contains("INSTALLED") Then
            laborCode = "TLI"
        ElseIf strToplite.ToUpper.Contains("KNOCKED") Then
            laborCode = "TLK"
        End If

        ' This default keeps a window that reports a Toplite from returning a blank code when its
        ' answers carry neither keyword.
        If toplites And laborCode <> "TLI" And laborCode <> "TLK" Then
            laborCode = "TLI"
        End If

        Return laborCode


    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive against the array, so "11" or " 4" are rejected. "0" is
    ''' valid here, but the frame-width routines treat it as zero width.
    ''' </summary>
    Public Function callWidthCodeIsValid(ByVal callWidthCode As String) As Boolean
        Dim validCallWidthCodes As String() = New String() {"0", "4", "5", "6", "7", "8", "9", "10", "12"}
        Return Array.IndexOf(validCallWidthCodes, callWidthCode) > -1

    End Function

    ''' <summary>
    ''' The height codes are foot.inch strings: "6.8" is the form used for 6'8". These exact strings
    ''' are the ones getFrameHeightFromCallHeightCode maps to answer prefixes.
    ''' </summary>
    Public Function callHeightCodeIsValid(ByVal callHeightCode As String) As Boolean
        Dim validCallHeightCodes As String() = New String() {"6", "6.8", "6.10", "8"}
        Return Array.IndexOf(validCallHeightCodes, callHeightCode) > -1

    End Function

    Public Function getFrameWidthFromCallWidthCode(ByVal callWidthCode As String, oW As ParadigmPlus.Window) As Single

        ' 199 marks "no matching Call Width answer". The interval check tests for this value to
        ' reject the code.
        Dim fw As Single = 199

        If callWidthCode = "0" Then
            fw = 0
        Else

            ' Appending a foot mark makes "6" match display names beginning "6'", not "6.5" or
            ' "60". The first visible matching answer wins.
            Dim scanString As String = callWidthCode & "'"

            For Each work As Answer In oW.Dimensions("Call Width").Answers
                If work.Visible AndAlso work.DisplayName.StartsWith(scanString) Then
                    fw = work.FloatValue
                    Exit For
                End If
            Next

            ' there is a secondary consideration...
            ' add for caul (Only for Right and Left Center Panel)
            Dim bAddedCaul As Boolean = False
            ' Any failure while reading the operating-panel answer is swallowed, which leaves the
            ' caul allowance off.
            Try
                If oW.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                    If oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)") IsNot Nothing Then
                        If oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer IsNot Nothing Then
                            Dim externalValue = oW.QuestionGroups(qgUNITTYPE).Questions("Operating Panel (Exterior View)").CurrentAnswer.BackendName

                            If externalValue = "Center Panel Operating Left" OrElse externalValue = "Center Panel Operating Right" Then
                                bAddedCaul = True
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

            ' The caul is added only to a width that was actually found. For example, a found
            ' width of 71.5 in series 4 becomes 71.5 + 1.4375 = 72.9375, while series 2 adds
            ' 4.1875. Other series get no allowance.
            If bAddedCaul AndAlso fw <> 199 Then
                Select Case oW.SeriesID
                    Case 4, 5, 21, 22
                        fw = fw + 1 + 7 / 16
                    Case 2, 6, 19, 23, 24
                        fw = fw + 4 + 3 / 16
                    Case Else
                End Select
            End If
        End If

        Return fw

    End Function


    ''' <summary>
    ''' Both codes must parse as integers and the minimum must be strictly smaller. So "4","4" and
    ''' "8","6" give False. Because And does not short-circuit, both parses always run.
    ''' </summary>
    Public Function minMaxCodesAreLogical(ByVal minCallWidthCode As String, ByVal maxCallWidthCode As String) As Boolean

        Dim minCode As Integer
        Dim maxCode As Integer

        Dim minMaxAreLogical As Boolean = False

        ' First check that these codes, when parsed into integers, are such that minCode is less than maxCode.
        If Integer.TryParse(minCallWidthCode, minCode) And Integer.TryParse(maxCallWidthCode, maxCode) Then

            If minCode < maxCode Then minMaxAreLogical = True
        End If

        Return minMaxAreLogical

    End Function


    ''' <summary>
    ''' This is a helper function for the following function.  
    ''' 
    ''' It takes a format defined by a call width code and check the call string frame width for a direct comparison.
    ''' 
    ''' </summary>
    Public Function checkFrameWidthDirect(ByVal callWidthCode As String, oW As ParadigmPlus.Window) As Boolean

        ' Code "0" is excluded, so a single call code always means a non-zero width. The
        ' comparison is exact Single equality with the Frame Width dimension, including any caul
        ' allowance.
        Dim frameWidthChecked As Boolean = False


        Dim callCode As Single
        If callWidthCodeIsValid(callWidthCode) And callWidthCode <> "0" Then
            callCode = getFrameWidthFromCallWidthCode(callWidthCode, oW)

            If oW.Dimensions("Frame Width").Value = callCode Then frameWidthChecked = True
        End If

        Return frameWidthChecked

    End Function

    ''' <summary>
    ''' This is a helper function for the following function.  When we're checking an interval,
    ''' we need to make note that the interval defined in the call string codes is defined according to the following type of logic:
    ''' min (not inclusive) < x <= max (inclusive) OPEN-CLOSED INTERVAL
    ''' 
    ''' </summary>
    Public Function checkFrameWidthInterval(ByVal minCallWidthCode As String, ByVal maxCallWidthCode As String, oW As ParadigmPlus.Window) As Boolean

        ' For "6-8", a width passes when the 6' answer width < width <= the 8' answer width. The
        ' TL500 aluminum sunroom with a minimum code of "8" instead includes the lower bound.
        Dim frameWidthChecked As Boolean = False

        If callWidthCodeIsValid(minCallWidthCode) And callWidthCodeIsValid(maxCallWidthCode) And minMaxCodesAreLogical(minCallWidthCode, maxCallWidthCode) Then
            Dim minWidth As Single = getFrameWidthFromCallWidthCode(minCallWidthCode, oW)
            Dim maxWidth As Single = getFrameWidthFromCallWidthCode(maxCallWidthCode, oW)

            ' A 199 from either lookup means the code had no visible answer, so the interval is
            ' rejected rather than compared against the placeholder.
            If Not (minWidth = 199 Or maxWidth = 199) Then
                Dim width As Single = oW.Dimensions("Frame Width").Value
                If oW.ProductType = PKServer.Family.TL500AluminumSunroom And minCallWidthCode = "8" Then
                    If width >= minWidth And
                        (width <= maxWidth) Then
                        frameWidthChecked = True
                    End If
                Else
                    If width > minWidth And
                        (width <= maxWidth) Then
                        frameWidthChecked = True
                    End If
                End If

            End If
        End If

        Return frameWidthChecked

    End Function


    Public Function isCallFrameWidth(ByVal parameterString As String, oW As ParadigmPlus.Window) As Boolean

        Dim frameWidthChecked As Boolean = False

        ' "6" is checked directly and "6-8" as an interval. Three or more parts leave the result
        ' False.
        Dim callWidthCodes() As String = Split(parameterString, "-") 'maximum two elements

        If callWidthCodes.Length = 1 Then
            frameWidthChecked = checkFrameWidthDirect(callWidthCodes(0), oW)
        ElseIf callWidthCodes.Length = 2 Then
            frameWidthChecked = checkFrameWidthInterval(callWidthCodes(0), callWidthCodes(1), oW)
        End If

        Return frameWidthChecked

    End Function

    ''' <summary>
    ''' The trailing space in "6' " keeps a plain six-foot match from also catching "6'8" or "6'10"
    ''' names. The quotes in the others are the inch mark.
    ''' </summary>
    Public Function getFrameHeightFromCallHeightCode(ByVal callHeightCode As String, oW As ParadigmPlus.Window) As Single

        Dim scanString As String = ""

        Select Case callHeightCode
            Case "6"
                scanString = "6' "

            Case "6.8"
                scanString = "6'8"""

            Case "6.10"
                scanString = "6'10"""

            Case "8"
                scanString = "8'"
        End Select

        Dim fh As Single = 199

        ' There is no Exit For here, so when several visible answers match, the last one in the
        ' list sets fh. 199 remains when none match.
        For Each work As Answer In oW.Dimensions("Call Height").Answers
            If work.Visible AndAlso work.DisplayName.StartsWith(scanString) Then
                fh = work.FloatValue
            End If
        Next

        Return fh

    End Function

    Public Function isCallFrameHeight(ByVal callHeightCode As String, oW As ParadigmPlus.Window) As Boolean

        Dim frameHeightChecked As Boolean = False

        ' Only the four listed codes reach the lookup. The found height must equal the Frame
        ' Height dimension exactly.
        If callHeightCodeIsValid(callHeightCode) Then
            Dim callCode As Single
            callCode = getFrameHeightFromCallHeightCode(callHeightCode, oW)

            If oW.Dimensions("Frame Height").Value = callCode Then frameHeightChecked = True
        End If

        Return frameHeightChecked

    End Function

    ''' <summary>
    ''' Labour is the pane count times 240, returned as text. Panes are Number Wide × Number High
    ''' from the first glass. When GPI is 5, one row of (wide − 1) is subtracted: 3 wide by 2 high
    ''' gives 6 − 2 = 4, so "960", versus "1440" otherwise. With no reference window, grille pattern
    ''' or glass, the result is "0".
    ''' </summary>
    Private Function GetLabourForSDLGlueing(Params As NonCS_BillOfMaterials.CustomBOMValueParam) As String
        Dim GlassQty As Integer = 0

        If Params.Attributes.ReferenceWindow IsNot Nothing Then
            If Params.Attributes.ReferenceWindow.Grillepattern IsNot Nothing Then
                Dim gw As Integer
                Dim gh As Integer

                If (Params.Attributes.ReferenceWindow.glass.Count > 0) Then

                    Dim cg As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    gw = CInt(GetPatternValue(cg, "Number Wide"))
                    gh = CInt(GetPatternValue(cg, "Number High"))
                    GlassQty = gw * gh

                    If Params.Attributes.ReferenceWindow.Grillepattern.GPI = 5 Then
                        GlassQty = GlassQty - (gw - 1)
                    End If
                End If

            End If
        End If
        Return String.Format("{0}", GlassQty * 240)
    End Function


    ''' <summary>
    ''' Returns the first instruction whose name matches exactly, or "" when none does. Callers
    ''' upper-case the result, so a missing instruction never equals "PTO" or "STANDARD".
    ''' </summary>
    Private Function getAssemblyInstructionValue(ByRef oAssembly As MultilevelBom, ByRef InstructionName As String) As String

        ' Find assembly instruction
        Dim Instruction As MultilevelBomInstruction
        For Each Instruction In oAssembly.Instructions
            If Instruction.Name = InstructionName Then
                Return Instruction.Value
            End If
        Next
        Return ""

    End Function

    Private Function InnerGrilleIncluded(ByVal window As AWindow) As Boolean

        ' GAI 0 means no inner grille and any other unlisted GAI means one. For 6 and 7, a grille
        ' counts only when the "Spacer Bar Included" question is answered Yes, compared
        ' case-insensitively. Otherwise the loop finishes and the function falls through to False.
        Select Case window.Grilleapp.GAI
            Case 0
                Return False
            Case 6, 7
                For Each q As ParadigmPlus.Question In window.Grilleapp.Questions
                    If q.BackendName.ToUpper = "SPACER BAR INCLUDED" AndAlso
                        q.CurrentAnswer.BackendName.ToUpper = "YES" Then
                        Return True
                    End If
                Next
            Case Else
                Return True
        End Select

        Return False
    End Function

    Private Function AnyBOMContainsStandardPTOThermoWithGrill(ByRef common As MIREVELCommon) As Boolean

        '  Per Business Rule "When a glass unit is specified as reversed, the special logic in labor 
        ' codes and Bill of Material will now be processed if the glass unit is specified as STD and
        ' any one window in the unit has a grill"
        ' So we return True if any window contains a standard Piece to order thermo (non stock is ok here)
        ' and there are grills in the window.  
        For Each ws As AWindowset In common.WindowSets
            ' Each window's assemblies are rebuilt with CreateMLBList, and the search stops at the
            ' first IG unit meeting every condition. The condition chain matches
            ' AssemblyIsStandardThermoWithGrillButNotPTO except that here the stock mode must
            ' equal "PTO".
            For Each win As AWindow In ws.Windows
                Dim MLBList As MultilevelBomList = CreateMLBList(win)
                For Each bom As MultilevelBom In MLBList
                    If bom.Name.Contains("IG Unit") Then
                        Dim hingeThermoGlassStockMode As String = getAssemblyInstructionValue(bom, "Hinge - Glass Stock Mode").ToUpper
                        If hingeThermoGlassStockMode = "PTO" Then
                            Dim supplier As String = getAssemblyInstructionValue(bom, "Supplier").ToUpper
                            If supplier = "STANDARD" Then
                                Dim glassGlazingMethod As String = getAssemblyInstructionValue(bom, "Glass Glazing Method").ToUpper
                                ' Vent and blind glazing methods are excluded from the rule.
                                If Not glassGlazingMethod.Contains("VENT") And Not glassGlazingMethod.Contains("BLIND") Then
                                    If InnerGrilleIncluded(win) Then
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Next
        Return False

    End Function

    Private Sub CleanUpNonPTOAssemblies(ByRef common As MIREVELCommon)
        ' This procedure takes care of Special Logic Rule 50

        For Each ws As AWindowset In common.WindowSets
            For Each win As AWindow In ws.Windows
                Dim MLBList As MultilevelBomList = CreateMLBList(win)
                For Each bom As MultilevelBom In MLBList
                    ' For a PTO unit, the marker parts are kept and renamed. For any other stock
                    ' mode, one marker part is dropped.
                    If bom.Name.Contains("IG Unit") Then
                        Dim hingeThermoGlassStockMode As String = getAssemblyInstructionValue(bom, "Hinge - Glass Stock Mode").ToUpper
                        If hingeThermoGlassStockMode = "PTO" Then
                            For Each part As MultiLevelBomPart In bom.Parts
                                ' The last seven characters are cut, which is the length of
                                ' "_PTOAAA". So "ABC_PTOAAA" becomes "ABC", and the renamed part
                                ' no longer carries the marker when this runs again.
                                If part.ID.Contains("_PTOAAA") Then
                                    'This is to prevent the further ruining of the bill of material
                                    part.ID = part.ID.Substring(0, part.ID.Length - 7)
                                End If
                            Next
                        Else
                            RemoveSuperfluousPTOPart(bom)
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' The unit qualifies when it is a STANDARD-supplier IG unit, not vent or blind glazed, whose
    ''' window has an inner grille, and whose stock mode is anything but "PTO", including a missing
    ''' instruction.
    ''' </summary>
    Private Function AssemblyIsStandardThermoWithGrillButNotPTO(ByVal oAssembly As multilevelBom, ByRef oWindow As AWindow) As Boolean
        If oAssembly.Name.Contains("IG Unit") Then
            Dim hingeThermoGlassStockMode As String = getAssemblyInstructionValue(oAssembly, "Hinge - Glass Stock Mode").ToUpper
            If hingeThermoGlassStockMode <> "PTO" Then
                Dim supplier As String = getAssemblyInstructionValue(oAssembly, "Supplier").ToUpper
                If supplier = "STANDARD" Then
                    Dim glassGlazingMethod As String = getAssemblyInstructionValue(oAssembly, "Glass Glazing Method").ToUpper
                    If Not glassGlazingMethod.Contains("VENT") And Not glassGlazingMethod.Contains("BLIND") Then
                        If InnerGrilleIncluded(oWindow) Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' At most one child is removed per call: the first whose name contains str. When a match
    ''' exists, Exit For leaves i equal to target.
    ''' </summary>
    Private Sub RemoveAssemblyLikeNameFromMultilevelBom(ByRef oMBL As multilevelBom, ByRef str As String)
        Dim target As Integer = -1
        Dim i As Integer
        For i = 0 To oMBL.Count - 1
            Dim work As multilevelBom = oMBL.Item(i)
            If work.Name.Contains(str) Then
                target = i
                Exit For
            End If
        Next
        If target >= 0 Then oMBL.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Children are handled first, depth-first, and then one matching child is removed at this
    ''' level.
    ''' </summary>
    Private Sub RecursivelyRemoveAssemblyLikeNameFromMultiLevelBom(ByRef oMBL As multilevelBom, ByRef str As String)
        If (oMBL.Count > 0) Then
            For Each work As MultilevelBom In oMBL
                RecursivelyRemoveAssemblyLikeNameFromMultiLevelBom(work, str)
            Next
            RemoveAssemblyLikeNameFromMultilevelBom(oMBL, str)
        End If
    End Sub

    ''' <summary>
    ''' Top-level assemblies are never removed themselves. The extra direct call after the recursive
    ''' one lets each top-level assembly lose up to two matching direct children.
    ''' </summary>
    Private Sub RemoveAssemblyLikeNameFromWindow(ByRef ow As Window, ByRef str As String)
        If Not IsNothing(ow) Then
            For Each work As multilevelBom In ow.MultiLevelBOM
                RecursivelyRemoveAssemblyLikeNameFromMultiLevelBom(work, str)
                RemoveAssemblyLikeNameFromMultilevelBom(work, str)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only the last part whose ID contains "_PTOAAA" is removed. Any earlier marker parts stay.
    ''' </summary>
    Private Sub RemoveSuperfluousPTOPart(ByRef oAssembly As MultilevelBom)
        Dim removalCandidate As MultiLevelBomPart = Nothing
        For Each part As MultiLevelBomPart In oAssembly.Parts
            If part.ID.Contains("_PTOAAA") Then
                removalCandidate = part
            End If
        Next
        If Not removalCandidate Is Nothing Then
            oAssembly.Parts.Remove(removalCandidate)
        End If
    End Sub

    Private Sub ReplaceStandardMTOThermosWithPTO(ByRef ow As Window)
        Dim i As Integer
        Dim j As Integer
        Dim MLBList As MultilevelBomList = CreateMLBList(ow)
        Dim PTOInstructionChanged As Boolean = False

        ' Qualification is tested on each assembly before it is changed. A converted unit then
        ' carries "PTO", so the other paths here and in CleanUpNonPTOAssemblies treat it as
        ' already PTO.
        For Each oBOM As MultilevelBom In MLBList
            If AssemblyIsStandardThermoWithGrillButNotPTO(oBOM, ow) Then
                Dim oBOMInstruction As MultilevelBomInstruction
                For Each oBOMInstruction In oBOM.Instructions
                    If oBOMInstruction.Name = "Hinge - Glass Stock Mode" _
                            AndAlso
                            (oBOMInstruction.Value <> "PTO") Then
                        Dim bStandardNonStockRoutingFound As Boolean = False
                        ' Routing is walked from the end so that RemoveAt does not shift entries
                        ' that have not been visited yet. Every "Non Stock Thermos" workstation is
                        ' dropped before the stock mode is set to "PTO".
                        For i = oBOM.Routing.Count - 1 To 0 Step -1
                            Dim workstation As CommonLibrary.Scheduling.Workstation = oBOM.Routing.Item(i)
                            If workstation.Name = "Non Stock Thermos" Then
                                oBOM.Routing.RemoveAt(i)
                            End If
                        Next
                        oBOMInstruction.Value = "PTO"
                    End If
                Next
                ' Parts without the marker are removed and marker parts are renamed "Thermo_PTO".
                ' j advances only on a kept part, because RemoveAt shifts the next part into index
                ' j. A unit with no marker part ends with no parts.
                j = 0
                While oBOM.Parts.Count > j
                    If oBOM.Parts.Item(j).ID.Contains("_PTOAAA") Then
                        oBOM.Parts.Item(j).ID = "Thermo_PTO"
                        j += 1
                    Else
                        oBOM.Parts.RemoveAt(j)
                    End If
                End While
                ' The grille becomes part of the ordered thermo, so Grills sub-assemblies are
                ' removed from the whole window, not just from this unit.
                RemoveAssemblyLikeNameFromWindow(ow, "Grills")
            Else
                ' Units that do not qualify get the same handling as in CleanUpNonPTOAssemblies.
                If oBOM.Name.Contains("IG Unit") Then
                    Dim hingeThermoGlassStockMode As String = getAssemblyInstructionValue(oBOM, "Hinge - Glass Stock Mode").ToUpper
                    If hingeThermoGlassStockMode = "PTO" Then
                        For Each part As MultiLevelBomPart In oBOM.Parts
                            If part.ID.Contains("_PTOAAA") Then
                                'This is to prevent the further ruining of the bill of material
                                part.ID = part.ID.Substring(0, part.ID.Length - 7)
                            End If
                        Next
                    Else
                        RemoveSuperfluousPTOPart(oBOM)
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub RemovePickingAssemblyWhenSTDIGisNotMTO(ByRef ow As Window)
        Dim MLBList As MultilevelBomList = CreateMLBList(ow)
        Dim MTOInstructionFound As Boolean = False
        Dim PickingList As New List(Of MultilevelBom)

        ' MTOInstructionFound becomes True once any IG unit has a stock mode other than "MTO" and
        ' stays True for the rest of the list; workstations 63 and 147 are removed from each IG
        ' unit whose own stock mode was not found to be other than "MTO".
        For Each oBOM As MultilevelBom In MLBList
            If oBOM.Name.Contains("IG Unit") Then
                ' A unit with no stock-mode instruction keeps unitNotMTO False, so it is handled
                ' like an MTO unit and its routing is trimmed.
                Dim unitNotMTO As Boolean = False
                For Each itm As MultilevelBomInstruction In oBOM.Instructions
                    If itm.Name = "Hinge - Glass Stock Mode" Then
                        If itm.Value.ToUpper = "MTO" Then
                            Exit For
                        Else
                            MTOInstructionFound = True
                            unitNotMTO = True
                            Exit For
                        End If
                    End If
                Next
                If Not unitNotMTO Then
                    ' Iterating backwards lets RemoveAt drop every workstation 63 or 147 without
                    ' skipping the entry that moves into the freed index.
                    For i As Integer = oBOM.Routing.Count - 1 To 0 Step -1
                        Dim ws As Scheduling.Workstation = CType(oBOM.Routing.Item(i), Scheduling.Workstation)
                        If ws.ID = 63 Then
                            oBOM.Routing.RemoveAt(i)
                        ElseIf ws.ID = 147 Then
                            oBOM.Routing.RemoveAt(i)
                        End If
                    Next
                End If
            ElseIf oBOM.Name.Contains("Picking IG") Then
                PickingList.Add(oBOM)
            End If
        Next

        ' Picking IG assemblies are gathered during the loop and cleared only afterwards. This way
        ' one non-MTO IG unit empties their routing whether it appears before or after them in the
        ' list.
        If MTOInstructionFound Then
            For Each BOM As MultilevelBom In PickingList
                BOM.Routing.Clear()
            Next
        End If
    End Sub


End Class
