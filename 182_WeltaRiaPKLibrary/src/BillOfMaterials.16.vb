' Holds helper routines for bill-of-materials scripting on window and door orders. They read
' question answers, flatten multilevel BOM trees, load part-lookup rules from the Attributes
' table, adjust production-line and routing instructions, and evaluate panel-position conditions
' and grille-pattern values. GetRules caches its result in PropertyBag, so the database is read
' only on the first call for each PropertyBag. The routing routines locate assemblies through
' FindBOMAssembly and then rewrite their instructions or workstation lists in place. The
' PositionalOperation overloads turn a condition's window context into a WindowList;
' BreakoutPanels, GetCompareType and GetPanelPosition then decode the function name against that
' list.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports ZALDETIA.Services
Imports System.Collections.Generic
Imports WeltaRia
Imports ParadigmAppConfiguration = PK3.Services.Configuration.ParadigmPlusAppConfig
Imports ZALDETIA.Configuration
Imports System.Windows.Forms
Imports ZALDETIA.DataAccess
Imports System.Data
Imports System.Data.SqlClient
Imports WeltaRia.PKLibrary.BillOfMaterials
Imports ZALDETIA.Diagnostics
Imports ZALDETIA.Services.Word
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.Scheduling
Imports System.Text.RegularExpressions

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

#Region "Question Groups"
#End Region

#Region "Questions"
    ''' <summary>
    ''' Question keys looked up by IsSillExtended in the window's "Frame" question group, together
    ''' with qFRAME__BASE_JAMB_DEPTH.
    ''' </summary>
    Private Const qFRAME__SILL_TYPE As String = "Sill Type"
    Private Const qFRAME__SILL_DEPTH As String = "Sill Depth"
#End Region

    ''' <summary>
    ''' Returns -1 when the group or question is absent, the question type is not one of the four
    ''' handled, a FreeForm or YesNo question has no current answer, or a FreeNumeric string does
    ''' not parse. Each question type keeps its value in a different place, so the Select picks the
    ''' matching accessor.
    ''' </summary>
    Private Function GetQuestionFloatValue(ByVal window As AWindow, ByVal group As String, ByVal question As String) As Single
        Dim returnValue As Single = -1
        Dim questionGroup As QuestionGroup = window.QuestionGroups(group)
        If Not questionGroup Is Nothing Then
            Dim oQ As Question = questionGroup.Questions(question)
            If oQ IsNot Nothing Then
                Select Case oQ.QuestionType
                    Case QuestionTypes.DropDown
                        returnValue = oQ.CurrentFloatValue
                    Case QuestionTypes.FreeForm, QuestionTypes.YesNo
                        If oQ.CurrentAnswer Is Nothing = False Then
                            returnValue = oQ.CurrentAnswer.FloatValue
                        End If
                    Case QuestionTypes.FreeNumeric
                        Dim value As Single
                        ' Single.TryParse uses the current culture, so "2.5" parses on a culture
                        ' that uses a period as its decimal mark; a failed parse leaves -1.
                        If Single.TryParse(oQ.CurrentStringValue, value) Then
                            returnValue = value
                        End If
                End Select
            End If
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Flattens the BOM tree of a window; it passes Nothing for the common so the three-argument
    ''' overload takes the window branch.
    ''' </summary>
    Private Shared Function CreateMLBList(ByVal oW As WeltaRia.AWindow) As MultilevelBomList
        Return CreateMLBList(oW, Nothing)
    End Function

    ''' <summary>
    ''' Flattens the BOM tree of a common by passing Nothing for the window, which sends the
    ''' three-argument overload into its common branch.
    ''' </summary>
    Private Shared Function CreateMLBList(ByRef oC As WeltaRia.VSACommon) As MultilevelBomList
        Return CreateMLBList(Nothing, oC)
    End Function
    ''' <summary>
    ''' Builds a flat list of every assembly breadth first: first the top-level entries, then each
    ''' deeper level in turn. Example: top entries A and B, where A holds C and D and C holds E,
    ''' give A, B, C, D, E. The window takes precedence; the common is read only when the window is
    ''' Nothing.
    ''' </summary>
    Private Shared Function CreateMLBList(ByVal oW As WeltaRia.AWindow, ByRef oC As WeltaRia.VSACommon) As MultilevelBomList
        Dim mlbListNew As Boolean

        Dim mlbList As New MultilevelBomList
        Dim newMlbList As New MultilevelBomList
        Dim oMlb As MultilevelBom
        If Not IsNothing(oW) Then
            If oW.MultiLevelBOM.Count > 0 Then
                For Each oMlb In oW.MultiLevelBOM
                    mlbList.Add(oMlb)
                    newMlbList.Add(oMlb)
                Next
            End If
        Else
            ' Any exception while reading the common, including a Nothing common, is swallowed;
            ' the walk then continues with whatever was collected, which may be an empty list.
            Try
                If oC.MultiLevelBOM.Count > 0 Then
                    For Each oMlb In oC.MultiLevelBOM
                        mlbList.Add(oMlb)
                        newMlbList.Add(oMlb)
                    Next
                End If
            Catch ex As Exception

            End Try
        End If

        ' mlbList always holds only the current level, while newMlbList accumulates all levels;
        ' each pass replaces mlbList with the children of the previous level.
        mlbListNew = True
        Dim childAssembly As MultilevelBom
        Do While mlbListNew
            Dim tmpMlbList As New MultilevelBomList
            For Each oMlb In mlbList
                If oMlb.Count > 0 Then
                    For Each childAssembly In oMlb
                        tmpMlbList.Add(childAssembly)
                        newMlbList.Add(childAssembly)
                    Next
                End If
            Next
            ' The loop ends at the first level where no assembly has children, so a tree of depth
            ' N takes N passes plus one empty pass.
            If tmpMlbList.Count = 0 Then
                mlbListNew = False
            Else
                mlbList = tmpMlbList
            End If
        Loop

        Return newMlbList
    End Function

#Region " Configurable parameters "
    ''' <summary>
    ''' Loads the part-lookup rules from Attributes group 34 in three dependent reads: value
    ''' definitions first, then rule definitions that reference them by name, then pattern-to-part
    ''' rows attached to those rules. The finished dictionary is stored in PropertyBag under
    ''' "PartLookupRules", so later calls return the cached object and skip the database.
    ''' </summary>
    Private Function GetRules() As Dictionary(Of String, Rule)
        If PropertyBag.ContainsKey("PartLookupRules") Then Return CType(PropertyBag("PartLookupRules"), Dictionary(Of String, Rule))

        Dim arrValues As New Dictionary(Of String, Rule.RuleValueDefinition)
        Dim arrRules As New Dictionary(Of String, Rule)
        Dim read As SqlDataReader


        Dim data As New PKDataAccess(Me.LibraryObject)

        'GetValues:
        read = CType(data.ExecuteReader("SELECT AttrValue, Attr2, Attr3 FROM Attributes WHERE GroupID = 34 AND Attr1 = 'Values'"), SqlDataReader)
        ' Each Values row gives a name from AttrValue, a location from Attr2, and a range flag
        ' that is True only when Attr3 is exactly "Range". For duplicate names the first row wins.
        Dim v As Rule.RuleValueDefinition
        If Not read Is Nothing Then
            While read.Read
                v.Name = read.GetValue(0).ToString
                v.Location = read.GetValue(1).ToString
                v.Range = CType(IIf(read.GetValue(2).ToString = "Range", True, False), Boolean)
                If Not arrValues.ContainsKey(v.Name) Then arrValues.Add(v.Name, v)
            End While
            read.Close()
        End If

        'GetDefinitions:
        read = CType(data.ExecuteReader("SELECT Attr2, AttrValue FROM Attributes WHERE GroupID = 34 AND Attr1 = 'Definition'"), SqlDataReader)
        Dim r As Rule
        Dim s As String
        Dim name As Object
        Dim pattern As Object
        Dim part As Object
        If Not read Is Nothing Then
            While read.Read
                ' The rule name comes from AttrValue. Attr2 is a comma-separated list of value
                ' names; each name is trimmed, and names with no matching Values row are skipped.
                ' For example, "Width, Height" attaches both definitions when both exist.
                r = New Rule(read.GetValue(1).ToString.Trim)
                For Each s In read.GetValue(0).ToString.Split(","c)
                    If arrValues.ContainsKey(s.Trim) Then r.AddRuleValueDefinition(arrValues(s.Trim))
                Next
                ' Duplicate rule names keep the first definition row.
                If Not arrRules.ContainsKey(r.Name) Then arrRules.Add(r.Name, r)
            End While
            read.Close()
        End If

        'GetRules:
        read = CType(data.ExecuteReader("SELECT Attr2, Attr3, AttrValue FROM Attributes WHERE GroupID = 34 AND Attr1 = 'Rule'"), SqlDataReader)
        If Not read Is Nothing Then
            While read.Read
                ' Rule rows carry the rule name in Attr2, a pattern in Attr3 and the part in
                ' AttrValue. Rows whose rule was not defined by a Definition row are ignored,
                ' which is why this read must come last.
                name = read.GetValue(0).ToString.Trim
                pattern = read.GetValue(1).ToString.Trim
                part = read.GetValue(2).ToString.Trim
                If arrRules.ContainsKey(CType(name, String)) Then arrRules(CType(name, String)).NewRule(CType(pattern, String), CType(part, String))
            End While
            read.Close()
        End If
        data.Dispose()

        PropertyBag.Add("PartLookupRules", arrRules)
        Return arrRules
    End Function
#End Region


    '*******************************************************************************************************************************************************************
    '*************************************************************************** UTILITY FUNCTIONS *********************************************************************
    '*******************************************************************************************************************************************************************
#Region "Utility Functions"
    ''' <summary>
    ''' True only for a non-null part whose ID is the empty string; a Nothing part counts as not
    ''' blank.
    ''' </summary>
    Private Function IsPartCodeBlank(ByRef oPart As MultilevelBomPart) As Boolean
        If Not oPart Is Nothing Then
            If (oPart.ID = "") Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies the "Production Line" instruction from the Unit assembly of non-window products onto
    ''' the Unit assemblies of every Window product in the common, so the windows follow the same
    ''' line. The first pass reads the source and the second pass writes it, so the order of the
    ''' passes matters.
    ''' </summary>
    Private Sub RouteTransom(ByRef oCommon As VSACommon)
        Dim strTransomProdLine As String = ""
        Dim strBOMProdLine As String = ""
        Dim bBreak As Boolean = False

        If Not oCommon Is Nothing Then
            For Each pSet As Windowset In oCommon.WindowSets
                If Not pSet Is Nothing Then
                    For Each pWin As Window In pSet.Windows
                        If Not pWin Is Nothing Then
                            ' Sources are every product that is neither a plain Window nor a
                            ' SimulatedDivision. When several sources exist, the last one visited
                            ' overwrites the earlier values.
                            If Not (pWin.ProductType = ProductTypes.Window) And Not (pWin.ProductType = ProductTypes.SimulatedDivision) Then

                                For Each pMlb As MultilevelBom In pWin.MultiLevelBOM
                                    Dim assemblyBomPart As MultilevelBom = Nothing
                                    assemblyBomPart = FindBOMAssembly("Unit", pMlb)
                                    If Not assemblyBomPart Is Nothing AndAlso Not assemblyBomPart.Instructions("Production Line") Is Nothing Then
                                        strTransomProdLine = assemblyBomPart.Instructions("Production Line").Value
                                    End If

                                Next

                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Every Window whose Unit assembly has a Production Line instruction receives the
        ' collected value. If no source was found, that value is still the initial empty string.
        If Not oCommon Is Nothing Then
            For Each pSet As Windowset In oCommon.WindowSets
                If Not pSet Is Nothing Then
                    For Each pWin As Window In pSet.Windows
                        If Not pWin Is Nothing Then
                            If pWin.ProductType = ProductTypes.Window Then
                                For Each pMlb As MultilevelBom In pWin.MultiLevelBOM
                                    Dim assemblyBomPart As MultilevelBom = Nothing
                                    assemblyBomPart = FindBOMAssembly("Unit", pMlb)
                                    If Not assemblyBomPart Is Nothing Then
                                        If Not assemblyBomPart.Instructions("Production Line") Is Nothing Then
                                            assemblyBomPart.Instructions("Production Line").Value = strTransomProdLine
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies only to ProductKey products. For each top-level BOM it takes the Part Category of
    ''' the BOMPart assembly as the product line, copies it into the Unit assembly's
    ''' NavDimensionProductType, and then drops either the "Sliders" or the "KVAL LINE D"
    ''' workstation from the Unit routing.
    ''' </summary>
    Private Sub RouteBOMPart(ByVal ow As WeltaRia.Window)

        If ow.ProductType = ProductTypes.ProductKey Then
            For Each oMlb As MultilevelBom In ow.MultiLevelBOM
                Dim unitBOMPart As MultilevelBom = Nothing
                unitBOMPart = FindBOMAssembly("Unit", oMlb)

                Dim assemblyBomPart As MultilevelBom = Nothing
                assemblyBomPart = FindBOMAssembly("BOMPart", oMlb)
                If Not assemblyBomPart Is Nothing Then
                    If Not assemblyBomPart.Instructions("Part Category") Is Nothing Then
                        Dim strProdLine As String = assemblyBomPart.Instructions("Part Category").Value
                        If Not unitBOMPart Is Nothing Then
                            If Not unitBOMPart.Instructions("NavDimensionProductType") Is Nothing Then
                                ' A hinge unit whose part category says Slider is relabelled Hinge
                                ' for series 13, 14, 16 and 20. For example, series 14 with
                                ' category "Slider" on a "HINGE" unit writes "Hinge" back into
                                ' NavDimensionProductType.
                                If unitBOMPart.Instructions("NavDimensionProductType").Value.ToUpper = "HINGE" And strProdLine.ToUpper = "SLIDER" Then
                                    Select Case ow.SeriesID
                                        Case 13, 14, 16, 20
                                            strProdLine = "Hinge"
                                    End Select
                                End If
                                If unitBOMPart.Instructions("NavDimensionProductType").Value <> strProdLine Then
                                    unitBOMPart.Instructions("NavDimensionProductType").Value = strProdLine
                                End If
                            End If


                            ' bOverrideSlider stays False for hinge and "COMPONENTS" lines. Slider
                            ' lines set it True except for series 13, 14, 16 and 20. Any other
                            ' line sets it True only for the series listed under the first Case.
                            ' For example, series 5 with "Slider" gives True and series 16 gives
                            ' False.
                            Dim bOverrideSlider As Boolean = False

                            If strProdLine.ToUpper.Contains("HINGE") Then


                            ElseIf strProdLine.ToUpper = "COMPONENTS" Then

                            ElseIf strProdLine.ToUpper.Contains("SLIDER") Then
                                Select Case ow.SeriesID
                                    Case 13, 14, 16, 20
                                        bOverrideSlider = False
                                    Case Else
                                        bOverrideSlider = True
                                End Select
                            Else
                                Select Case ow.SeriesID
                                    Case 1, 2, 3, 4, 5, 6, 18, 19, 21, 22, 23, 24
                                        bOverrideSlider = True
                                    Case 13, 14, 16, 20
                                        bOverrideSlider = False
                                    Case Else
                                        bOverrideSlider = False
                                End Select
                            End If

                            REM Remove Workstation
                            Dim removeWorkstation As Workstation = Nothing
                            ' With bOverrideSlider False the "Sliders" station is marked for
                            ' removal, and with it True "KVAL LINE D" is marked. If several
                            ' stations match, only the last one is kept in removeWorkstation.
                            For Each ws As Workstation In unitBOMPart.Routing
                                Select Case ws.Name.ToUpper
                                    Case "Sliders".ToUpper

                                        If Not bOverrideSlider Then
                                            removeWorkstation = ws
                                        End If
                                    Case "KVAL LINE D"

                                        If bOverrideSlider Then
                                            removeWorkstation = ws
                                        End If
                                End Select


                            Next

                            ' Removal is deferred until after the loop so the routing collection
                            ' is not changed while it is being enumerated.
                            If Not removeWorkstation Is Nothing Then
                                unitBOMPart.Routing.Remove(removeWorkstation)
                            End If

                        End If
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the visible Sill Type question has an answer, both depth questions
    ''' exist, and the sill depth exceeds the base jamb depth by exactly 1.25 or 2. For example, a
    ''' sill of 4.5 over a jamb of 3.25 gives 1.25 and returns True, while 4.0 over 3.25 gives 0.75
    ''' and returns False. Any missing piece, or a zero or negative difference, falls through to
    ''' False.
    ''' </summary>
    Public Function IsSillExtended(ByVal oW As Window) As Boolean
        If oW.QuestionGroups("Frame") IsNot Nothing Then
            Dim frameGroup As QuestionGroup = oW.QuestionGroups("Frame")

            If frameGroup.Questions(qFRAME__SILL_TYPE) IsNot Nothing Then
                If frameGroup.Questions(qFRAME__SILL_TYPE).Visible Then
                    With frameGroup.Questions(qFRAME__SILL_TYPE)
                        If .CurrentAnswer IsNot Nothing Then
                            With .CurrentAnswer
                                If frameGroup.Questions(qFRAME__BASE_JAMB_DEPTH) IsNot Nothing AndAlso frameGroup.Questions(qFRAME__SILL_DEPTH) IsNot Nothing AndAlso frameGroup.Questions(qFRAME__SILL_DEPTH).CurrentAnswer IsNot Nothing Then
                                    Dim jambDepth As Single = frameGroup.Questions(qFRAME__BASE_JAMB_DEPTH).CurrentFloatValue
                                    Dim sillDepth As Single = frameGroup.Questions(qFRAME__SILL_DEPTH).CurrentAnswer.FloatValue

                                    Dim variance As Single = 0

                                    variance = sillDepth - jambDepth

                                    If variance > 0 Then
                                        ' The equality test is exact floating-point comparison, so
                                        ' a difference of 1.2499 does not count.
                                        If variance = 1.25 Or variance = 2 Then
                                            Return True
                                        Else

                                            Return False
                                        End If
                                    End If

                                End If
                            End With
                        End If

                    End With
                End If
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Decides whether the panel named in FunctionName has the wanted operation type. The digits
    ''' give a 1-based panel position, converted here to a list index, and the remaining text gives
    ''' the type. For example, "Panel2Fixed" checks the second entry of the broken-out panel list
    ''' for "Fixed".
    ''' </summary>
    Private Function PositionalOperation(ByVal FunctionName As String, ByVal UnitList As WindowList) As Boolean
        Dim ReturnVal As Boolean = False
        Dim OType As String

        Dim ProductType As String = GetCompareType(FunctionName)
        Dim panelNum As Integer = GetPanelPosition(FunctionName) - 1
        Dim DisplayAttr As New List(Of String)
        ' These values are passed unchanged to LookupAttribute together with the compare type and
        ' the panel text.
        Dim AttValue As String = "142"
        Dim spltChar As String = "-"
        OType = ProductType


        If (Not UnitList Is Nothing AndAlso UnitList.Count > 0) Then
            DisplayAttr = BreakoutPanels(UnitList)
            If (Not DisplayAttr Is Nothing) Then
                Dim TestString As String = ""

                ' A position beyond the number of panels leaves TestString empty, and the method
                ' then returns False.
                If DisplayAttr.Count > panelNum Then
                    TestString = DisplayAttr.Item(panelNum)
                End If

                If (Not String.IsNullOrEmpty(TestString)) Then

                    Select Case ProductType.ToUpper()
                        Case "FIXED"
                            ' Both checks are case-insensitive substring tests; a sidelite panel
                            ' is recognised by the text "SL" anywhere in its name.
                            If InStr(TestString, "Fixed", CompareMethod.Text) > 0 Then
                                ReturnVal = True
                            End If

                        Case "SIDELITE"
                            If InStr(TestString, "SL", CompareMethod.Text) > 0 Then
                                ReturnVal = True
                            End If

                    End Select
                    Dim UnitType As String = TestString
                    ' The lookup runs against the DataAccess of the first unit. A non-empty result
                    ' replaces the substring verdict, so it must be text that CBool can convert,
                    ' such as "True", "False" or a number.
                    Dim Newvalue As String = UnitList.Item(0).DataAccess.LookupAttribute(OType, UnitType, spltChar, AttValue)
                    If Len(Newvalue) > 0 Then
                        ReturnVal = CBool(Newvalue)
                    End If
                End If
            End If
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Uses every window of the source window's parent common so that panel positions count across
    ''' the whole common; without a parent only the source window is used, and without a source
    ''' window the list is empty and the result is False.
    ''' </summary>
    Private Function PositionalOperation(ByVal FunctionName As String, ByVal Params As CustomWindowBOMExclusionConditionParam) As Boolean
        Dim UnitList As New WindowList
        Dim ReturnVal As Boolean = False
        If (Not Params.SourceWindow Is Nothing) Then
            If (Not Params.SourceWindow.ParentCommon Is Nothing) Then
                UnitList.AddRange(Params.SourceWindow.ParentCommon.Windows)
            Else
                UnitList.Add(Params.SourceWindow)
            End If
        End If
        ReturnVal = PositionalOperation(FunctionName, UnitList)
        Return ReturnVal

    End Function

    ''' <summary>
    ''' Takes the widest reference available: the common's windows first, then the windowset's, then
    ''' the single window. If none is set, the list is empty and the result is False.
    ''' </summary>
    Private Function PositionalOperation(ByVal FunctionName As String, ByVal Params As CustomBOMValueConditionParam) As Boolean
        Dim UnitList As New WindowList
        Dim ReturnVal As Boolean = False
        If (Not Params.Attributes.ReferenceCommon Is Nothing) Then
            UnitList.AddRange(Params.Attributes.ReferenceCommon.Windows)
        ElseIf (Not Params.Attributes.ReferenceWindowset Is Nothing) Then
            UnitList.AddRange(Params.Attributes.ReferenceWindowset.Windows)
        ElseIf (Not Params.Attributes.ReferenceWindow Is Nothing) Then
            UnitList.Add(Params.Attributes.ReferenceWindow)
        End If
        ReturnVal = PositionalOperation(FunctionName, UnitList)
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Builds the ordered panel list by splitting each unit's Operation / Venting display name on
    ''' "/". For example, units answering "Fixed/Casement" and "SL" give Fixed, Casement, SL.
    ''' Platform configurations are skipped and add no entries, and units with no answer also add
    ''' nothing.
    ''' </summary>
    Private Function BreakoutPanels(ByVal unitList As WindowList) As List(Of String)
        Dim OpTypes As New List(Of String)
        For Each oW As AWindow In unitList
            Select Case oW.ProductConfiguration
                Case ProductConfigurations.Platform
                    Continue For
                Case Else
                    Dim DisplayOName As String = SharedLibrary.QnAHelpers.GetCurrentAnswersName(oW, qgUNITTYPE, "Operation / Venting", SharedLibrary.NameTypes.DisplayName)
                    If (Not String.IsNullOrEmpty(DisplayOName)) Then
                        OpTypes.AddRange(Split(DisplayOName, "/"))
                    End If

            End Select
        Next
        Return OpTypes
    End Function

    ''' <summary>
    ''' Extracts the operation type from a function name. "Fixed" anywhere wins over "Sidelite",
    ''' because it is tested second and overwrites. Otherwise the result is every character after
    ''' the first digit, so "Op2Awning" gives "Awning" and "Op12Awning" gives "2Awning". A name with
    ''' neither keyword nor digit returns an empty string.
    ''' </summary>
    Private Function GetCompareType(ByVal FunctionName As String) As String
        Dim boolvar As Boolean = False
        Dim StrNewVal As String = ""

        If InStr(FunctionName, "Sidelite", CompareMethod.Text) > 0 Then
            StrNewVal = "Sidelite"
        End If
        If InStr(FunctionName, "Fixed", CompareMethod.Text) > 0 Then
            StrNewVal = "Fixed"
        End If
        If StrNewVal = "" Then
            For Each c As Char In FunctionName.ToCharArray
                Dim s As String = CStr(c)
                If boolvar Then
                    StrNewVal = StrNewVal + s
                End If
                If IsNumeric(s) Then
                    boolvar = True
                End If
            Next
        End If
        Return StrNewVal
    End Function

    ''' <summary>
    ''' Concatenates every digit in the name regardless of where it appears, so "Op12Awning" gives
    ''' 12 and "P1x2" gives 12. With no digits the function reaches its end and returns Integer's
    ''' default of 0.
    ''' </summary>
    Private Function GetPanelPosition(ByVal functionName As String) As Integer
        Dim NumString As String = ""
        For Each c As Char In functionName.ToCharArray
            Dim s As String = CStr(c)
            If IsNumeric(s) Then
                NumString = NumString & s
            End If
        Next
        If IsNumeric(NumString) Then
            Return CInt(NumString)
        End If
    End Function

    ''' <summary>
    ''' Returns "wide x high" for grille pattern IDs 1, 25, 5 and 2, for example "3x2" when the
    ''' first glass reports Number Wide 3 and Number High 2. Any other pattern ID, a missing
    ''' pattern, or a window without glass returns an empty string.
    ''' </summary>
    Private Function GenerateNumberWideHigh(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                ' All grille helpers read only the first glass of the reference window.
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    Dim oGrilleP As AGrillePattern = Params.Attributes.ReferenceWindow.Grillepattern
                    Select Case Params.Attributes.ReferenceWindow.Grillepattern.GPI
                        Case 1, 25
                            strPatternLayout = String.Format("{0}x{1}", GetPatternValue(oGlass, "Number Wide"), GetPatternValue(oGlass, "Number High"))
                        Case 5
                            strPatternLayout = String.Format("{0}x{1}", GetPatternValue(oGlass, "Number Wide"), GetPatternValue(oGlass, "Number High"))
                        Case 2
                            strPatternLayout = String.Format("{0}x{1}", GetPatternValue(oGlass, "Number Wide"), GetPatternValue(oGlass, "Number High"))
                    End Select

                End If
            End If
            debugString = strPatternLayout
        End If
        Return debugString
    End Function

    ''' <summary>
    ''' Returns the Number Wide value only for grille pattern ID 2, and an empty string for every
    ''' other pattern or when the window, pattern or glass is missing.
    ''' </summary>
    Private Function GetGrillSupportWide(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    Dim oGrilleP As AGrillePattern = Params.Attributes.ReferenceWindow.Grillepattern
                    Select Case Params.Attributes.ReferenceWindow.Grillepattern.GPI
                        Case 2
                            strPatternLayout = GetPatternValue(oGlass, "Number Wide")

                    End Select

                End If
            End If

        End If
        Return strPatternLayout
    End Function

    ''' <summary>
    ''' Returns the Grille Division Type from the first glass for any grille pattern, and an empty
    ''' string when the window, pattern or glass is missing.
    ''' </summary>
    Private Function GetGrillDivisionType(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    Dim oGrilleP As AGrillePattern = Params.Attributes.ReferenceWindow.Grillepattern
                    strPatternLayout = GetPatternValue(oGlass, "Grille Division Type")
                End If
            End If

        End If
        Return strPatternLayout
    End Function

    ''' <summary>
    ''' The high counterpart of GetGrillSupportWide: it returns Number High only for pattern ID 2,
    ''' and an empty string otherwise.
    ''' </summary>
    Private Function GetGrillSupportHigh(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    Dim oGrilleP As AGrillePattern = Params.Attributes.ReferenceWindow.Grillepattern
                    Select Case Params.Attributes.ReferenceWindow.Grillepattern.GPI
                        Case 2
                            strPatternLayout = GetPatternValue(oGlass, "Number High")

                    End Select

                End If
            End If

        End If
        Return strPatternLayout
    End Function
    ''' <summary>
    ''' Returns Number Wide for any grille pattern, unlike GetGrillSupportWide, which limits itself
    ''' to pattern ID 2. It returns an empty string when the window, pattern or glass is missing.
    ''' </summary>
    Private Function GetGrillNumberWideValue(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)
                    strPatternLayout = GetPatternValue(oGlass, "Number Wide")
                End If
            End If
        End If
        Return strPatternLayout
    End Function

    ''' <summary>
    ''' Returns Number High for any grille pattern, with the same empty-string cases as
    ''' GetGrillNumberWideValue.
    ''' </summary>
    Private Function GetGrillNumberHighValue(ByVal Params As CustomBOMValueParam) As String

        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""


        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)

                    strPatternLayout = GetPatternValue(oGlass, "Number High")
                End If
            End If
        End If
        Return strPatternLayout
    End Function
    ''' <summary>
    ''' Returns the first glass's "Horizontal Bar Daylight Opening" pattern value for any grille
    ''' pattern, and an empty string when the window, pattern or glass is missing.
    ''' </summary>
    Private Function GetGrillHDLO(ByVal Params As CustomBOMValueParam) As String
        Dim debugString As String
        Dim strGrillPattern As String = ""
        Dim strPatternLayout As String = ""
        debugString = ""

        Dim oDicActiveGrilleValues As New Dictionary(Of String, String)
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            If Not Params.Attributes.ReferenceWindow.Grillepattern Is Nothing Then
                strGrillPattern = Params.Attributes.ReferenceWindow.Grillepattern.DisplayName
                If Params.Attributes.ReferenceWindow.glass.Count > 0 Then
                    Dim oGlass As Glass = Params.Attributes.ReferenceWindow.glass(0)

                    strPatternLayout = GetPatternValue(oGlass, "Horizontal Bar Daylight Opening")
                End If
            End If
        End If
        Return strPatternLayout
    End Function

#End Region

End Class
