' Lookup routines for a bill of materials: each takes a BOMLookupRoutineAttributes and reads a
' value from its ReferenceWindow, ReferenceWindowset or ReferenceCommon, always returning a
' string. Numbers are formatted with "R" and the invariant culture so they parse back to the same
' value on any machine locale. Failed lookups return a message string instead of throwing, so a
' caller must inspect the text to tell a value from a message. The glass routines go through
' GetGlassNum, which maps a location name to a glass index. Only some routines test the referenced
' object for Nothing; the rest expect the caller to supply it.
Imports Interfaces = ZALDETIA.Tools.Interfaces

Imports WeltaRia.DashboardLibrary
Imports WeltaRia.DynamicNamesLibrary
Imports ZALDETIA.Tools.BOMLibrary

Partial Public Class NonCS_BillOfMaterials
    Inherits WeltaRia.VSAPKLibrary


    ''' <summary>
    ''' Maps a location name such as "Left Glass" to an index into window.glass by ranking the
    ''' panes' start coordinates. Returns -1 when the glass list is Nothing, when the name is
    ''' unknown, or when the pane count has no case for that name. Returns 0 for a list of zero or
    ''' one pane, so callers that must tell an empty list apart test Count before calling.
    ''' </summary>
    Protected Overridable Function GetGlassNum(ByVal Location As String, ByVal window As Window) As Integer
        Dim loopcounter As Integer
        Dim GlassNum As Integer
        Dim Temp() As Single

        ' -1 is the "not found" value that every caller tests with GlassNum >= 0.
        GlassNum = -1
        If window.glass IsNot Nothing Then


            ' Temp gets the StartX values and Temp1 the StartY values. Both are sorted below, so
            ' index k holds the k-th smallest coordinate, not pane k.
            ReDim Temp(window.glass.Count - 1)
            Dim Temp1(window.glass.Count - 1) As Single
            If (window.glass.Count > 1) Then

                For loopcounter = 0 To window.glass.Count - 1
                    Temp(loopcounter) = (window.glass(loopcounter).StartX)
                    Temp1(loopcounter) = (window.glass(loopcounter).StartY)
                Next
                ' The two arrays are sorted separately, so the X ranking and the Y ranking are
                ' independent. For panes with StartX 60, 0, 30, Temp becomes [0, 30, 60].
                Array.Sort(Temp)
                Array.Sort(Temp1)
                ' For "Center Glass" only, the orientation picks which ranking is used. It is
                ' "Vertical" unless the product type text contains "Slider" or "Door".
                Dim BarOrientation As String
                BarOrientation = "Vertical"
                If InStr(window.ProductType.ToString(), "Slider") > 0 Then
                    BarOrientation = "Horizontal"
                End If
                If InStr(window.ProductType.ToString(), "Door") > 0 Then
                    BarOrientation = "Horizontal"
                End If

                ' The loop has no early exit, so if several panes share the matching coordinate,
                ' the highest index among them is returned.
                For loopcounter = 0 To window.glass.Count - 1
                    Select Case Location
                        Case "Left Glass"

                            ' An exact Single comparison is reliable here because Temp holds
                            ' copies of the same StartX values being compared.
                            If window.glass(loopcounter).StartX = Temp(0) Then
                                GlassNum = loopcounter
                            End If
                        Case "Center Glass"

                            ' For "Vertical" the pane with the second-smallest StartY is returned.
                            ' For "Horizontal" it is the pane with the second-smallest StartX.
                            ' Example: a slider with StartX 0, 30, 60 returns the pane at 30.
                            If BarOrientation = "Vertical" Then
                                If window.glass(loopcounter).StartY = Temp1(1) Then
                                    GlassNum = loopcounter
                                End If
                            Else
                                If window.glass(loopcounter).StartX = Temp(1) Then
                                    GlassNum = loopcounter
                                End If
                            End If
                        ' The rightmost StartX sits at Temp(Count - 1), so each supported count
                        ' reads its own slot. A pane count of 5 or more matches nothing and leaves
                        ' -1.
                        Case "Right Glass"
                            If window.glass.Count = 2 Then
                                If window.glass(loopcounter).StartX = Temp(1) Then
                                    GlassNum = loopcounter
                                End If
                            ElseIf window.glass.Count = 3 Then
                                If window.glass(loopcounter).StartX = Temp(2) Then
                                    GlassNum = loopcounter
                                End If
                            ElseIf window.glass.Count = 4 Then
                                If window.glass(loopcounter).StartX = Temp(3) Then
                                    GlassNum = loopcounter
                                End If
                            End If
                        ' "Top Glass" matches the second-smallest StartY and "Bottom Glass" the
                        ' smallest, whatever the pane count. With StartY 0 and 40, top is the pane
                        ' at 40.
                        Case "Top Glass"
                            If window.glass(loopcounter).StartY = Temp1(1) Then
                                GlassNum = loopcounter
                            End If
                        Case "Bottom Glass"
                            If window.glass(loopcounter).StartY = Temp1(0) Then
                                GlassNum = loopcounter
                            End If

                        ' Only counts of 4 or 5 are handled, and both use the second-smallest
                        ' StartX. With 3 panes the result stays -1.
                        Case "Left Center"
                            If window.glass.Count = 4 Or window.glass.Count = 5 Then
                                If window.glass(loopcounter).StartX = Temp(1) Then
                                    GlassNum = loopcounter
                                End If
                            End If
                        ' With 4 panes the third StartX is used, and with 5 panes the fourth, so
                        ' the outermost right pane is skipped in both cases.
                        Case "Right Center"

                            If window.glass.Count = 4 Then

                                If window.glass(loopcounter).StartX = Temp(2) Then
                                    GlassNum = loopcounter
                                End If
                            ElseIf window.glass.Count = 5 Then
                                If window.glass(loopcounter).StartX = Temp(3) Then
                                    GlassNum = loopcounter
                                End If
                            End If
                    End Select
                Next
            Else
                ' Zero or one pane: index 0 is returned without looking at the location name.
                GlassNum = 0
            End If
        End If
        Return GlassNum
    End Function


    ''' <summary>
    ''' The parent's window, assembly ID and assembly part ID are passed on to GetPartValue, which
    ''' produces the result.
    ''' </summary>
    Protected Overridable Function GetParentPartValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        GetParentPartValue = GetPartValue(oBOMLookupRoutinesAttributes.ReferenceWindow, oBOMLookupRoutinesAttributes.ParentAssemblyID, oBOMLookupRoutinesAttributes.ParentAssemblyPartID)
    End Function

    ''' <summary>
    ''' Resolves the parent assembly part through NewGetPart and returns its Name.
    ''' </summary>
    Protected Overridable Function GetParentPartName(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        GetParentPartName = NewGetPart(oBOMLookupRoutinesAttributes.ParentAssemblyPartID).Name
    End Function
    ''' <summary>
    ''' Delegates to GetProductShape for the reference window.
    ''' </summary>
    Protected Overridable Function GetWindowShape(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        GetWindowShape = GetProductShape(oBOMLookupRoutinesAttributes.ReferenceWindow)
    End Function

    ''' <summary>
    ''' Returns a glass pane's question value as text. A missing window or glass list gives "0",
    ''' while an empty list gives "No Glass", unlike the float and dimension routines, which give
    ''' "0" there.
    ''' </summary>
    Protected Overridable Function GetGlassQuestionCurrentStringValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal GlassLocation As String, ByVal QuestionName As String) As String
        Dim GlassNum As Integer
        Dim oGlass As Glass

        If oBOMLookupRoutinesAttributes.ReferenceWindow Is Nothing Then Return "0"

        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass Is Nothing Then Return "0"

        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass.Count = 0 Then Return "No Glass"

        ' A location that GetGlassNum cannot resolve for this pane count falls to the "not valid"
        ' message below.
        GlassNum = GetGlassNum(GlassLocation, oBOMLookupRoutinesAttributes.ReferenceWindow)
        If GlassNum >= 0 Then
            oGlass = oBOMLookupRoutinesAttributes.ReferenceWindow.glass(GlassNum)
            ' The question collection is looked up twice by name. A Nothing result from the first
            ' lookup is taken to mean the question does not exist.
            If Not IsNothing(oGlass.Questions(QuestionName)) Then
                GetGlassQuestionCurrentStringValue = oGlass.Questions(QuestionName).CurrentStringValue
            Else
                GetGlassQuestionCurrentStringValue = "**Question """ & QuestionName & """ does not exist"
            End If
        Else
            GetGlassQuestionCurrentStringValue = "**Specified Glass Location of """ & GlassLocation & """ is not valid.**"
        End If
    End Function

    ''' <summary>
    ''' Same lookup path as GetGlassQuestionCurrentStringValue, but it returns the numeric value in
    ''' round-trip text.
    ''' </summary>
    Protected Overridable Function GetGlassQuestionCurrentFloatValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal GlassLocation As String, ByVal QuestionName As String) As String
        Dim GlassNum As Integer
        Dim oGlass As Glass

        If oBOMLookupRoutinesAttributes.ReferenceWindow Is Nothing Then Return "0"

        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass Is Nothing Then Return "0"

        ' An empty glass list gives "0" here, so numeric consumers get a parsable value.
        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass.Count = 0 Then Return "0"


        GlassNum = GetGlassNum(GlassLocation, oBOMLookupRoutinesAttributes.ReferenceWindow)
        If GlassNum >= 0 Then
            oGlass = oBOMLookupRoutinesAttributes.ReferenceWindow.glass(GlassNum)
            If Not IsNothing(oGlass.Questions(QuestionName)) Then
                ' The "R" format with InvariantCulture writes a value such as 12.5 as "12.5" even
                ' on a comma-decimal locale.
                GetGlassQuestionCurrentFloatValue = oGlass.Questions(QuestionName).CurrentFloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            Else
                GetGlassQuestionCurrentFloatValue = "**Question """ & QuestionName & """ does not exist"
            End If
        Else
            GetGlassQuestionCurrentFloatValue = "**Specified Glass Location of """ & GlassLocation & """ is not valid.**"
        End If
    End Function

    ''' <summary>
    ''' Returns the display name of the window's grille pattern, or a "**" message when none is set.
    ''' ReferenceWindow must not be Nothing.
    ''' </summary>
    Protected Overridable Function GetWindowGrillePatternType(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindow.Grillepattern) Then
            Return oBOMLookupRoutinesAttributes.ReferenceWindow.Grillepattern.DisplayName
        Else
            Return "**Grille Pattern does not exist**"
        End If
    End Function

    ''' <summary>
    ''' Same as GetWindowGrillePatternType, but for the applied grille.
    ''' </summary>
    Protected Overridable Function GetWindowGrilleAppType(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindow.Grilleapp) Then
            Return oBOMLookupRoutinesAttributes.ReferenceWindow.Grilleapp.DisplayName
        Else
            Return "**Grille App does not exist**"
        End If
    End Function

    ''' <summary>
    ''' Returns the window's short description as stored. ReferenceWindow must not be Nothing.
    ''' </summary>
    Protected Overridable Function GetWindowShortDescription(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        GetWindowShortDescription = oBOMLookupRoutinesAttributes.ReferenceWindow.ShortDescription
    End Function

    ''' <summary>
    ''' Only "Width" and "Height" are handled. Any other name returns a message string. Like the
    ''' glass question lookups, a missing window or glass list gives "0" before Count is read.
    ''' </summary>
    Protected Overridable Function GetGlassDimension(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal GlassLocation As String, ByVal DimensionName As String) As String
        Dim GlassNum As Integer
        Dim oGlass As Glass

        If oBOMLookupRoutinesAttributes.ReferenceWindow Is Nothing Then Return "0"

        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass Is Nothing Then Return "0"

        If oBOMLookupRoutinesAttributes.ReferenceWindow.glass.Count = 0 Then Return "0"

        GlassNum = GetGlassNum(GlassLocation, oBOMLookupRoutinesAttributes.ReferenceWindow)
        If GlassNum >= 0 Then
            oGlass = oBOMLookupRoutinesAttributes.ReferenceWindow.glass(GlassNum)
            ' The two dimension names must match exactly. Any other text, such as "width", reaches
            ' Case Else and returns the message.
            Select Case DimensionName
                Case "Width"
                    GetGlassDimension = oGlass.Width.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Case "Height"
                    GetGlassDimension = oGlass.Height.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Case Else
                    GetGlassDimension = "**Cannot process glass dimension """ & DimensionName & """"
            End Select
        Else
            GetGlassDimension = "**Specified Glass Location of """ & GlassLocation & """ is not valid.**"
        End If
    End Function

    ''' <summary>
    ''' Returns the named window dimension minus Value, as text. Value must parse as an
    ''' invariant-culture number.
    ''' </summary>
    Protected Overridable Function DecreaseWindowDimensionValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal DimensionName As String, ByVal Value As String) As String
        Dim decreaseValue As Single


        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName)) Then
            ' NumberStyles.Float with InvariantCulture accepts "0.5" and "1e-1" but rejects "0,5"
            ' and "1,000", which return the "not a valid number" message.
            If Single.TryParse(Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, decreaseValue) = True Then
                ' Example: dimension 36 and Value "0.5" give "35.5". A negative Value increases
                ' the result.
                DecreaseWindowDimensionValue = (oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName).Value - decreaseValue).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            Else
                DecreaseWindowDimensionValue = "**Decrease Value """ & Value & """ is not a valid number**"
            End If
        Else
            DecreaseWindowDimensionValue = "**Window Dimension """ & DimensionName & """ does not exist**"
        End If
    End Function

    ''' <summary>
    ''' Mirror of DecreaseWindowDimensionValue: it parses Value the same way and adds it. Dimension
    ''' 36 with Value "2" gives "38".
    ''' </summary>
    Protected Overridable Function IncreaseWindowDimensionValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal DimensionName As String, ByVal Value As String) As String
        Dim increaseValue As Single

        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName)) Then
            If Single.TryParse(Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, increaseValue) = True Then
                IncreaseWindowDimensionValue = (oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName).Value + increaseValue).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            Else
                IncreaseWindowDimensionValue = "**Increase Value """ & Value & """ is not a valid number**"
            End If
        Else
            IncreaseWindowDimensionValue = "**Window Dimension """ & DimensionName & """ does not exist**"
        End If
    End Function

    ''' <summary>
    ''' Finds a window question by group and name and returns the display name of its current
    ''' answer. Its messages have no "**" prefix, unlike the dimension and glass routines.
    ''' </summary>
    Protected Overridable Function GetWindowQuestionCurrentAnswerDisplayName(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        ' oQuestion starts as Nothing, so if FindQuestion does not set it, the not-found message
        ' is returned.
        Call oBOMLookupRoutinesAttributes.ReferenceWindow.FindQuestion(QuestionGroupName, QuestionName, oQuestionGroup, oQuestion)
        If Not IsNothing(oQuestion) Then
            If Not IsNothing(oQuestion.CurrentAnswer) Then
                GetWindowQuestionCurrentAnswerDisplayName = oQuestion.CurrentAnswer.DisplayName
            Else
                GetWindowQuestionCurrentAnswerDisplayName = "No answer selected for question """ & QuestionName & """"
            End If
        Else
            GetWindowQuestionCurrentAnswerDisplayName = "Question """ & QuestionName & """ does not exist"
        End If
    End Function

    ''' <summary>
    ''' Same as GetWindowQuestionCurrentAnswerDisplayName, but it returns the answer's BackendName.
    ''' </summary>
    Protected Overridable Function GetWindowQuestionCurrentAnswerBackendName(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        Call oBOMLookupRoutinesAttributes.ReferenceWindow.FindQuestion(QuestionGroupName, QuestionName, oQuestionGroup, oQuestion)
        If Not IsNothing(oQuestion) Then
            If Not IsNothing(oQuestion.CurrentAnswer) Then
                GetWindowQuestionCurrentAnswerBackendName = oQuestion.CurrentAnswer.BackendName
            Else
                GetWindowQuestionCurrentAnswerBackendName = "No answer selected for question """ & QuestionName & """"
            End If
        Else
            GetWindowQuestionCurrentAnswerBackendName = "Question """ & QuestionName & """ does not exist"
        End If
    End Function

    ''' <summary>
    ''' Returns the question's CurrentStringValue whether or not an answer is selected. Only a
    ''' missing question gives a message.
    ''' </summary>
    Protected Overridable Function GetWindowQuestionCurrentStringValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing
        oBOMLookupRoutinesAttributes.ReferenceWindow.FindQuestion(QuestionGroupName, QuestionName, oQuestionGroup, oQuestion)
        If Not IsNothing(oQuestion) Then
            Return oQuestion.CurrentStringValue
        Else
            Return "Question """ & QuestionName & """ does not exist"
        End If
    End Function

    ''' <summary>
    ''' Returns the question's numeric value. Which number is used depends on the question type.
    ''' </summary>
    Protected Overridable Function GetWindowQuestionCurrentFloatValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroupName As String, ByVal QuestionName As String) As String

        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        Call oBOMLookupRoutinesAttributes.ReferenceWindow.FindQuestion(QuestionGroupName, QuestionName, oQuestionGroup, oQuestion)
        If Not IsNothing(oQuestion) Then
            ' FreeNumeric uses the typed-in CurrentFloatValue. COMBO uses the FloatValue of the
            ' selected answer.
            Select Case oQuestion.QuestionType
                Case QuestionTypes.FreeNumeric
                    Return oQuestion.CurrentFloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Case QuestionTypes.COMBO
                    If Not oQuestion.CurrentAnswer Is Nothing Then
                        Return oQuestion.CurrentAnswer.FloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                    End If
            End Select
        Else
            Return "Question """ & QuestionName & """ does not exist"
        End If
        ' Reached for any other question type and for a COMBO with no answer, giving an empty
        ' string rather than a message.
        Return ""
    End Function

    ''' <summary>
    ''' Reads a dimension from the windowset rather than the window. ReferenceWindowset must not be
    ''' Nothing.
    ''' </summary>
    Protected Overridable Function GetWindowsetDimensionValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal DimensionName As String) As String
        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindowset.Dimensions.Item(DimensionName)) Then
            GetWindowsetDimensionValue = oBOMLookupRoutinesAttributes.ReferenceWindowset.Dimensions.Item(DimensionName).Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        Else
            GetWindowsetDimensionValue = "**Windowset Dimension """ & DimensionName & """ does not exist**"
        End If
    End Function

    ''' <summary>
    ''' Window-level counterpart of GetWindowsetDimensionValue. It uses the same "R" invariant
    ''' formatting and the same "**" message on a missing name.
    ''' </summary>
    Protected Overridable Function GetWindowDimensionValue(ByVal oBOMLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal DimensionName As String) As String
        If Not IsNothing(oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName)) Then
            GetWindowDimensionValue = oBOMLookupRoutinesAttributes.ReferenceWindow.Dimensions.Item(DimensionName).Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        Else
            GetWindowDimensionValue = "**Window Dimension """ & DimensionName & """ does not exist**"
        End If
    End Function

    ''' <summary>
    ''' This and the next three routines return an empty string when there is no reference window,
    ''' and the property's text otherwise.
    ''' </summary>
    Protected Overridable Function GetWindowProductType(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sWindowProductType As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            sWindowProductType = oBomLookupRoutinesAttributes.ReferenceWindow.ProductType.ToString()
        End If

        Return sWindowProductType
    End Function

    Protected Overridable Function GetWindowSeries(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sWindowSeries As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            sWindowSeries = oBomLookupRoutinesAttributes.ReferenceWindow.SeriesName
        End If

        Return sWindowSeries
    End Function

    Protected Overridable Function GetWindowProductConfiguration(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sWindowProductConfiguration As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            sWindowProductConfiguration = oBomLookupRoutinesAttributes.ReferenceWindow.ProductConfiguration.ToString()
        End If

        Return sWindowProductConfiguration
    End Function

    Protected Overridable Function GetWindowBaseProductType(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sWindowBaseProductType As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            sWindowBaseProductType = oBomLookupRoutinesAttributes.ReferenceWindow.BaseProductType.ToString()
        End If

        Return sWindowBaseProductType
    End Function

    ''' <summary>
    ''' The name is returned only when IsSubUnit is true. Otherwise the result is empty even if a
    ''' name is stored.
    ''' </summary>
    Protected Overridable Function GetSubUnitName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sSubUnitName As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            If oBomLookupRoutinesAttributes.ReferenceWindow.IsSubUnit Then
                sSubUnitName = oBomLookupRoutinesAttributes.ReferenceWindow.SubUnitName
            End If
        End If

        Return sSubUnitName
    End Function

    ''' <summary>
    ''' Unlike GetSubUnitName, the type is returned whether or not the window is a sub-unit.
    ''' </summary>
    Protected Overridable Function GetSubUnitType(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        Dim sSubUnitType As String = String.Empty

        If Not oBomLookupRoutinesAttributes.ReferenceWindow Is Nothing Then
            sSubUnitType = oBomLookupRoutinesAttributes.ReferenceWindow.SubUnitType.ToString()
        End If

        Return sSubUnitType
    End Function

    ''' <summary>
    ''' Gets the overall height of the windows in the window group.
    ''' </summary>
    ''' <param name="oBomLookupRoutinesAttributes">BomLookupRoutineAttributes</param>
    ''' <returns>String</returns>
    Protected Overridable Function GetWindowGroupOverallHeight(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        ' The sentinels start at the opposite extremes, so the first window always replaces both
        ' of them.
        Dim iMinimumStartY As Single = Single.MaxValue
        Dim iMaximumEndY As Single = Single.MinValue
        Dim oWindow As Window

        Dim iWindowGroupOverallHeight As Single = 0


        If Not oBomLookupRoutinesAttributes.ReferenceCommon Is Nothing Then
            ' The Count test keeps the sentinels from being subtracted when there are no windows.
            ' With no ReferenceCommon or no windows, "0" is returned.
            If oBomLookupRoutinesAttributes.ReferenceCommon.Windows.Count > 0 Then
                For Each oWindow In oBomLookupRoutinesAttributes.ReferenceCommon.Windows
                    If iMinimumStartY > oWindow.StartY Then
                        iMinimumStartY = oWindow.StartY
                    End If

                    If iMaximumEndY < oWindow.EndY Then
                        iMaximumEndY = oWindow.EndY
                    End If
                Next

                ' The span runs from the lowest top edge to the highest bottom edge, so gaps
                ' between windows are included. Windows spanning Y 0–40 and 40–100 give "100".
                iWindowGroupOverallHeight = iMaximumEndY - iMinimumStartY

            End If
        End If

        Return iWindowGroupOverallHeight.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Gets the overall width of the windows in the window group.
    ''' </summary>
    ''' <param name="oBomLookupRoutinesAttributes">BomLookupRoutinesAttributes</param>
    ''' <returns>String</returns>
    Protected Overridable Function GetWindowGroupOverallWidth(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes) As String
        ' Horizontal counterpart of the height routine. It uses StartX and EndX with the same
        ' sentinels and the same empty-list result of "0".
        Dim iMinimumStartX As Single = Single.MaxValue
        Dim iMaximumEndX As Single = Single.MinValue
        Dim oWindow As Window

        Dim iWindowGroupOverallWidth As Single = 0

        If Not oBomLookupRoutinesAttributes.ReferenceCommon Is Nothing Then
            If oBomLookupRoutinesAttributes.ReferenceCommon.Windows.Count > 0 Then
                For Each oWindow In oBomLookupRoutinesAttributes.ReferenceCommon.Windows
                    If iMinimumStartX > oWindow.StartX Then
                        iMinimumStartX = oWindow.StartX
                    End If

                    If iMaximumEndX < oWindow.EndX Then
                        iMaximumEndX = oWindow.EndX
                    End If
                Next

                ' Gaps count toward the width: windows spanning X 0–36 and 40–76 give "76", not
                ' 72.
                iWindowGroupOverallWidth = iMaximumEndX - iMinimumStartX
            End If
        End If

        Return iWindowGroupOverallWidth.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads a question from the window's applied grille. With no grille applied it returns "No
    ''' Grilles Applied" before any lookup. ReferenceWindow must not be Nothing.
    ''' </summary>
    Protected Overridable Function GetGrilleQuestionCurrentAnswerDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceWindow.Grilleapp) Then
            RetStr = "No Grilles Applied"
        Else
            oQuestion = oBomLookupRoutinesAttributes.ReferenceWindow.Grilleapp.Questions(QuestionName)

            If Not IsNothing(oQuestion) Then
                If Not IsNothing(oQuestion.CurrentAnswer) Then
                    RetStr = oQuestion.CurrentAnswer.DisplayName
                Else
                    RetStr = "No answer selected for question """ & QuestionName & """"
                End If
            Else
                RetStr = "Question """ & QuestionName & """ does not exist"
            End If
        End If

        Return RetStr
    End Function

    ''' <summary>
    ''' Same as GetGrilleQuestionCurrentAnswerDisplayName, but it returns the answer's BackendName.
    ''' </summary>
    Protected Overridable Function GetGrilleQuestionCurrentAnswerBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceWindow.Grilleapp) Then
            RetStr = "No Grilles Applied"
        Else
            oQuestion = oBomLookupRoutinesAttributes.ReferenceWindow.Grilleapp.Questions(QuestionName)

            If Not IsNothing(oQuestion) Then
                If Not IsNothing(oQuestion.CurrentAnswer) Then
                    RetStr = oQuestion.CurrentAnswer.BackendName
                Else
                    RetStr = "No answer selected for question """ & QuestionName & """"
                End If
            Else
                RetStr = "Question """ & QuestionName & """ does not exist"
            End If
        End If

        Return RetStr
    End Function

    ''' <summary>
    ''' Looks up the question group by name in the common wrapping groups, then the question within
    ''' it. Each level that is missing returns its own message.
    ''' </summary>
    Protected Overridable Function GetWrappingQuestionCurrentAnswerDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroup As String, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceCommon) Then
            RetStr = "No Wrapping"
        Else
            ' A Nothing result from the group lookup is treated as an unknown group name.
            oQuestionGroup = oBomLookupRoutinesAttributes.ReferenceCommon.WrappingQuestionGroups(QuestionGroup)

            If Not IsNothing(oQuestionGroup) Then
                oQuestion = oQuestionGroup.Questions(QuestionName)

                If Not IsNothing(oQuestion) Then
                    If Not IsNothing(oQuestion.CurrentAnswer) Then
                        RetStr = oQuestion.CurrentAnswer.DisplayName
                    Else
                        RetStr = "No answer selected for question """ & QuestionName & """"
                    End If
                Else
                    RetStr = "Question """ & QuestionName & """ does not exist"
                End If
            Else
                RetStr = "Question Group """ & QuestionGroup & """ does not exist"
            End If
        End If

        Return RetStr
    End Function

    ''' <summary>
    ''' Same as GetWrappingQuestionCurrentAnswerDisplayName, but it returns the answer's
    ''' BackendName.
    ''' </summary>
    Protected Overridable Function GetWrappingQuestionCurrentAnswerBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroup As String, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceCommon) Then
            RetStr = "No Wrapping"
        Else
            oQuestionGroup = oBomLookupRoutinesAttributes.ReferenceCommon.WrappingQuestionGroups(QuestionGroup)

            If Not IsNothing(oQuestionGroup) Then
                oQuestion = oQuestionGroup.Questions(QuestionName)

                If Not IsNothing(oQuestion) Then
                    If Not IsNothing(oQuestion.CurrentAnswer) Then
                        RetStr = oQuestion.CurrentAnswer.BackendName
                    Else
                        RetStr = "No answer selected for question """ & QuestionName & """"
                    End If
                Else
                    RetStr = "Question """ & QuestionName & """ does not exist"
                End If
            Else
                RetStr = "Question Group """ & QuestionGroup & """ does not exist"
            End If
        End If

        Return RetStr
    End Function


    ''' <summary>
    ''' Returns a wrapping question's value in a form that depends on its type. Note the lowercase
    ''' "No wrapping" when ReferenceCommon is Nothing, unlike the two routines above.
    ''' </summary>
    Protected Overridable Function GetWrappingQuestionFloatValue(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionGroup As String, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceCommon) Then
            RetStr = "No wrapping"
        Else
            oQuestionGroup = oBomLookupRoutinesAttributes.ReferenceCommon.WrappingQuestionGroups(QuestionGroup)

            If Not IsNothing(oQuestionGroup) Then
                oQuestion = oQuestionGroup.Questions(QuestionName)

                If Not IsNothing(oQuestion) Then
                    Select Case oQuestion.QuestionType
                        Case QuestionTypes.FreeNumeric
                            Return oQuestion.CurrentFloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)

                        Case QuestionTypes.COMBO
                            If Not oQuestion.CurrentAnswer Is Nothing Then
                                Return oQuestion.CurrentAnswer.FloatValue.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                            End If

                        ' STRING_ENUM returns the answer's StringValue unformatted, so the result
                        ' is not always numeric.
                        Case QuestionTypes.STRING_ENUM
                            If Not oQuestion.CurrentAnswer Is Nothing Then
                                Return oQuestion.CurrentAnswer.StringValue
                            End If
                    End Select
                Else
                    RetStr = "Question """ & QuestionName & """ does not exist"
                End If
            Else
                RetStr = "Question Group """ & QuestionGroup & """ does not exist"
            End If
        End If

        ' For a question of another type, or one with no answer selected, RetStr is still empty,
        ' so an empty string is returned.
        Return RetStr
    End Function

    ''' <summary>
    ''' Reads a question from the windowset's layout questions. "No Layout" is returned only when
    ''' that collection is Nothing, and ReferenceWindowset itself must not be Nothing.
    ''' </summary>
    Protected Overridable Function GetLayoutQuestionCurrentAnswerDisplayName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceWindowset.LayoutQuestions) Then
            RetStr = "No Layout"
        Else
            oQuestion = oBomLookupRoutinesAttributes.ReferenceWindowset.LayoutQuestions(QuestionName)

            If Not IsNothing(oQuestion) Then
                If Not IsNothing(oQuestion.CurrentAnswer) Then
                    RetStr = oQuestion.CurrentAnswer.DisplayName
                Else
                    RetStr = "No answer selected for question """ & QuestionName & """"
                End If
            Else
                RetStr = "Question """ & QuestionName & """ does not exist"
            End If
        End If

        Return RetStr
    End Function

    ''' <summary>
    ''' Same as GetLayoutQuestionCurrentAnswerDisplayName, but it returns the answer's BackendName.
    ''' </summary>
    Protected Overridable Function GetLayoutQuestionCurrentAnswerBackendName(ByVal oBomLookupRoutinesAttributes As BOMLookupRoutineAttributes, ByVal QuestionName As String) As String
        Dim RetStr As String = String.Empty
        Dim oQuestionGroup As QuestionGroup = Nothing
        Dim oQuestion As Question = Nothing

        If IsNothing(oBomLookupRoutinesAttributes.ReferenceWindowset.LayoutQuestions) Then
            RetStr = "No Layout"
        Else
            oQuestion = oBomLookupRoutinesAttributes.ReferenceWindowset.LayoutQuestions(QuestionName)

            If Not IsNothing(oQuestion) Then
                If Not IsNothing(oQuestion.CurrentAnswer) Then
                    RetStr = oQuestion.CurrentAnswer.BackendName
                Else
                    RetStr = "No answer selected for question """ & QuestionName & """"
                End If
            Else
                RetStr = "Question """ & QuestionName & """ does not exist"
            End If
        End If

        Return RetStr
    End Function

End Class
