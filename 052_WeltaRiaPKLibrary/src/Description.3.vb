' Builds the short, human-readable description of a window set: a series label, optional shape,
' door operation and display name, followed by the overall size line. The first loop reads series,
' branding, client group and slider call-size data from the windows. The series text then goes
' through client-group attribute substitutions, series-specific overrides and French translation.
' A size line is built from the overall frame dimensions, or from the slider call label, plus
' per-window sizes for multi-window sets. Everything is assembled according to SliderMode and
' DescriptionMode, and the same attribute substitutions run a second time over the finished text.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Public Class Description


    Inherits GeneratedScript_Description

#Region "Private Constant"

#End Region


#Region "Short Description Methods"
    ''' <summary>
    ''' Returns the series line and the size line joined by vbNewLine. SliderMode drops the
    ''' operation and display name and keeps only the series and size lines. DescriptionMode other
    ''' than CompleteUnit or FrameOnly omits the size line; all text follows TranslateTo.
    ''' </summary>
    Private Function GenerateShortDescription_Name_and_Series(ByVal ocommon As VSACommon, _
                                                              ByVal ows As Windowset, _
                                                              Optional ByVal SliderMode As Boolean = False, _
                                                              Optional ByVal DescriptionMode As HingeDescriptionType = HingeDescriptionType.CompleteUnit) As String

        Dim dict_bypass As Dictionary(Of String, String)
        Dim bSyvalixStandardAXI As Boolean
        Dim sCustomHouseCode As String
        Dim sAttr As String
        Dim dtAttr As DataTable

        Dim sShortDescription As String = ""
        Dim sMainPanelDescription As String = ""
        Dim sTransom As String = ""
        Dim s_series As String = ""
        Dim sMainPanelTDLMaterial As String = ""
        Dim sOperation As String = ""
        Dim sProductBranding As String = ""
        Dim sShapeDisplay As String = ""
        Dim sDisplayName As String = ""
        Dim s_overall_width_height As String = ""
        Dim sTempCallLabel As String = ""
        Dim s_series_override As String = ""
        Dim s_width_height As String

        s_series = ocommon.Series
        Dim iCount As Integer = 0

        Dim sName As String = ""
        Dim sCallSize As String = ""
        Dim sClientGroup As String = ""

        Dim owin As Window
        Dim sProductBackendSeriesName As String
        Dim bCustomHeight As Boolean
        Dim bCustomWidth As Boolean

        ' Each pass overwrites branding, series, display name, client group and name, so the last
        ' window supplies the values used below. sCallSize is never reset here, so it keeps
        ' whatever the last slider window with a custom dimension built.
        For Each owin In ows.Windows
            sProductBranding = GetCurrentAnswerDisplayName(owin, qgUNITTYPE, "Product Branding")
            s_series = owin.CurrentTemplates.SeriesBackendName
            sDisplayName = ows.DisplayName
            sClientGroup = CSSharedFunctions.GetClientGroup(owin)
            sName = ows.Name
            ' The brand-name swap runs before sProductBackendSeriesName is captured, so later
            ' comparisons and prefixes use the swapped names.
            s_series = s_series.Replace("Gold Entranceways", "Structura").Replace("Platinum Entranceways", "Sophistica")
            sProductBackendSeriesName = s_series

            ' s_series_override is filled only in SliderMode, so the Select/Prima substitutions
            ' further down never fire otherwise.
            If SliderMode = True Then
                s_series_override = GenerateDescription_Generic("Garden", owin)
            End If

            ' For window products with a visible, answered Transom Frame Material, that answer
            ' replaces the series text. The backend series is then prefixed unless the answer
            ' already contains it: answer "X" with backend "Structura" gives "Structura X".
            If ows.BaseProductType = WeltaRia.ProductTypes.Window AndAlso Not owin.QuestionGroups(qgFRAME) Is Nothing Then
                If Not owin.QuestionGroups(qgFRAME).Questions("Transom Frame Material") Is Nothing AndAlso owin.QuestionGroups(qgFRAME).Questions("Transom Frame Material").Visible AndAlso Not owin.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer Is Nothing Then
                    If TranslateTo = DescriptionLanguage.French Then
                        s_series = TranslateValuetoFrench_Answer(owin.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer.DisplayName)
                    Else
                        s_series = owin.QuestionGroups(qgFRAME).Questions("Transom Frame Material").CurrentAnswer.DisplayName
                    End If
                End If
                ' This prefix check also runs when no transom answer was taken; the series then
                ' already contains the backend name and is left unchanged.
                If Not s_series.Contains(sProductBackendSeriesName) Then
                    s_series = sProductBackendSeriesName & " " & s_series
                End If
            End If

            Try
                If owin.ProductType = WeltaRia.ProductTypes.SingleSlider Or owin.ProductType = WeltaRia.ProductTypes.DoubleSlider Or owin.ProductType = WeltaRia.ProductTypes.TripleSlider Then
                    sTempCallLabel = GenerateDescriptionSliderCallSize(owin)
                    bCustomHeight = False
                    bCustomWidth = False

                    ' Width counts as custom only when the whole answer, upper-cased and stripped
                    ' of spaces, equals "CUSTOM". Height only needs to contain it, so "Custom
                    ' Height" qualifies for height but would not for width.
                    If Not owin.Dimensions("Call Width") Is Nothing AndAlso Not owin.Dimensions("Call Width").CurrentAnswer Is Nothing AndAlso owin.Dimensions("Call Width").CurrentAnswerBackendName.ToUpper().Replace(" ", "") = "CUSTOM" Then
                        bCustomWidth = True
                    End If

                    If Not owin.Dimensions("Call Height") Is Nothing AndAlso Not owin.Dimensions("Call Height").CurrentAnswer Is Nothing AndAlso owin.Dimensions("Call Height").CurrentAnswerBackendName.ToUpper().Replace(" ", "").Contains("CUSTOM") Then
                        bCustomHeight = True
                    End If

                    ' English with both custom: " (Custom " + "Width" + " and " + "Height" + ")"
                    ' gives " (Custom Width and Height)". French gives " (Largeur et Hauteur sur
                    ' mesure)".
                    If bCustomHeight Or bCustomWidth Then
                        sCallSize = " ("
                        If TranslateTo = DescriptionLanguage.French Then
                            If bCustomWidth Then
                                sCallSize = sCallSize & "Largeur"
                            End If
                            If bCustomHeight Then
                                If bCustomWidth Then
                                    sCallSize = sCallSize & " et "
                                End If
                                sCallSize = sCallSize & "Hauteur"
                            End If
                            sCallSize = sCallSize & " sur mesure)"
                        Else
                            sCallSize = " (Custom "
                            If bCustomWidth Then
                                sCallSize = sCallSize & "Width"
                            End If
                            If bCustomHeight Then
                                If bCustomWidth Then
                                    sCallSize = sCallSize & " and "
                                End If
                                sCallSize = sCallSize & "Height"
                            End If
                            sCallSize = sCallSize & ")"
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        Next

        ' Single quotes in the client group are doubled so the value stays inside the SQL string
        ' literal; rows come from attribute group 143 for that client group and the Replacement
        ' type.
        sAttr = "select attr1,attrvalue from attributes where groupid = 143 and attr2 = '" & Replace(sClientGroup, "'", "''") & "' and attr3 = 'Replacement'"
        dtAttr = Nothing
        ' dtAttr is used by the first substitution pass below and is reloaded with the same query
        ' before the second pass.
        FillAttributeDataset(sAttr, dtAttr)
        bSyvalixStandardAXI = False


        ' Series 6 skips both replacement passes for the HOME group, and for SYVALIX when the
        ' branding is Standard.
        If ows.SeriesID = 6 And sClientGroup = "HOME" Then
            bSyvalixStandardAXI = True
        End If


        If ows.SeriesID = 6 And sClientGroup = "SYVALIX" And sProductBranding.ToUpper() = "STANDARD" Then
            bSyvalixStandardAXI = True
        End If

        dict_bypass = New System.Collections.Generic.Dictionary(Of String, String)


        ' With an empty client ID the bypass dictionary stays empty, so every attribute row is
        ' applied.
        sCustomHouseCode = GetClientID()
        If sCustomHouseCode <> "" Then
            ProductTreeFilter_LoadBypassDictionnary(sCustomHouseCode, dict_bypass)
        End If

        If bSyvalixStandardAXI = False Then
            ' A row is skipped only when the bypass dictionary maps its attr1 to exactly its
            ' attrvalue. Otherwise attrvalue is turned back into attr1 in sName, while attr1 is
            ' turned into attrvalue in the series text.
            For Each oRow As DataRow In dtAttr.Rows
                If Not oRow Is Nothing Then
                    Dim RowIsValid As Boolean = False
                    If dict_bypass.ContainsKey(oRow(0).ToString()) Then

                        If dict_bypass(oRow(0).ToString()) = oRow(1).ToString() Then
                            RowIsValid = True
                        End If
                    End If
                    If RowIsValid = False Then
                        sName = sName.Replace(oRow(1), oRow(0))

                        s_series = s_series.Replace(oRow(0), oRow(1))


                    End If

                End If
            Next

        End If

        ' For series 19 or 24 with Nuance branding, the whole series text is replaced, discarding
        ' any substitutions made above.
        If ows.SeriesID = 19 And sProductBranding.ToUpper() = "NUANCE" Then
            If TranslateTo = DescriptionLanguage.French Then
                s_series = "Nuance Hybride"
            Else
                s_series = "Nuance Hybrid"
            End If
        ElseIf ows.SeriesID = 24 And sProductBranding.ToUpper() = "NUANCE" Then
            If TranslateTo = DescriptionLanguage.French Then
                s_series = "Nuance Hybride"
            Else
                s_series = "Nuance Hybrid"
            End If
        End If

        If TranslateTo = DescriptionLanguage.French Then
            sName = TranslateValuetoFrench_WindowSets(sName, 2)
            sDisplayName = TranslateValuetoFrench_WindowSets(sDisplayName, 3)
        End If

        ' Series 6 swaps "Select" for the slider override, and series 2 and 23 swap "Prima", only
        ' when an override was found in SliderMode.
        If ows.SeriesID = 6 AndAlso s_series_override <> "" Then
            s_series = s_series.Replace("Select", s_series_override)
        End If

        If ows.SeriesID = 2 Or ows.SeriesID = 23 Then
            If s_series_override <> "" Then
                s_series = s_series.Replace("Prima", s_series_override)
            End If

        End If


        ' In SliderMode the window-set name stands in as the display name.
        If SliderMode = True Then
            sDisplayName = sName
        End If

        'set the overall width and height
        s_width_height = ""
        ' Dimensions are rendered as fractions in steps of 0.015625 (1/64) followed by an inch
        ' mark. The "x " separator is appended even when the width dimension is absent.
        If Not ows.Dimensions("Overall Frame Width") Is Nothing Then
            Dim dblWidth_orig As Single = 0.0
            dblWidth_orig = ows.Dimensions("Overall Frame Width").Value
            s_overall_width_height = GeneralMath.ConvertDecimalToFraction(dblWidth_orig, 0.015625) & """"
        End If
        s_overall_width_height = s_overall_width_height & "x "
        If Not ows.Dimensions("Overall Frame Height") Is Nothing Then

            Dim dblheight_orig As Single = 0.0
            dblheight_orig = ows.Dimensions("Overall Frame Height").Value
            s_overall_width_height = s_overall_width_height & GeneralMath.ConvertDecimalToFraction(dblheight_orig, 0.015625) & """"

        End If

        ' Short side, head length and pitch offset are each appended with a ", " separator and a
        ' language-specific label only when the window set has that dimension.
        If Not ows.Dimensions("Overall Frame Short Side") Is Nothing Then

            If TranslateTo = DescriptionLanguage.English Then
                s_overall_width_height = s_overall_width_height & ", " & "Short Side: "
            Else
                s_overall_width_height = s_overall_width_height & ", " & "Côté Court: "
            End If
            Dim dblShortSide As Single = ows.Dimensions("Overall Frame Short Side").Value
            s_overall_width_height = s_overall_width_height & GeneralMath.ConvertDecimalToFraction(dblShortSide, 0.015625) & """"

        End If

        If Not ows.Dimensions("Overall Frame Head Length") Is Nothing Then

            If TranslateTo = DescriptionLanguage.English Then
                s_overall_width_height = s_overall_width_height & ", " & "Head Length: "
            Else
                s_overall_width_height = s_overall_width_height & ", " & "Largeur Tête: "
            End If
            Dim dblHeadlength As Single = ows.Dimensions("Overall Frame Head Length").Value
            s_overall_width_height = s_overall_width_height & GeneralMath.ConvertDecimalToFraction(dblHeadlength, 0.015625) & """"

        End If

        If Not ows.Dimensions("Overall Frame Pitch Offset") Is Nothing Then

            If TranslateTo = DescriptionLanguage.English Then
                s_overall_width_height = s_overall_width_height & ", " & "Pitch Offset: "
            Else
                s_overall_width_height = s_overall_width_height & ", " & "Distance du Cadre: "
            End If
            Dim dblPitchOffset As Single = ows.Dimensions("Overall Frame Pitch Offset").Value
            s_overall_width_height = s_overall_width_height & GeneralMath.ConvertDecimalToFraction(dblPitchOffset, 0.015625) & """"

        End If

        ' A custom call size replaces the whole overall-dimension text with the slider call label
        ' plus the custom suffix. Without one, only SliderMode substitutes a non-empty call label.
        If sCallSize <> "" Then
            s_overall_width_height = sTempCallLabel
            s_overall_width_height = s_overall_width_height & sCallSize

        Else
            If SliderMode = True Then
                If sTempCallLabel <> "" Then
                    s_overall_width_height = sTempCallLabel
                End If

            End If
        End If

        ' Multi-window window products get a second line listing each window's frame size,
        ' separated by ", ". sHigherCount ends up holding the last window's size.
        If ows.BaseProductType = WeltaRia.ProductTypes.Window AndAlso ows.Windows.Count > 1 Then

            Dim sTotalWindowCount As String = ""
            Dim single_width_height As String = ""
            Dim iTotalWindowCount As Integer = 0


            s_overall_width_height = s_overall_width_height & vbNewLine

            Dim sHigherSize As String = ""
            Dim sHigherCount As String = ""

            For Each o_window As Window In ows.Windows

                single_width_height = ""

                If Not o_window.Dimensions("Frame Width") Is Nothing Then

                    Dim dblWidth_orig As Single = 0.0
                    dblWidth_orig = o_window.Dimensions("Frame Width").Value

                    single_width_height = GeneralMath.ConvertDecimalToFraction(dblWidth_orig, 0.015625) & """"

                End If

                single_width_height = single_width_height & "x "

                If Not o_window.Dimensions("Frame Height") Is Nothing Then

                    Dim dblheight_orig As Single = 0.0
                    dblheight_orig = o_window.Dimensions("Frame Height").Value

                    single_width_height = single_width_height & GeneralMath.ConvertDecimalToFraction(dblheight_orig, 0.015625) & """"

                End If
                iTotalWindowCount = iTotalWindowCount + 1
                If iTotalWindowCount > 1 Then
                    sHigherSize = sHigherSize & ", "
                End If
                sHigherSize = sHigherSize & single_width_height
                sHigherCount = single_width_height

            Next
            ' Removing every occurrence of the last size, plus spaces and commas, leaves nothing
            ' when all windows match. Three windows of the same size then print as "3 x " followed
            ' by that size instead of the list.
            If sHigherSize.Replace(sHigherCount, "").Replace(" ", "").Replace(",", "") <> "" Then
                s_overall_width_height = s_overall_width_height & sHigherSize
            Else
                s_overall_width_height = s_overall_width_height & CStr(iTotalWindowCount) & " x " & sHigherCount
            End If
        End If

        'get the operation for the hinge door
        sOperation = getDoorSwingOperation(ocommon)

        ' The main panel's slab material is prefixed to the door operation. Slab "A" and operation
        ' "B" give "A B ", and the trailing space separates it from the display name.
        Dim oMain As Window = GetMainPanel(ows)
        Dim sMainTDL As String = ""

        If Not oMain Is Nothing Then
            sMainTDL = CSSharedFunctions.GetAnswerDisplayName(oMain, qgUNITTYPE, "Slab Material")
            If TranslateTo = DescriptionLanguage.French Then
                sMainTDL = TranslateValuetoFrench_Answer(sMainTDL)
            End If

        End If

        If TranslateTo = DescriptionLanguage.French Then
            sOperation = TranslateValuetoFrench_Answer(sOperation)
        End If
        If sOperation.Length > 0 Then
            sOperation = sOperation & " "
        End If

        If sMainTDL.Length > 0 Then
            sOperation = sMainTDL & " " & sOperation
        End If

        ' Each window in turn rewrites "Transom" in the series as Sidelite, Toplite or Direct-Set.
        ' Once replaced, the word is gone, so the first window hitting a replacing branch decides.
        ' In English a toplite leaves "Transom" unchanged.
        If ows.BaseProductType = WeltaRia.ProductTypes.Window Then

            For Each o_window As Window In ows.Windows
                If CSSharedFunctions.IsDirectSetMulledAsSidelite(o_window) Then

                    If TranslateTo = DescriptionLanguage.French Then

                        s_series = s_series.Replace("Transom", "Latéral")

                    Else
                        s_series = s_series.Replace("Transom", "Sidelite")
                    End If

                ElseIf CSSharedFunctions.IsDirectSetMulledAsToplite(o_window) Then
                    If TranslateTo = DescriptionLanguage.French Then

                        s_series = s_series.Replace("Transom", "Imposte")
                    End If

                Else
                    If TranslateTo = DescriptionLanguage.French Then
                        s_series = s_series.Replace("Transom", "Verre Plein")
                    Else
                        s_series = s_series.Replace("Transom", "Direct-Set")
                    End If


                End If
            Next

            ' Window products always show "Transom" as display name and drop the operation built
            ' above.
            sDisplayName = "Transom"
            sOperation = ""


            ' Non-rectangular shapes use an override display value when one is configured,
            ' otherwise the enum name of the shape.
            If ows.Shape <> WeltaRia.WindowTypes.Rectangle Then
                sShapeDisplay = GenerateDescription_GetOverrideValue("Product", "ShapeDisplay", ows.Shape.ToString())

                If sShapeDisplay = "" Then
                    sShapeDisplay = ows.Shape.ToString()
                End If
            End If
        End If

        ' Clearing a display name equal to the series keeps the same word from appearing twice.
        If s_series = sDisplayName Then
            sDisplayName = ""
        End If

        s_width_height = sDisplayName

        If TranslateTo = DescriptionLanguage.French Then


            If sShapeDisplay <> "" Then

                sShapeDisplay = TranslateValuetoFrench_WindowSets(sShapeDisplay, 2)

            End If
        End If

        If sShapeDisplay <> "" Then
            sShapeDisplay = " " & sShapeDisplay
        End If
        sShortDescription = sShortDescription & sShapeDisplay

        If TranslateTo = DescriptionLanguage.French Then


        End If


        ' The series leads the line; when it is empty, the leading space left behind is trimmed
        ' further down.
        If SliderMode = False Then
            sShortDescription = s_series & " " & sShortDescription
        End If

        If SliderMode = False Then
            ' CompleteUnit and FrameOnly add the size line after a newline; other modes end after
            ' the display name and a space.
            If DescriptionMode = HingeDescriptionType.CompleteUnit Or DescriptionMode = HingeDescriptionType.FrameOnly Then
                sShortDescription = sShortDescription _
                                & "" _
                                & sOperation _
                                & s_width_height _
                                & " " _
                                & vbNewLine _
                                & s_overall_width_height
            Else
                sShortDescription = sShortDescription _
                                & "" _
                                & sOperation _
                                & s_width_height _
                                & " "
            End If

        Else
            ' Slider descriptions consist only of the series and the size line.
            sShortDescription = s_series & vbNewLine _
           & s_overall_width_height
        End If

        ' Only one leading space is removed, covering the empty-series or empty-shape case.
        If sShortDescription.StartsWith(" ") Then sShortDescription = sShortDescription.Substring(1)

        ' The second pass applies the same bypass rule to the finished text, mapping attr1 to
        ' attrvalue everywhere, including in labels added after the first pass.
        If bSyvalixStandardAXI = False Then
            'ATTR BY PASS --
            FillAttributeDataset(sAttr, dtAttr)
            For Each oRow As DataRow In dtAttr.Rows
                If Not oRow Is Nothing Then
                    Dim RowIsValid As Boolean = False
                    If dict_bypass.ContainsKey(oRow(0).ToString()) Then
                        If dict_bypass(oRow(0).ToString()) = oRow(1).ToString() Then
                            RowIsValid = True

                        End If
                    End If
                    If RowIsValid = False Then
                        sShortDescription = sShortDescription.Replace(oRow(0), oRow(1))
                    End If
                End If

            Next
        End If
        ' Skipped groups (series 6 HOME, or SYVALIX with Standard branding) return the text with
        ' no attribute substitutions.
        Return sShortDescription
    End Function
#End Region

End Class
