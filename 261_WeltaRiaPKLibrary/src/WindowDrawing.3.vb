' Turns a window's configured dimensions and glass answers into named drawing parameters on a
' Parametric object. Drawing_AddDimensionParameters first adds frame size and shape-specific frame
' dimensions chosen by window type. It then looks for a door or sidelite panel group with visible
' questions, and from an answered glass family question it adds panel size, glass shape, stile
' width and prefit. Panel size comes from GetRealGlassSize, which reads either custom size
' questions or a "W X H" size text and adds 2 to each parsed measure.
Imports System
Imports System.Drawing
Imports WeltaRia

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Adds parameters to the Parametric passed in and returns that same object, so callers can
    ''' chain it or ignore the return value.
    ''' </summary>
    Public Function Drawing_AddDimensionParameters(ByVal window As AWindow, ByVal oParametric As Parametric) As Parametric


        ' Curtain walls get no frame width or height parameters; every other product type gets
        ' both, taken straight from the window.
        If window.ProductType <> ProductTypes.CurtainWall Then
            oParametric.AddParameter("Frame Width", window.Width)
            oParametric.AddParameter("Frame Height", window.Height)
        End If

        ' Each window type adds only the frame dimensions its shape needs; Box and any type not
        ' listed add nothing here.
        Select Case window.WindowType
            Case WindowTypes.Box
            Case WindowTypes.DRB, WindowTypes.DLB, WindowTypes.BRB, WindowTypes.ELR
                ' For these types "Frame Short Side" is always added, using 0 when the dimension
                ' is hidden, so the drawing never lacks the parameter.
                If window.Dimensions("Frame Short Side").Visible Then
                    oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                Else
                    oParametric.AddParameter("Frame Short Side", 0)
                End If
            Case WindowTypes.FPT, WindowTypes.FFL
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                oParametric.AddParameter("Frame Head Length", window.Dimensions("Frame Head Length").Value)
            Case WindowTypes.RSH, WindowTypes.RSP
                oParametric.AddParameter("Frame Pitch Offset", window.Dimensions("Frame Pitch Offset").Value)
            Case WindowTypes.TRA
                ' TRA reuses the single pitch offset dimension as the horizontal offset and always
                ' sends 0 for the vertical one.
                oParametric.AddParameter("Frame Horizontal Pitch Offset", window.Dimensions("Frame Pitch Offset").Value)
                oParametric.AddParameter("Frame Vertical Pitch Offset", 0)
            Case WindowTypes.FFM
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
            Case WindowTypes.FTC, WindowTypes.FTF
                oParametric.AddParameter("Frame Radius", window.Dimensions("Frame Radius").Value)
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                ' The radius point offset is optional: it is added only when the dimension exists
                ' and its value is above 0.
                If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
                    If window.Dimensions("Frame Radius Point Offset").Value > 0 Then
                        oParametric.AddParameter("Radius Point Offset", window.Dimensions("Frame Radius Point Offset").Value)
                    End If
                End If
            Case WindowTypes.CTF, WindowTypes.FTR, WindowTypes.FTA, WindowTypes.HorizontalOval
                oParametric.AddParameter("Frame Radius", window.Dimensions("Frame Radius").Value)
            Case WindowTypes.FFF, WindowTypes.FLF
                oParametric.AddParameter("Frame Radius", window.Dimensions("Frame Radius").Value)
                oParametric.AddParameter("Frame X-Axis", window.Dimensions("Frame X-Axis").Value)
                oParametric.AddParameter("Frame Y-Axis", window.Dimensions("Frame Y-Axis").Value)
            Case WindowTypes.TST, WindowTypes.TTT
                ' TST takes its short side from the radius point offset dimension, while TTT uses
                ' the real short side dimension.
                If window.WindowType = WindowTypes.TST Then
                    oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Radius Point Offset").Value)
                Else
                    oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                End If

                oParametric.AddParameter("Frame Minor Radius", window.Dimensions("Frame Minor Radius").Value)
                oParametric.AddParameter("Frame Major Radius", window.Dimensions("Frame Major Radius").Value)
            Case WindowTypes.SQT, WindowTypes.BowBox
                ' As with TST, SQT and BowBox feed the radius point offset dimension into the
                ' "Frame Short Side" parameter.
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Radius Point Offset").Value)
                oParametric.AddParameter("Frame Minor Radius", window.Dimensions("Frame Minor Radius").Value)
                oParametric.AddParameter("Frame Major Radius", window.Dimensions("Frame Major Radius").Value)
            Case WindowTypes.EQL
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                oParametric.AddParameter("Frame Minor Radius", window.Dimensions("Frame Minor Radius").Value)
                oParametric.AddParameter("Frame Major Radius", window.Dimensions("Frame Major Radius").Value)
            Case WindowTypes.TPL, WindowTypes.FSL, WindowTypes.LRH
                oParametric.AddParameter("Frame Short Side", window.Dimensions("Frame Short Side").Value)
                oParametric.AddParameter("Frame Radius", window.Dimensions("Frame Radius").Value)
            Case WindowTypes.CTR, WindowTypes.CTA
                oParametric.AddParameter("Frame Minor Radius", window.Dimensions("Frame Minor Radius").Value)
                oParametric.AddParameter("Frame Major Radius", window.Dimensions("Frame Major Radius").Value)
            Case Else
                'do nothing
        End Select

        ' Door Panel is checked before Sidelite Panel, so when both groups have visible questions
        ' the door panel's glass is used.
        Dim oGlassSize As Question
        Dim posQG As QuestionGroup = Nothing
        Dim oHorsize As Question

        If Not window.QuestionGroups("Door Panel") Is Nothing AndAlso window.QuestionGroups("Door Panel").HasVisibleQuestions Then

            posQG = window.QuestionGroups("Door Panel")

            oGlassSize = window.QuestionGroups("Door Panel").Questions("Glass Size")

            ' oHorsize is left as Nothing, which is what lets GetRealGlassSize run further down.
            oHorsize = Nothing
        ElseIf Not window.QuestionGroups("Sidelite Panel") Is Nothing AndAlso window.QuestionGroups("Sidelite Panel").HasVisibleQuestions Then

            posQG = window.QuestionGroups("Sidelite Panel")

            oGlassSize = window.QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Size")
        End If

        Dim oCustomGlassFamily As Question

        Dim oGlassWidth As Single
        Dim oGlassHeight As Single

        Dim glassSize As PointF

        ' Glass parameters need both a panel group and its glass size question; without either,
        ' only frame parameters are returned.
        If Not posQG Is Nothing AndAlso Not oGlassSize Is Nothing Then
            For Each oCustomGlassFamily In posQG.Questions
                ' Only a visible question whose backend name contains "Glass Family" can drive the
                ' glass parameters.
                If oCustomGlassFamily.BackendName.Contains("Glass Family") AndAlso oCustomGlassFamily.Visible Then
                    ' The family answer is upper-cased before comparing with "UNANSWERED", but the
                    ' size answer is compared as is with "Unanswered".
                    If oCustomGlassFamily.CurrentAnswerBackendName.ToUpper <> "UNANSWERED" AndAlso oGlassSize.CurrentAnswerBackendName <> "Unanswered" Then

                        ' The commodity flag depends on a case-sensitive match of "Standard" in
                        ' the family answer.
                        If oCustomGlassFamily.CurrentAnswerBackendName.Contains("Standard") Then
                            oParametric.AddParameter("Is Commodity", "True")
                        End If

                        ' Product types not listed get no "Glass Num Wide" parameter at all.
                        Select Case window.ProductType
                            Case ProductTypes.Bay, ProductTypes.Bow, ProductTypes.Special
                                oParametric.AddParameter("Glass Num Wide", 2)
                            Case ProductTypes.Slider, ProductTypes.Sidelite, ProductTypes.DoubleHung
                                oParametric.AddParameter("Glass Num Wide", 1)
                            Case ProductTypes.EnTrimmer
                                oParametric.AddParameter("Glass Num Wide", 4)
                            Case ProductTypes.Trimmer
                                oParametric.AddParameter("Glass Num Wide", 3)
                            Case Else
                                'do nothing.
                        End Select

                        Dim oGlassFamily As String = oGlassSize.CurrentAnswerBackendName
                        Dim dWidth As Single = 0
                        Dim dHeight As Single = 0

                        If oHorsize Is Nothing Then
                            ' Parses the raw size answer into width and height, each already
                            ' increased by 2; see GetRealGlassSize.
                            glassSize = GetRealGlassSize(oGlassFamily, window)
                        End If

                        dWidth = glassSize.X
                        dHeight = glassSize.Y

                        ' Shapes are tested in order MOON, OVAL, ROUNDTOP, CAMBERTOP, SCROLLTOP,
                        ' and the first match wins. A half moon uses a fixed 24 by 12 panel and
                        ' ignores the parsed size.
                        If oGlassSize.CurrentAnswerBackendName.ToUpper.Contains("MOON") Then

                            oGlassWidth = 24
                            oGlassHeight = 12

                            oParametric.AddParameter("Panel Width", oGlassWidth)
                            oParametric.AddParameter("Panel Height", oGlassHeight)
                            oParametric.AddParameter("Glass Shape", "Half Round")
                            ' Stile width centres the panel: half the window width minus half the
                            ' panel width. For a 36 wide window and a 24 panel that is 18 - 12 =
                            ' 6.
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2) - CSng(oGlassWidth / 2))
                            oParametric.AddParameter("Panel Prefit", 2)

                        ElseIf oGlassSize.CurrentAnswerBackendName.ToUpper.Contains("OVAL") Then

                            oParametric.AddParameter("Glass Shape", "Full Oval")
                            oParametric.AddParameter("Panel Width", dWidth)
                            oParametric.AddParameter("Panel Height", dHeight)
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2) - CSng(dWidth / 2))
                            oParametric.AddParameter("Panel Prefit", 2)
                            ' The oval shape also copies the frame minor and major radius
                            ' dimensions into the parameters.
                            oParametric.AddParameter("Frame Minor Radius", window.Dimensions("Frame Minor Radius").Value)

                            oParametric.AddParameter("Frame Major Radius", window.Dimensions("Frame Major Radius").Value)

                        ElseIf oGlassSize.CurrentAnswerBackendName.ToUpper.Replace(" ", "").Contains("ROUNDTOP") Then

                            ' Spaces are removed before the match, so both "ROUND TOP" and
                            ' "ROUNDTOP" select this shape.
                            oParametric.AddParameter("Glass Shape", "Round Top")
                            oParametric.AddParameter("Panel Width", dWidth)
                            oParametric.AddParameter("Panel Height", dHeight)
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2) - CSng(dWidth / 2))
                            oParametric.AddParameter("Panel Prefit", 2)

                        ElseIf oGlassSize.CurrentAnswerBackendName.ToUpper.Replace(" ", "").Contains("CAMBERTOP") Then

                            oParametric.AddParameter("Glass Shape", "Camber Top")
                            oParametric.AddParameter("Panel Width", dWidth)
                            oParametric.AddParameter("Panel Height", dHeight)
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2) - CSng(dWidth / 2))
                            oParametric.AddParameter("Panel Prefit", 2)

                        ElseIf oGlassSize.CurrentAnswerBackendName.ToUpper.Replace(" ", "").Contains("SCROLLTOP") Then

                            oParametric.AddParameter("Glass Shape", "Scroll Top")
                            oParametric.AddParameter("Panel Width", dWidth)
                            oParametric.AddParameter("Panel Height", dHeight)
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2) - CSng(dWidth / 2))
                            oParametric.AddParameter("Panel Prefit", 2)

                        Else

                            ' Any other size text is drawn as a rectangle using the parsed width
                            ' and height.
                            Dim dGlassWidth As Single = dWidth
                            Dim dGlassHeight As Single = dHeight

                            Dim oWidth As Single = dWidth
                            Dim oHeight As Single = dHeight

                            oParametric.AddParameter("Panel Width", dGlassWidth)
                            oParametric.AddParameter("Panel Height", dGlassHeight)
                            oParametric.AddParameter("Glass Shape", "Rectangle")
                            ' Same centring as above. With a 36 wide window and a 24.5 panel the
                            ' stile is 18 - 12.25 = 5.75.
                            oParametric.AddParameter("Stile Width", CSng(window.Width / 2 - CSng(dGlassWidth / 2)))
                            oParametric.AddParameter("Panel Prefit", 2)

                        End If

                        ' Only the first answered glass family question is used; later ones are
                        ' skipped.
                        Exit For

                    End If

                End If

            Next
        End If

        Return oParametric

    End Function

    ''' <summary>
    ''' Returns width and height as a PointF. Each value is 1 unless it is read from custom
    ''' questions or parsed text, and a value that is read gets 2 added to it.
    ''' </summary>
    Private Function GetRealGlassSize(ByVal oGlassSize As String, ByRef window As Window) As PointF

        Dim oWidth As Double = 1
        Dim oHeight As Double = 1

        Try
            ' Upper-casing lets the suffix removal and the " X " split match whatever case the
            ' answer text uses.
            oGlassSize = oGlassSize.ToUpper

            ' When calculating values for the glass height or width; Ignore any special rule conditions such as "Left Arch/Right Arch/Extended Arch/Left/Right"
            ' the condition would sometimes be appended to the string triggering incorrect reading of glass size.
            oGlassSize = Replace(oGlassSize, " Round Top".ToUpper, "")
            ' Removes shape and side words that may follow the size. Longer phrases such as " Half
            ' moon triple glazed" come before " Half Moon", so the whole phrase is removed instead
            ' of leaving part of it.
            oGlassSize = Replace(oGlassSize, " With Top Flower".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Left Arch".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Left/Right Arch".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Right Arch".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Right".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Left/Right".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Left".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " - OVAL".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Half moon triple glazed".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Half Moon Beveled".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Half Moon".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Camber Top".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Scroll Top".ToUpper, "")
            oGlassSize = Replace(oGlassSize, " Extended Arch".ToUpper, "")


            ' Custom sizes come from numeric questions, not from the answer text.
            If oGlassSize.ToUpper.Contains("CUSTOM") Then ' Make condition Universal
                If window Is Nothing Then GoTo Finished
                ' Sidelites read the sidelite custom questions. Every other product type except
                ' plain Window reads the door custom questions.
                If window.ProductType = ProductTypes.Sidelite Then
                    Dim qgOHKCustomSidelites As QuestionGroup = window.QuestionGroups("Sidelite Panel")
                    If qgOHKCustomSidelites Is Nothing Then GoTo Finished
                    Dim qCustomWidth As Question = qgOHKCustomSidelites.Questions("Sidelite Custom Glass Size")
                    Dim qCustomHeight As Question = qgOHKCustomSidelites.Questions("Sidelite Custom Glass Height")
                    If Not qCustomWidth Is Nothing AndAlso qCustomWidth.CurrentFloatValue > 0 Then
                        ' Zero or negative custom values leave the default of 1 unchanged, with no
                        ' 2 added.
                        oWidth = qCustomWidth.CurrentFloatValue + 2
                    End If
                    If Not qCustomHeight Is Nothing AndAlso qCustomHeight.CurrentFloatValue > 0 Then
                        oHeight = qCustomHeight.CurrentFloatValue + 2
                    End If
                Else
                    ' A plain Window product with a custom answer returns 1 by 1.
                    If window.ProductType = ProductTypes.Window Then GoTo Finished
                    Dim qgWindowDoors As QuestionGroup = window.QuestionGroups("Door Panel")
                    If qgWindowDoors Is Nothing Then GoTo Finished
                    Dim qCustomWidth As Question = qgWindowDoors.Questions("Custom Door Glass Size")
                    Dim qCustomHeight As Question = qgWindowDoors.Questions("Custom Door Glass Height")
                    If Not qCustomWidth Is Nothing AndAlso qCustomWidth.CurrentFloatValue > 0 Then
                        oWidth = qCustomWidth.CurrentFloatValue + 2
                    End If
                    If Not qCustomHeight Is Nothing AndAlso qCustomHeight.CurrentFloatValue > 0 Then
                        oHeight = qCustomHeight.CurrentFloatValue + 2
                    End If
                End If
            Else

                ' Text without " X " is not parsed, so both values stay 1.
                If oGlassSize.Contains(" X ") Then
                    Dim rgWidthSize() As String
                    rgWidthSize = Split(oGlassSize, " X ")

                    Dim rg1Size() As String

                    ' The width part is either a whole number ("22") or a whole number and a
                    ' fraction ("22 1/2").
                    rg1Size = Split(rgWidthSize(0).Trim, " ")
                    ' XY SIZE.

                    If UBound(rg1Size) = 0 Then
                        oWidth = Val(rg1Size(0))
                    End If

                    If UBound(rg1Size) > 0 Then
                        Dim rgSW1FrSize() As String
                        rgSW1FrSize = Split(rg1Size(1).Trim, "/")

                        Dim dWFN As String, dWFD As String
                        dWFN = rgSW1FrSize(0)
                        dWFD = rgSW1FrSize(1)

                        ' Example: "22 1/2 X 64" gives 22 + 1/2 = 22.5, and the next line makes it
                        ' 24.5.
                        oWidth = Val(rg1Size(0)) + Val(dWFN) / Val(dWFD)
                    End If
                    oWidth = oWidth + 2

                End If

                ' The height comes from the text after the first " X ". In the example "64"
                ' becomes 64 and then 66.
                If oGlassSize.Contains(" X ") Then
                    Dim rgHeightSize() As String
                    rgHeightSize = Split(oGlassSize, " X ")

                    Dim rg2Size() As String
                    ' Only the first two space-separated pieces of the height part are read; any
                    ' words after them are ignored.
                    rg2Size = Split(rgHeightSize(1).Trim, " ")

                    If UBound(rg2Size) = 0 Then
                        oHeight = Val(rg2Size(0))
                    End If

                    If UBound(rg2Size) > 0 Then
                        Dim rgSW1FrSize() As String
                        rgSW1FrSize = Split(rg2Size(1).Trim, "/")

                        Dim sw1FN As String, sw1FD As String
                        sw1FN = rgSW1FrSize(0)
                        sw1FD = rgSW1FrSize(1)
                        ' Val reads only the leading digits of each piece, and text with no
                        ' leading digits gives 0.
                        oHeight = Val(rg2Size(0)) + Val(sw1FN) / Val(sw1FD)
                    End If
                    oHeight = oHeight + 2
                End If
            End If
' Early exits jump here still inside the Try and return whatever values were set up to that point.
Finished:
        Catch ex As Exception
        End Try
        ' Any exception in parsing is caught and discarded, so the values set before the throw, or
        ' the default of 1, are returned as Single.
        Return New PointF(CType(oWidth, Single), CType(oHeight, Single))
    End Function

End Class 'WindowDrawing
