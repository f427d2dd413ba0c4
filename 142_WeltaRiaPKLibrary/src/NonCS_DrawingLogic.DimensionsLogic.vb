' Layout, validation and lookup helpers for drawing windows. One routine places the parts and
' mulls of a garden windowset in the order they appear. Another decides whether a window's size
' and visible frame dimensions allow drawing. Recursive helpers clear prime containers, or hand
' layers from one container to glass sub-units, across a window's sub-unit tree. Thin accessors
' read dimension, question and system-setting values and fall back to 0, Nothing or a default when
' the named item is missing. Other helpers shorten option strings, find neighbouring windows, and
' resolve tempered and egress answers by walking up to the top-level window and then down to the
' glass sub-unit that holds a given glass.
Imports System.Math
Imports CommonLibrary
Imports SharedLibrary
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports DorroTo

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region " Set Overall Window to be equal to the size of the glass."

    ''' <summary>
    ''' Lays out parts left to right in the order of windowset.Windows, so the list order matters.
    ''' The Right part must come before the Center parts, because it sets xcoord, where the center
    ''' row starts. The Arc/Top/Left parts must come before the Center parts, because they set
    ''' overallheight, the Y at which the center row begins.
    ''' </summary>
    Public Overridable Sub GardenWindowPlacementAndSettingRoutine(ByVal windowset As AWindowset)
        ' Only garden windowsets are positioned; for any other configuration nothing is changed.
        If windowset.ProductConfiguration <> ProductConfigurations.GardenWT Then Exit Sub
        Dim overallheight As Single = 0.0!
        Dim xcoord As Single = 0.0!
        Dim ycoord As Single = 0.0!
        Dim xstart As Single = 0.0!
        Dim ConversionFactor As Single
        Dim rect As Boolean
        Dim bottom As Boolean
        Dim MullTypes, notMullTypes As List(Of StandardWindowLocations)

        notMullTypes = New List(Of StandardWindowLocations)
        MullTypes = New List(Of StandardWindowLocations)
        notMullTypes.Add(StandardWindowLocations.Center)
        MullTypes.Add(StandardWindowLocations.Arc)
        MullTypes.Add(StandardWindowLocations.Top)
        MullTypes.Add(StandardWindowLocations.Left)
        ' The Arc/Top/Left width and the Center width are compared further down to centre the
        ' Center row under the run of Arc/Top/Left parts.
        Dim bottompartwidth As Single = BayBowGWHelpers.GetWidthByLocation(windowset, MullTypes)
        Dim toppartwidth As Single = BayBowGWHelpers.GetWidthByLocation(windowset, notMullTypes)

        rect = False
        bottom = False
        For Each part As AWindow In windowset.Windows
            Select Case part.WindowLocation
                ' The Right part is anchored at X = 0. Its right mull is placed directly after it
                ' and takes its height from the "Frame Short Side" dimension when that dimension
                ' exists.
                Case StandardWindowLocations.Right
                    part.Facing = FacingTypes.Right
                    part.StartX = 0.0!
                    xstart = part.Width
                    If part.RightMull IsNot Nothing Then
                        part.RightMull.StartX = xstart
                        part.RightMull.StartY = part.StartY
                        Dim tmpDim As Dimension = part.Dimensions("Frame Short Side")
                        If tmpDim IsNot Nothing Then
                            part.RightMull.Height = tmpDim.Value
                        End If
                        xstart += part.RightMull.Width
                    End If
                    ' Center parts start from the X reached after the Right part and its mull, not
                    ' from the running xstart used by the other rows.
                    xcoord = xstart
                ' These parts continue the row from xstart. Their mulls are positioned but keep
                ' their own height. overallheight ends up as the height of the last such part in
                ' the list.
                Case StandardWindowLocations.Arc, StandardWindowLocations.Top, StandardWindowLocations.Left
                    part.StartX = xstart
                    xstart += part.Width
                    If part.RightMull IsNot Nothing Then
                        part.RightMull.StartX = xstart
                        part.RightMull.StartY = part.StartY
                        xstart += part.RightMull.Width
                    End If
                    overallheight = part.Height
                ' A Bottom part only advances xstart past itself and its mull. Its mull is not
                ' positioned here.
                Case StandardWindowLocations.Bottom
                    part.Facing = FacingTypes.Left
                    part.StartX = xstart
                    xstart += part.Width
                    If part.RightMull IsNot Nothing Then
                        xstart += part.RightMull.Width
                    End If
                Case StandardWindowLocations.Center
                    ' The rect flag makes this offset happen once, on the first Center part.
                    ' Example: Arc/Top/Left width 60 and Center width 40 give a shift of (60 - 40)
                    ' / 2 = 10, so the Center row starts 10 units further right.
                    If toppartwidth <> bottompartwidth And rect = False Then
                        ConversionFactor = bottompartwidth - toppartwidth
                        xcoord += ConversionFactor / 2.0!
                        rect = True
                    End If
                    part.StartX = xcoord
                    ' Only the first Center part with a bottom mull places that mull. The mull is
                    ' put at Y = overallheight and stretched to the full windowset width, and its
                    ' height is kept in ycoord so that every Center part sits just below it.
                    If part.BottomMull IsNot Nothing And bottom = False Then
                        bottom = True
                        ycoord = part.BottomMull.Height
                        part.BottomMull.StartX = part.StartX
                        part.BottomMull.StartY = overallheight
                        part.BottomMull.Width = windowset.Width
                    End If
                    ' Example: overallheight 30 and a bottom mull 2 high put each Center part at Y
                    ' = 32. With no bottom mull, ycoord stays 0 and the row starts at 30.
                    part.StartY = overallheight + ycoord
                    xcoord += part.Width
                    ' A right mull follows its Center part immediately and shares its Y, and the
                    ' next Center part starts after the mull.
                    If part.RightMull IsNot Nothing Then
                        part.RightMull.StartX = part.StartX + part.Width
                        part.RightMull.StartY = part.StartY
                        xcoord += part.RightMull.Width
                    End If
            End Select
        Next
    End Sub

    Public Overridable Function ValidForDrawing(ByVal window As AWindow) As Boolean
        ' Starts as valid, and any failing check turns the result to False. The checks are not
        ' short-circuited, so all of them run, but one failure is enough.
        ValidForDrawing = True
        If IsNothing(window.ParentWindowset) Then
            ValidForDrawing = False
        End If
        ' Zero width or height still passes; only negative sizes are rejected.
        If window.Width < 0 OrElse window.Height < 0 Then
            ValidForDrawing = False
        End If

        ' Frame dimensions are checked only when visible, so a hidden dimension with a negative
        ' value does not block drawing.
        If window.Dimensions.DimensionVisible("Frame Short Side") AndAlso window.Dimensions.GetDimensionValue("Frame Short Side") < 0 Then
            ValidForDrawing = False
        End If

        If window.Dimensions.DimensionVisible("Frame Head Length") AndAlso window.Dimensions.GetDimensionValue("Frame Head Length") < 0 Then
            ValidForDrawing = False
        End If

        ' The radius is also rejected when it is NaN, which the other dimension checks do not test
        ' for.
        If window.Dimensions.DimensionVisible("Frame Radius") Then
            If window.Dimensions.GetDimensionValue("Frame Radius") < 0 OrElse Single.IsNaN(window.Dimensions.GetDimensionValue("Frame Radius")) Then
                ValidForDrawing = False
            End If
        End If

        If window.Dimensions.DimensionVisible("Frame Minor Radius") AndAlso window.Dimensions.GetDimensionValue("Frame Minor Radius") < 0 Then
            ValidForDrawing = False
        End If

        If window.Dimensions.DimensionVisible("Frame Major Radius") AndAlso window.Dimensions.GetDimensionValue("Frame Major Radius") < 0 Then
            ValidForDrawing = False
        End If

    End Function
    Public Sub ClearAllPrimes(ByVal SourceWindow As AWindow)
        ' Copies the window's ID onto its prime container before clearing it, then repeats this
        ' down the whole sub-unit tree.
        SourceWindow.oPC.ID = SourceWindow.ID
        SourceWindow.oPC.ClearPrimes()
        For Each unit As AWindow In SourceWindow.SubUnits
            ClearAllPrimes(unit)
        Next
    End Sub

    ''' <summary>
    ''' Clears, recursively, only the container that GetPC returns for the given section, and leaves
    ''' the window's oPC untouched.
    ''' </summary>
    Public Sub ClearAllPrimes(ByVal window As AWindow, ByVal drawingSection As DrawingSection)
        window.GetPC(drawingSection).ClearPrimes()
        For Each unit As AWindow In window.SubUnits
            ClearAllPrimes(unit, drawingSection)
        Next
    End Sub

    ''' <summary>
    ''' Clears only the mull's own container; there is no recursion.
    ''' </summary>
    Public Sub ClearAllPrimes(ByVal SourceMull As Mull)
        SourceMull.oPC.ClearPrimes()
    End Sub

#End Region

    Public Overloads Function GetDimensionValue(ByVal dimension As Dimension) As Single
        Return dimension.Value
    End Function 'GetDimensionValue
    ''' <summary>
    ''' Returns 0 for a missing dimension, so callers cannot tell a missing dimension from one whose
    ''' value is 0.
    ''' </summary>
    Public Overloads Function GetDimensionValue(ByVal window As AWindow, ByVal DimensionName As String) As Single
        If Not IsNothing(window.Dimensions(DimensionName)) Then
            Return GetDimensionValue(window.Dimensions(DimensionName))
        End If
        Return 0.0!
    End Function 'GetDimensionValue

    ''' <summary>
    ''' Dropdown and calculated questions read the selected answer's text. With no answer selected,
    ''' the Select ends and Nothing is returned. Other question types return their current string
    ''' value directly.
    ''' </summary>
    Public Overloads Function GetQuestionAnswerName(ByVal question As Question) As String
        Select Case question.QuestionType
            Case QuestionTypes.Dropdown, QuestionTypes.Calculated
                If Not IsNothing(question.CurrentAnswer) Then
                    Return question.CurrentAnswer.StringValue
                End If
            Case Else
                Return question.CurrentStringValue
        End Select
        Return Nothing
    End Function 'GetQuestionAnswerName
    ''' <summary>
    ''' Returns Nothing when the question is missing, and the window overload below does the same
    ''' when the group is missing, which matches the "no answer" result.
    ''' </summary>
    Public Overloads Function GetQuestionAnswerName(ByVal questiongroup As QuestionGroup, ByVal QuestionName As String) As String
        If Not IsNothing(questiongroup.Questions(QuestionName)) Then
            Return GetQuestionAnswerName(questiongroup.Questions(QuestionName))
        End If
        Return Nothing
    End Function 'GetQuestionAnswerName
    Public Overloads Function GetQuestionAnswerName(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        If Not IsNothing(window.QuestionGroups(QuestionGroupName)) Then
            Return GetQuestionAnswerName(window.QuestionGroups(QuestionGroupName), QuestionName)
        End If
        Return Nothing
    End Function 'GetQuestionAnswerName

    ''' <summary>
    ''' Same branching as GetQuestionAnswerName, but numeric: a dropdown or calculated question with
    ''' no selected answer yields 0.
    ''' </summary>
    Public Overloads Function GetQuestionAnswerValue(ByVal question As Question) As Single
        Select Case question.QuestionType
            Case QuestionTypes.Dropdown, QuestionTypes.Calculated
                If Not IsNothing(question.CurrentAnswer) Then
                    Return question.CurrentAnswer.FloatValue
                End If
            Case Else
                Return question.CurrentFloatValue
        End Select

        Return 0.0!
    End Function 'GetQuestionAnswerValue
    Public Overloads Function GetQuestionAnswerValue(ByVal questiongroup As QuestionGroup, ByVal QuestionName As String) As Single
        If Not IsNothing(questiongroup.Questions(QuestionName)) Then
            Return GetQuestionAnswerValue(questiongroup.Questions(QuestionName))
        End If
        Return 0.0!
    End Function 'GetQuestionAnswerValue
    Public Overloads Function GetQuestionAnswerValue(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        If Not IsNothing(window.QuestionGroups(QuestionGroupName)) Then
            Return GetQuestionAnswerValue(window.QuestionGroups(QuestionGroupName), QuestionName)
        End If
        Return 0.0!
    End Function 'GetQuestionAnswerValue

    ''' <summary>
    ''' Returns the setting's Value as it stands.
    ''' </summary>
    Public Overloads Function GetSystemSettingValue(ByVal SystemSetting As SystemSetting, Optional ByVal DefaultValue As Single = -1) As Single
        Return SystemSetting.Value
    End Function 'GetSystemSettingValue

    ''' <summary>
    ''' When the window has no setting with this name, DefaultValue is returned, which is -1 unless
    ''' the caller passes one.
    ''' </summary>
    Public Overloads Function GetSystemSettingValue(ByVal window As AWindow, ByVal SettingName As String, Optional ByVal DefaultValue As Single = -1) As Single
        If Not IsNothing(window.SystemSettings(SettingName)) Then
            Return GetSystemSettingValue(window.SystemSettings(SettingName))
        End If
        Return DefaultValue
    End Function 'GetSystemSettingValue

#Region " Get Short cuts"

#Region " Window or Unit Options "

#Region " Sticking and Swing "

    ''' <summary>
    ''' Returns the first profile label, in the order tested, that occurs anywhere in the option
    ''' text. It returns Nothing when none occurs, including for an empty option. Example: "Stile
    ''' #10 OVOLO DG" yields "#10 OVOLO DG".
    ''' </summary>
    Public Function GetShortStickingProfile(ByVal StickingOption As String) As String
        Dim retval As String = Nothing

        If InStr(StickingOption, "#1 SSB") > 0 Then
            retval = "#1 SSB"
        ElseIf InStr(StickingOption, "#2 SG") > 0 Then
            retval = "#2 SG"
        ElseIf InStr(StickingOption, "#3 SG") > 0 Then
            retval = "#3 SG"
        ElseIf InStr(StickingOption, "#3 OGEE SG") > 0 Then
            retval = "#3 OGEE SG"
        ElseIf InStr(StickingOption, "#4 SG") > 0 Then
            retval = "#4 SG"
        ElseIf InStr(StickingOption, "#5 SG") > 0 Then
            retval = "#5 SG"
        ElseIf InStr(StickingOption, "#6 OGEE SG") > 0 Then
            retval = "#6 OGEE SG"
        ElseIf InStr(StickingOption, "#7 DG") > 0 Then
            retval = "#7 DG"
        ElseIf InStr(StickingOption, "#8 SG") > 0 Then
            retval = "#8 SG"
        ElseIf InStr(StickingOption, "#8 DG") > 0 Then
            retval = "#8 DG"
        ElseIf InStr(StickingOption, "#9 DG") > 0 Then
            retval = "#9 DG"
        ElseIf InStr(StickingOption, "#10 OVOLO DG") > 0 Then
            retval = "#10 OVOLO DG"
        ElseIf InStr(StickingOption, "#10 OVOLO SG") > 0 Then
            retval = "#10 OVOLO SG"
        ElseIf InStr(StickingOption, "#11 DG") > 0 Then
            retval = "#11 DG"
        ElseIf InStr(StickingOption, "#12 DG") > 0 Then
            retval = "#12 DG"
        ElseIf InStr(StickingOption, "#12 SG") > 0 Then
            retval = "#12 SG"
        ElseIf InStr(StickingOption, "#13 SG") > 0 Then
            retval = "#13 SG"
        ElseIf InStr(StickingOption, "#14 SG") > 0 Then
            retval = "#14 SG"
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Matches "IN" next to a space in the upper-cased text. Example: "Left Hand Inswing" contains
    ''' " IN", so it gives "Inswing". Text with no such token, including an empty string, gives
    ''' "Outswing".
    ''' </summary>
    Public Function GetShortSwing(ByVal Swing As String) As String
        If InStr(UCase(Swing), " IN ") > 0 _
            Or InStr(UCase(Swing), "IN ") > 0 _
            Or InStr(UCase(Swing), " IN") > 0 _
            Then Return "Inswing" Else Return "Outswing"
    End Function

#End Region

#End Region

#Region " Get Other Items "

    Public Function GetMulledWindows(ByVal window As AWindow, ByRef Windows As WindowList) As Boolean
        ' The caller's list is emptied first, so it holds only this call's result.
        Windows.Clear()
        If Not IsNothing(window.ParentWindowset) Then
            For tmpIndex As Integer = 0 To window.ParentWindowset.Windows.Count - 1
                ' The window is found by reference identity, and the windows directly before and
                ' after it in the parent's list are added when they exist.
                If window.ParentWindowset.Windows(tmpIndex) Is window Then
                    If tmpIndex > 0 Then
                        Windows.Add(window.ParentWindowset.Windows(tmpIndex - 1))
                    End If
                    If tmpIndex < window.ParentWindowset.Windows.Count - 1 Then
                        Windows.Add(window.ParentWindowset.Windows(tmpIndex + 1))
                    End If
                End If
            Next
        End If
        ' False when the window has no parent windowset, or is the only window in it.
        If Windows.Count > 0 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Breaks out layers which start with the subunitname to child subunits
    ''' </summary>
    ''' <param name="SourceUnit"></param>
    ''' <remarks></remarks>
    Private Sub BreakoutLayersToSubUnits(ByVal SourceProductType As ProductTypes, ByVal SourceUnit As AWindow, ByVal SourcePrimes As RenderControl.Primes.PrimeContainer)
        ' The pattern matches names like "Slab 3" and captures the digits as the panel number.
        ' Because \d* also accepts no digits, "Slab " yields an empty number.
        Dim pattern As String = String.Format("^{0} (?<index>\d*)", "Slab")
        For Each unit As AWindow In SourceUnit.SubUnits
            Dim possibleLayerNames As New List(Of String)
            ' Only glass sub-units get layer names. Every sub-unit, glass or not, is still
            ' recursed into at the end of the loop.
            Select Case unit.SubUnitType
                Case SubUnitTypes.Glass
                    Select Case unit.SubUnitName
                        Case "Upper Glass"
                            possibleLayerNames.Add("Top Glass")
                            possibleLayerNames.Add("Top Daylight Opening")
                            possibleLayerNames.Add("Top Operation")
                        Case "Lower Glass"
                            possibleLayerNames.Add("Bottom Glass")
                            possibleLayerNames.Add("Bottom Daylight Opening")
                            possibleLayerNames.Add("Bottom Operation")
                        Case "Left Glass"
                            possibleLayerNames.Add("Left Glass")
                            possibleLayerNames.Add("Left Daylight Opening")
                            possibleLayerNames.Add("Left Operation")
                        Case "Right Glass"
                            possibleLayerNames.Add("Right Glass")
                            possibleLayerNames.Add("Right Daylight Opening")
                            possibleLayerNames.Add("Right Operation")

                        Case "Center Glass"
                            possibleLayerNames.Add("Center Glass")
                            possibleLayerNames.Add("Center Daylight Opening")
                            possibleLayerNames.Add("Center Operation")

                        Case "Left Center Glass"
                            possibleLayerNames.Add("Left Center Glass")
                            possibleLayerNames.Add("Left Center Daylight Opening")
                            possibleLayerNames.Add("Left Center Operation")

                        Case "Right Center Glass"
                            possibleLayerNames.Add("Right Center Glass")
                            possibleLayerNames.Add("Right Center Daylight Opening")
                            possibleLayerNames.Add("Right Center Operation")
                        ' For glass with any other name, the main window's cached drawing info
                        ' decides the layer names. Inside a "MultiPanelDoor" drawing, the layers
                        ' are per panel; otherwise the generic "Glass", "Daylight Opening" and
                        ' "Operation" names are used.
                        Case Else
                            Dim shouldBreakGlass As Boolean = False
                            If Not shouldBreakGlass Then
                                Dim drawingInfo As New DrawingInformation()
                                If TryGetDrawingInfoCache(GetMainWindow(SourceUnit), drawingInfo) Then
                                    shouldBreakGlass = drawingInfo.ParametricName = "MultiPanelDoor"
                                End If
                            End If
                            ' Example: a sub-unit "Glass" under a parent named "Slab 2" gets
                            ' "Panel 2 Glass", "Panel 2 Daylight Opening" and "Panel 2 Operation".
                            ' If the parent name does not match, or the sub-unit has another name,
                            ' no layers are added.
                            If shouldBreakGlass AndAlso unit.SubUnitName = "Glass" Then
                                Dim match As Match = Regex.Match(SourceUnit.SubUnitName, pattern)
                                If match.Success AndAlso match.Groups.Count > 1 Then
                                    Dim panelNum As String = match.Groups(1).Value
                                    possibleLayerNames.Add(String.Format("Panel {0} Glass", panelNum))
                                    possibleLayerNames.Add(String.Format("Panel {0} Daylight Opening", panelNum))
                                    possibleLayerNames.Add(String.Format("Panel {0} Operation", panelNum))
                                End If
                            Else
                                possibleLayerNames.Add("Glass")
                                possibleLayerNames.Add("Daylight Opening")
                                possibleLayerNames.Add("Operation")
                            End If
                    End Select
            End Select
            ' Every layer of the source container whose name is in the list is added to the
            ' sub-unit's container. The source layers are taken in their own order.
            If possibleLayerNames.Count > 0 Then
                For Each primeLayer As RenderControl.Primes.LayerContainer In SourcePrimes.oLayers
                    If possibleLayerNames.Contains(primeLayer.sLayerName) Then
                        unit.oPC.AddLayer(primeLayer)
                    End If
                Next
            End If
            ' Recursion goes through the two-argument overload, which takes the product type from
            ' each child.
            BreakoutLayersToSubUnits(unit, SourcePrimes)
        Next
    End Sub

    ''' <summary>
    ''' Entry point that supplies the unit's own product type to the worker overload.
    ''' </summary>
    Private Sub BreakoutLayersToSubUnits(ByVal SourceUnit As AWindow, ByVal SourcePrimes As RenderControl.Primes.PrimeContainer)
        BreakoutLayersToSubUnits(SourceUnit.ProductType, SourceUnit, SourcePrimes)
    End Sub

    ''' <summary>
    ''' Determine if the source unit's passed in glass is tempered
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="SourceGlass"></param>
    ''' <returns></returns>
    ''' <remarks>Default is false</remarks>
    Public Overridable Function IsGlassTempered(ByVal SourceWindow As AWindow, ByVal SourceGlass As Glass) As Boolean
        Dim retval As Boolean
        retval = False
        Dim tempered As Question = Nothing
        Dim originalSourceWindow = SourceWindow
        Dim sourceMainWindow As AWindow = originalSourceWindow
        ' SourceWindow must not be Nothing, since the walk up reads its ParentWindow. The loop
        ' ends at the top-level window, where the "Tempered" question is looked for first.
        While (sourceMainWindow.ParentWindow IsNot Nothing)
            sourceMainWindow = sourceMainWindow.ParentWindow
        End While
        Dim PrimaryGlassThickness As Glass = Nothing
        If sourceMainWindow IsNot Nothing AndAlso SourceGlass IsNot Nothing Then
            tempered = sourceMainWindow.QuestionGroups.FindQuestion("Tempered")
            'if no tempered question was found then try and find a tempered question in the sub units
            If tempered Is Nothing Then
                ' When the top-level window has no "Tempered" question, the glass sub-unit that
                ' contains SourceGlass is searched, starting from the top-level window.
                tempered = FindMatchingQuestionOnGlassSubUnit(sourceMainWindow, SourceGlass, "Tempered")
            End If
            If tempered IsNot Nothing Then
                ' True only when the question is visible and its selected answer's backend name is
                ' "Yes"; a missing answer counts as not tempered.
                If tempered.CurrentAnswer IsNot Nothing AndAlso tempered.Visible AndAlso tempered.CurrentAnswer.BackendName = "Yes" Then
                    retval = True
                End If
            End If
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Depth-first search. The first glass sub-unit that contains the glass ends the search and
    ''' returns its question, even when that lookup finds nothing. Glass sub-units without the glass
    ''' are skipped without looking at their children. Non-glass sub-units with children are
    ''' searched recursively until a question is found.
    ''' </summary>
    Private Function FindMatchingQuestionOnGlassSubUnit(ByVal SourceWindow As AWindow, ByVal sourceglass As Glass, ByVal QuestionName As String) As Question
        Dim query As Question = Nothing
        For Each unit As AWindow In SourceWindow.SubUnits
            If unit.SubUnitType = SubUnitTypes.Glass Then
                If unit.glass.Contains(sourceglass) Then
                    query = unit.QuestionGroups.FindQuestion(QuestionName)
                    Exit For
                End If
            Else
                If IsNothing(unit.SubUnits) = False AndAlso unit.SubUnits.Count > 0 Then
                    query = FindMatchingQuestionOnGlassSubUnit(unit, sourceglass, QuestionName)
                    If query IsNot Nothing Then
                        Exit For
                    End If
                End If
            End If
        Next
        Return query
    End Function

    ''' <summary>
    ''' Determine if the source unit's passed in glass is egress
    ''' </summary>
    ''' <param name="sourcewindow"></param>
    ''' <param name="sourceglass"></param>
    ''' <returns></returns>
    ''' <remarks>Default is false</remarks>
    Public Overridable Function IsEgress(ByVal sourcewindow As AWindow, ByVal sourceglass As Glass) As Boolean
        Dim retval As Boolean = False
        Dim egress As Question = Nothing
        Dim originalSourceWindow = sourcewindow
        Dim sourceMainWindow As AWindow = originalSourceWindow
        ' The top-level window is reached the same way as in IsGlassTempered, and sourcewindow
        ' must not be Nothing.
        While (sourceMainWindow.ParentWindow IsNot Nothing)
            sourceMainWindow = sourceMainWindow.ParentWindow
        End While
        Dim PrimaryGlassThickness As Glass = Nothing
        If sourceMainWindow IsNot Nothing AndAlso sourceglass IsNot Nothing Then
            egress = sourceMainWindow.QuestionGroups.FindQuestion("Egress")
            'if no Egress question was found then try and find a Egress question in the sub units
            If egress Is Nothing Then
                ' Unlike IsGlassTempered, the sub-unit search starts from the window passed in,
                ' not from the top-level window.
                egress = FindMatchingQuestionOnGlassSubUnit(sourcewindow, sourceglass, "Egress")
            End If
            If egress IsNot Nothing Then
                ' No visibility check here: a hidden "Egress" question answered "Yes" still
                ' returns True.
                If egress.CurrentAnswer IsNot Nothing AndAlso egress.CurrentAnswer.BackendName = "Yes" Then
                    retval = True
                End If
            End If
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Nothing yields BlanchedAlmond. Names containing "Text" yield Black, and all others yield
    ''' White.
    ''' </summary>
    Public Overridable Function GetGlassLabelColor(ByVal OptionName As String) As System.Drawing.Color
        If OptionName IsNot Nothing Then
            If InStr(OptionName, "Text") > 0 Then Return Color.Black Else Return Color.White
        End If
        Return Color.BlanchedAlmond
    End Function
    Public Overridable Function GetTemperedScalingCoefficient(ByVal window As AWindow) As Single
        Dim retVal As Single = 1.0!
        ' The coefficient is 3 only when the window's group has the TOHB4B web context. A missing
        ' window, windowset or group leaves it at 1.
        If (Not window Is Nothing AndAlso Not window.ParentWindowset Is Nothing _
            AndAlso Not window.ParentWindowset.ParentWindowGroup Is Nothing _
            AndAlso window.ParentWindowset.ParentWindowGroup.WebContext = CommonLibrary.WebConfiguratorContext.TOHB4B) Then
            retVal = 3.0!
        End If
        ' Keeps the result positive, so a subclass that changes the value above cannot return zero
        ' or a negative coefficient.
        If retVal <= 0 Then
            retVal = 1.0!
        End If
        Return retVal
    End Function

#End Region

#End Region

End Class
