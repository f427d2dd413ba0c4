' Holds frame helpers for a partial transform class that read and set answers in a unit's question
' groups, plus an override that decides whether base grille filtering runs, and several small
' value types. Synchronise_Frame_Thickness_AcrossUnits copies a jamb thickness answer from a
' sibling door unit under the same parent onto a source unit. The jamb-depth helpers form a chain.
' CalcBaseJambWidth matches base jamb depth to jamb width, then calls
' SetBaseJambIfJambBiggerThanSill, which may narrow base jamb depth through an Attributes lookup
' keyed by sill type and sill depth. Afterwards CalcBaseJambWidth updates the custom overall width
' and calls ManageJambDepth. The helpers keep no state of their own; they act on the answers of
' the Window they are given.
Imports System.Text
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    Private bByPassPerformanceFiltering As Boolean = True

#Region "Frames"
    ''' <summary>
    ''' Copies the sibling door's jamb thickness answer onto the source window, matching on backend
    ''' name without regard to case. Nothing changes if there is no parent, no sibling door, no
    ''' sibling answer name, or no jamb thickness question on the source.
    ''' </summary>
    Private Sub Synchronise_Frame_Thickness_AcrossUnits(ByVal sourcewindow As Window)

        If sourcewindow IsNot Nothing Then
            If sourcewindow.ParentCommon IsNot Nothing Then
                'Find a sibling door unit of the source window
                Dim siblingwindow As Window = Nothing

                ' Scans every window of every windowset under the parent, not only the source's
                ' own windowset. The loop does not stop at the first match, so the last qualifying
                ' door in enumeration order becomes the sibling.
                For Each oWindowset As Windowset In sourcewindow.ParentCommon.WindowSets
                    For Each oWindow As Window In oWindowset.Windows
                        ' Equals decides which window is the source, so the source is never its
                        ' own sibling.
                        If oWindow.Equals(sourcewindow) = False Then
                            ' The empty Case bodies fall through to the sibling assignment below.
                            ' Any other product type hits Continue For, which moves on to the next
                            ' window of the inner loop.
                            Select Case oWindow.ProductType
                                Case ProductTypes.vsaROFrenchDoor
                                Case ProductTypes.vsaFrenchDoor
                                Case ProductTypes.vsaDoubleEntryDoor
                                Case ProductTypes.vsaEntryDoor
                                Case ProductTypes.vsaROPatioDoor
                                Case ProductTypes.vsaDoubleFrenchDoor
                                Case Else
                                    Continue For
                            End Select
                            siblingwindow = oWindow
                        End If
                    Next
                Next

                If siblingwindow IsNot Nothing Then
                    Dim siblingwindowAnswer_backendname As String = CSSharedFunctions.GetAnswerBackendName(siblingwindow, qgFRAME, qFRAME__JAMB_THICKNESS)

                    If siblingwindowAnswer_backendname <> "" Then
                        Dim q As Question = Nothing
                        ' A missing group or question throws here. That exception is swallowed and
                        ' leaves q as Nothing, so the method quietly does nothing.
                        Try
                            q = sourcewindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS)
                        Catch ex As Exception
                        End Try
                        If q IsNot Nothing Then
                            For Each oAnswer As Answer In q.Answers
                                ' The placeholder "UNANSWERED" answer is never copied, even if the
                                ' sibling's backend name is also "Unanswered". The loop keeps
                                ' running after a match, so a later answer with the same name
                                ' would replace the earlier one.
                                Select Case oAnswer.BackendName.ToUpper
                                    Case "UNANSWERED"
                                    Case Else
                                        If oAnswer.BackendName.ToUpper = siblingwindowAnswer_backendname.ToUpper Then
                                            Try
                                                q.CurrentAnswer = oAnswer
                                            Catch ex As Exception
                                            End Try
                                        End If
                                End Select
                            Next
                        End If
                    End If
                End If

            End If

        End If
    End Sub

    <Obsolete("No longer in use.")>
    Private Function GetUnitFiberGlassTexture(ByVal ow As Window) As String
        Dim sReturnValue As String = ""

        If ow IsNot Nothing Then
            If ow.QuestionGroups(Me.qgUNITTYPE) IsNot Nothing Then
                Dim q As Question = ow.QuestionGroups(Me.qgUNITTYPE).Questions("") 'FIBERGLASS TEXTURE
            End If
        End If

        Return sReturnValue
    End Function

    <Obsolete("No longer in use.")>
    Private Function IsQuestionAnswered(ByVal oWindow As Window, ByVal QuestionGroup As String, ByVal Question As String) As Boolean
        Dim bReturnVal As Boolean = False
        Try
            If oWindow.QuestionGroups(QuestionGroup) IsNot Nothing Then
                If oWindow.QuestionGroups(QuestionGroup).Questions(Question) IsNot Nothing Then
                    If oWindow.QuestionGroups(QuestionGroup).Questions(Question).CurrentAnswer IsNot Nothing Then
                        If oWindow.QuestionGroups(QuestionGroup).Questions(Question).CurrentAnswer.BackendName = "Unanswered" Then
                            bReturnVal = False
                        Else
                            If oWindow.QuestionGroups(QuestionGroup).Questions(Question).CurrentAnswer.BackendName.Replace(" ", "") = "" Then
                                bReturnVal = False
                            Else
                                bReturnVal = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Return bReturnVal
    End Function

    <Obsolete("No longer in use.")>
    Private Sub CalcBaseJambWidth(ByVal oW As Window)
        Try

            With oW.QuestionGroups(qgFRAME)
                If .Questions(qFRAME__JAMB_WIDTH) IsNot Nothing Then
                    If .Questions(qFRAME__JAMB_WIDTH).Visible = True Then
                        If .Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName <> "Other (Jamb Extension Included)" Then
                            Dim qJambWidth As Question = .Questions(qFRAME__JAMB_WIDTH)
                            Dim qBaseJambWidth As Question = .Questions(qFRAME__BASE_JAMB_DEPTH)
                            Dim fOriginalBaseJambWidth As Single = qJambWidth.CurrentFloatValue

                            ' Takes the first base jamb depth answer within 0.001 of the jamb
                            ' width. For example, a jamb width of 6.5625 selects an answer stored
                            ' as 6.5625 or 6.5629. If nothing is that close, the current answer is
                            ' left unchanged.
                            For Each oAnswer As Answer In qBaseJambWidth.Answers
                                If System.Math.Abs(fOriginalBaseJambWidth - oAnswer.FloatValue) < 0.001 Then
                                    qBaseJambWidth.CurrentAnswer = oAnswer
                                    Exit For
                                End If
                            Next
                            ' Runs before the custom overall width is refreshed below, so the sill
                            ' check still sees the previous custom overall value.
                            SetBaseJambIfJambBiggerThanSill(oW)

                            Dim qCustomOverallJambWidth As Question = .Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)

                            If .Questions(qFRAME__JAMB_WIDTH).CurrentAnswerBackendName <> "Other (Jamb Extension Included)" Then
                                qCustomOverallJambWidth.CurrentFloatValue = qJambWidth.CurrentAnswer.FloatValue
                            End If

                            Dim qCustomExteriorJambExtensionWidth As Question = .Questions(qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH)
                            ' Forces the exterior extension width to the "Extend all to the
                            ' exterior" answer before ManageJambDepth runs, so that method sees
                            ' this setting.
                            qCustomExteriorJambExtensionWidth.CurrentAnswer = qCustomExteriorJambExtensionWidth.Answers("Extend all to the exterior")

                            ManageJambDepth(oW)
                            Dim qCustomExteriorJambExtensionDepth As Question = .Questions(qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH)
                            Dim qCustomInteriorJambExtensionDepth As Question = .Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH)
                        End If
                    End If
                End If

            End With

        Catch ex As Exception

        End Try
    End Sub

    <Obsolete("No longer in use.")>
    Private Sub SetBaseJambIfJambBiggerThanSill(ByVal ow As Window)
        Dim oFrameGroup As QuestionGroup = ow.QuestionGroups(qgFRAME)
        With oFrameGroup
            If oFrameGroup IsNot Nothing Then
                Dim qSillDepth As Question = .Questions(qFRAME__SILL_DEPTH)
                Dim qSillType As Question = .Questions(qFRAME__SILL_TYPE)

                Dim qBaseJambDepth As Question = .Questions(qFRAME__BASE_JAMB_DEPTH)
                Dim qCustomOverallJambWidth As Question = .Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)
                Dim qCustomInteriorJambExtensionDepth As Question = .Questions(qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH)

                If qCustomOverallJambWidth IsNot Nothing Then
                    Dim CustomOverall As Double = qCustomOverallJambWidth.CurrentFloatValue
                    Dim CustomInteriorExtension As Double = qCustomInteriorJambExtensionDepth.CurrentFloatValue
                    ' Base depth is overall width minus interior extension. For example, 7.25 −
                    ' 0.75 = 6.5. When overall width is zero or less, the base jamb's current
                    ' answer value is used instead.
                    Dim CustomBase As Double = CustomOverall - CustomInteriorExtension

                    If CustomOverall <= 0 AndAlso qBaseJambDepth.CurrentAnswer IsNot Nothing Then
                        CustomBase = qBaseJambDepth.CurrentAnswer.FloatValue
                    End If

                    If qSillDepth IsNot Nothing Then
                        Dim SillHeight As Double = qSillDepth.CurrentFloatValue

                        ' And binds tighter than Or, so the rule is: base > sill, OR (base = sill
                        ' AND base is not one of the four listed values). With a sill of 5.5, a
                        ' base of 6.5 triggers filtering, but a base of exactly 5.5 does not.
                        If qSillType IsNot Nothing AndAlso (qSillType.CurrentAnswerBackendName.ToUpper.Contains("LOW PROFILE") Or qSillType.CurrentAnswerBackendName.ToUpper.Contains("STANDARD")) AndAlso (CustomBase > SillHeight Or CustomBase = SillHeight And Not (CustomBase = 5.5 Or CustomBase = 6.5625 Or CustomBase = 7.25 Or CustomBase = 4.5625)) Then 'HI-DWT-28537 added Base Height check.
                            ' All answers are hidden first. If the query returns no matching rows,
                            ' base jamb depth is left with nothing visible.
                            qBaseJambDepth.HideAllAnswers()

                            Dim OW_SillType As String = qSillType.CurrentAnswerBackendName
                            Dim OW_SillHeight As String = qSillDepth.CurrentAnswerBackendName
                            Dim OW_GroupID As Integer = 389

                            Dim sb As New System.Text.StringBuilder
                            Dim ds As DataTable = Nothing
                            sb.Append("SELECT AttrValue FROM Attributes")
                            sb.Append(" WHERE ")
                            ' Single quotes are doubled so the answer names can sit inside SQL
                            ' string literals.
                            sb.Append("Attr1 = '" & Replace(OW_SillType, "'", "''") & "'")
                            sb.Append(" AND ")
                            sb.Append("Attr2 = '" & Replace(OW_SillHeight, "'", "''") & "'")
                            sb.Append(" AND ")
                            sb.Append("GroupID = " & OW_GroupID)
                            ' Times the query. The counter may be Nothing, hence the guarded Stop.
                            Dim pCounter As ParadigmPerformance = CreateStartPerformanceCounter(ow, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - CalculateFrameHeightBasedOnSill")
                            FillAttributeDataset(sb.ToString, ds)
                            If pCounter IsNot Nothing Then pCounter.Stop()

                            If (ds IsNot Nothing) Then
                                For Each dr As DataRow In ds.Rows
                                    If dr IsNot Nothing Then
                                        For Each oAnswer As Answer In qBaseJambDepth.Answers
                                            ' AttrValue is parsed with the invariant culture and
                                            ' compared by exact float equality. A non-numeric
                                            ' value throws here, and this method has no Try. Each
                                            ' matching row makes its answer current and visible,
                                            ' so with several rows the last match is current while
                                            ' all matches stay visible.
                                            If oAnswer.FloatValue = Single.Parse(dr("AttrValue"), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture) Then
                                                qBaseJambDepth.CurrentAnswer = oAnswer
                                                oAnswer.Visible = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    <Obsolete("Use CSSharedFunctions.IsThisASliderDoor() instead.")>
    Private Function IsThisASliderDoor(ByVal SourceWindow As AWindow) As Boolean
        '''' Summary of this function:
        '''' Find out if this window is a slider door.
        '''' if so, return True; otherwise, return False
        '''' END: Summary of this function

        Dim bIsSliderDoor As Boolean = False

        ' True for exactly three product types. Or evaluates every comparison, which is harmless
        ' here.
        If (SourceWindow.ProductType = ProductTypes.vsaPatioDoor Or _
            SourceWindow.ProductType = ProductTypes.vsaSingleSlider Or _
            SourceWindow.ProductType = ProductTypes.vsaSlidingPatio) Then
            bIsSliderDoor = True
        End If
        Return bIsSliderDoor
    End Function

    <Obsolete("Use CSSharedFunctions.IsThisAHingeDoor() instead.")>
    Private Function IsThisAHingeDoor(ByVal oCommon As VSACommon) As Boolean
        ''''Summary of this function:
        '''' Find out if this unit has any hinge door
        '''' if true, return true; 
        '''' otherwise, return false.
        '''' END Summary of this function

        Dim bIsThisAHingeDoor As Boolean = False

        Try
            If oCommon IsNot Nothing AndAlso oCommon.Windows IsNot Nothing AndAlso oCommon.Windows.Count > 0 Then
                For Each w As Window In oCommon.Windows
                    If w.ProductType = ProductTypes.vsaDoubleEntryDoor _
                    OrElse w.ProductType = ProductTypes.vsaEntryDoor _
                    OrElse w.ProductType = ProductTypes.vsaFrenchDoor _
                    OrElse w.ProductType = ProductTypes.vsaROFrenchDoor _
                    OrElse w.ProductType = ProductTypes.vsaROPatioDoor _
                    OrElse w.ProductType = ProductTypes.vsaUnitWithOperableBottomSash _
                    OrElse w.ProductType = ProductTypes.vsaDoubleFrenchDoor _
                    OrElse w.ProductType = ProductTypes.vsaDoubleROPatioDoor Then
                        bIsThisAHingeDoor = True
                    End If
                Next

            End If
        Catch ex As Exception

        End Try

        Return bIsThisAHingeDoor
    End Function

    <Obsolete("No longer in use.")>
    Public Sub FilterBaseJambDepthForSliders(ByVal ow As Window)
        '''' Summary of this function:
        '''' Find out if this unit has the custom jamb extension.
        '''' if yes, exclude exterior jamb depth that is bigger than custom jamb overrall width
        '''' END Summary of this function

        If ow IsNot Nothing Then
            Dim bIsThisUnitWithBigJambExtension As Boolean = False
            'if this unit Jamb Width = Other (Jamb Extension Included) then

            If ow.QuestionGroups(qgFRAME) IsNot Nothing AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_WIDTH) IsNot Nothing AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_WIDTH).CurrentAnswer IsNot Nothing AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_WIDTH).CurrentAnswer.BackendName = "Other (Jamb Extension Included)" AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH) IsNot Nothing AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswer IsNot Nothing AndAlso
                ow.QuestionGroups(qgFRAME).Questions(qFRAME__OTHER_JAMB_EXTENSION_DEPTH).CurrentAnswer.BackendName = "Custom" Then

                bIsThisUnitWithBigJambExtension = True
            End If

            If bIsThisUnitWithBigJambExtension = True Then
                'Find the biggest base jamb that matches the custom window's overall jamb

                Dim qBaseJambDepth As Question = Nothing
                Dim qCustomOverallJambWidth As Question = Nothing

                If ow.QuestionGroups(qgFRAME).Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH) IsNot Nothing Then
                    qCustomOverallJambWidth = ow.QuestionGroups(qgFRAME).Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)
                End If

                If ow.QuestionGroups(qgFRAME).Questions(qFRAME__BASE_JAMB_DEPTH) IsNot Nothing Then
                    qBaseJambDepth = ow.QuestionGroups(qgFRAME).Questions(qFRAME__BASE_JAMB_DEPTH)
                End If

                If qCustomOverallJambWidth IsNot Nothing And qBaseJambDepth IsNot Nothing Then
                    Dim customoverallwidth As Double = qCustomOverallJambWidth.CurrentFloatValue

                    Dim Tempselectedanswer As Answer = Nothing

                    ' Skipped when one or no answer is visible, since there is nothing to narrow.
                    ' The scan below checks all answers, hidden ones included.
                    If qBaseJambDepth.VisibleAnswerCount > 1 Then
                        For Each oAnswer As Answer In qBaseJambDepth.Answers
                            If oAnswer.BackendName.ToUpper <> "N/A" Then
                                If Tempselectedanswer IsNot Nothing Then
                                    ' Keeps the largest non-"N/A" value not above the custom
                                    ' width. Because the comparison is strict, the first of equal
                                    ' values wins. Example: answers 4.5625, 5.5 and 6.5625 with a
                                    ' custom width of 6 give 5.5. If every value is above the
                                    ' width, nothing changes.
                                    If oAnswer.FloatValue <= customoverallwidth And oAnswer.FloatValue > Tempselectedanswer.FloatValue Then
                                        Tempselectedanswer = oAnswer
                                    End If
                                Else
                                    If oAnswer.FloatValue <= customoverallwidth Then
                                        Tempselectedanswer = oAnswer
                                    End If
                                End If
                            End If
                        Next

                        If Tempselectedanswer IsNot Nothing Then

                            qBaseJambDepth.HideAllAnswers()

                            Dim selectedanswerbackendname As String = Tempselectedanswer.BackendName

                            ' Visibility is set by backend name, so any answer sharing the chosen
                            ' answer's name is shown too.
                            For i As Integer = 0 To qBaseJambDepth.Answers.Count - 1
                                Select Case qBaseJambDepth.Answers(i).BackendName
                                    Case Tempselectedanswer.BackendName
                                        qBaseJambDepth.Answers.SetVisible(True, selectedanswerbackendname)
                                    Case Else
                                        qBaseJambDepth.Answers.SetVisible(False, qBaseJambDepth.Answers(i).BackendName)
                                End Select
                            Next
                        End If

                    End If
                End If

            End If
        End If


    End Sub

    <Obsolete("Use CSSharedFunctions.dec2frac() instead")>
    Private Function dec2frac(ByVal dec As Single, ByVal precision As Single) As String

        ' A converter function to convert a float
        ' value or decimal number to fraction
        ' This function returns "" when it cannot find a ratoional
        ' number for given decimal number

        ''Example :

        ''Input : dec = 0.2502, precision = 0.01
        ' Output : 1/4

        ' Input : dec = 0.2575, precision = 0.0001
        ' Output : 103/400

        ' Input : dec = 3.21, precision = 0.01
        ' Output : 3 21/100

        Dim denom As Integer, gcd As Double, wholenum As Single, num As Decimal, dec1 As Single
        Dim fractout As String = ""

        dec = Math.Abs(dec)

        ' returning the nearest fraction
        ' of the decimal number according
        ' to the given precision
        dec = Math.Round(dec / precision, 0)
        dec = dec * precision

        ' the wholenumber part
        wholenum = Math.Floor(dec)

        ' the decimal part
        dec1 = dec - wholenum

        ' we keep this since this
        ' will be the final fraction in
        ' numerator of the fraction
        num = CDec(dec1)

        If num = 0 Then
            Return wholenum.ToString
        Else

            ' now calculating the denominator
            ' until num reaches an whole number value
            denom = 0
            ' Counts the decimal places of the remainder. For 0.25 the loop runs twice, giving
            ' numerator 25 and denominator 100.
            While (num Mod 1 <> 0)
                num *= 10
                denom += 1
            End While

            ' Calculating the gcd of the
            ' numerator and denominator
            Dim numerator As Double = num
            Dim denominator As Double = 10 ^ denom
            gcd = 0

            Dim i As Integer
            ' Runs up to the denominator and keeps the last common divisor, which is the largest.
            ' For 25/100 that is 25, giving 1/4. For 2575/10000 it is 25, giving 103/400. When i
            ' is 0, Double Mod gives NaN, so that pass never matches. The loop length grows with
            ' 10 to the number of decimal places.
            For i = 0 To denominator
                If numerator Mod i = 0 And denominator Mod i = 0 Then
                    gcd = i
                End If
            Next

            If gcd = 0 Then
                Return ""
            End If

            ' dividing both numerator and
            ' denominator by the gcd to minimize
            ' the values of num and denom
            numerator /= gcd
            denominator /= gcd

            ' constructing the final fraction
            If wholenum = 0 Then
                fractout = numerator.ToString & "/" & denominator.ToString
            Else
                fractout = wholenum.ToString & " " & numerator.ToString & "/" & denominator.ToString
            End If

            ' returning the value to the caller function
            Return fractout
        End If
    End Function

    <Obsolete("Use the function in CS_SharedFunctions instead.")>
    Private Function IsThisASliderDoor(ByVal oCommon As VSACommon) As Boolean
        ''''Summary of this function:
        '''' Find out if this unit has any slider door
        '''' if true, return true; 
        '''' otherwise, return false.
        '''' END Summary of this function

        Dim bIsThisAHingeDoor As Boolean = False

        Try
            If oCommon IsNot Nothing AndAlso oCommon.Windows IsNot Nothing AndAlso oCommon.Windows.Count > 0 Then
                For Each w As Window In oCommon.Windows
                    If w.ProductType = ProductTypes.vsaPatioDoor _
                    OrElse w.ProductType = ProductTypes.vsaSingleSlider _
                    OrElse w.ProductType = ProductTypes.vsaSlidingPatio Then
                        bIsThisAHingeDoor = True
                    End If
                Next

            End If
        Catch ex As Exception

        End Try

        Return bIsThisAHingeDoor
    End Function

#End Region

    ''' <summary>
    ''' Entry door slabs and sidelite slabs skip the base grille filtering. Every other case,
    ''' including a Nothing grille app or window, passes straight to the base class.
    ''' </summary>
    Public Overrides Sub GrilleAppQuestionFiltering(ByVal SourceGA As AGrilleApp)
        Dim bRunBaseFiltering As Boolean = True

        If SourceGA IsNot Nothing AndAlso SourceGA.window IsNot Nothing Then
            Dim oProductType As ProductTypes = SourceGA.window.ProductType
            If oProductType = ProductTypes.vsaEntryDoorSlab OrElse oProductType = ProductTypes.vsaSideliteSlab Then
                bRunBaseFiltering = False
            End If
        End If

        If bRunBaseFiltering Then
            MyBase.GrilleAppQuestionFiltering(SourceGA)
        End If
    End Sub

    ''' <summary>
    ''' Holds brick mould add-ons. Because it is a value type, assignment already copies every
    ''' field; Clone returns that copy boxed as Object.
    ''' </summary>
    Public Structure BrickMouldEnum
        Implements System.ICloneable
        Public Name As String
        Public _WidthAddon As Double
        Public HeightAddon As Double

        Public MinWidthAddon As Double
        Public MinHeightAddon As Double
        Public MaxWidthAddon As Double
        Public MaxHeightAddon As Double

        ''' <summary>
        ''' Wraps the public _WidthAddon field, so writing either one changes the same value.
        ''' </summary>
        Public Property WidthAddon() As Double
            Get
                Return _WidthAddon
            End Get
            Set(ByVal value As Double)
                _WidthAddon = value
            End Set
        End Property

        ''' <summary>
        ''' Name is stored upper-cased, so a Nothing name throws. Height bounds are half the width
        ''' bounds. For example, MinWidthAddon 2 and MaxWidthAddon 3 give MinHeightAddon 1 and
        ''' MaxHeightAddon 1.5. HeightAddon is taken as passed.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal WidthAddon As Double, ByVal HeightAddon As Double, ByVal MinWidthAddon As Double, ByVal MaxWidthAddon As Double)
            Me.Name = Name.ToUpper
            Me.WidthAddon = WidthAddon
            Me.HeightAddon = HeightAddon
            Me.MinWidthAddon = MinWidthAddon
            Me.MinHeightAddon = MinWidthAddon / 2
            Me.MaxWidthAddon = MaxWidthAddon
            Me.MaxHeightAddon = MaxWidthAddon / 2
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Structure

    ''' <summary>
    ''' Plain holder for minimum and maximum width and height as Single values, with no checks that
    ''' min ≤ max.
    ''' </summary>
    Public Structure DecompressedCustomSlabInfo
        Public minWidth As Single
        Public maxWidth As Single
        Public minHeight As Single
        Public maxHeight As Single
    End Structure

    Private Enum DirectSetFilteringMode As Integer
        Regular = 0
        QuickShip = 1
    End Enum

    ''' <summary>
    ''' Each member has an explicit value, so the numeric order (Compact, Economy, Full, SKU)
    ''' differs from the declaration order.
    ''' </summary>
    Private Enum HingeConfigurationEncodingMode As Integer
        Compact = 0
        Full = 10
        Economy = 5
        SKU = 30
    End Enum

    ''' <summary>
    ''' Plain holder pairing a name and description with a count and a Single value.
    ''' </summary>
    Public Structure PerformanceSummary
        Public Description As String
        Public Count As Integer
        Public Name As String
        Public Value As Single
    End Structure

End Class
