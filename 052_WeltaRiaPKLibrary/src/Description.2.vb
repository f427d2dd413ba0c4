' Builds short one-line summaries of a window order, in English or French: colour and finish
' across every window in a set, and hardware and frame details for one window. Each method reads
' answers by question group and prompt name through CSSharedFunctions lookups or
' GenerateDescription_SingleQuestion, then joins them with fixed English or French labels chosen
' from translateto. They keep only local state, so they can be called in any order.
Imports WeltaRia
Imports WeltaRia.CommonUtil

Imports PKLibrary = WeltaRia.PKLibrary

Partial Public Class Description
    Inherits WeltaRia.PKLibrary.GeneratedScript_Description

#Region "Description Constants"


#End Region
  
#Region "Help Methods"

    ''' <summary>
    ''' Summarises colour and finish as "Exterior X, Interior Y" for a whole window set. Each prompt
    ''' is checked on every window, and a value is used only when all windows agree. Any
    ''' disagreement turns the matching side into "Multiple Colors". When no paint applies, both
    ''' sides show the frame options colour.
    ''' </summary>
    Private Function GenerateShortDescription_Color(sourceWindow As Windowset, translateto As DescriptionLanguage) As String
        Dim qgColorfinishQuestions As List(Of String)
        Dim valueShared As String
        Dim br As String
        Dim framecolor As Object
        Dim interiorcolor As String
        Dim paintdesc As String
        Dim exteriorpaint As String
        Dim caldd_fp_alclad As Object
        Dim returnval As String = ""

        paintdesc = ""
        interiorcolor = ""
        caldd_fp_alclad = False
        exteriorpaint = ""
        br = ""
        Dim combinewindows As Boolean = True
        Dim combineexteriorcolor As Boolean = True
        Dim combineinteriorcolor As Boolean = True

        ' Order matters. When every window answers the paint prompt with NO, the loop jumps to
        ' done and skips every prompt after it. The two staining prompts have no Case below, so
        ' they never change the result.
        qgColorfinishQuestions = New List(Of String)
        qgColorfinishQuestions.Add("Staining mode")
        qgColorfinishQuestions.Add("Stain")

        qgColorfinishQuestions.Add(qCOLORFINISHPaint)
        qgColorfinishQuestions.Add(qCOLORFINISHPaintColor)

        qgColorfinishQuestions.Add("Exterior Paint Color")
        qgColorfinishQuestions.Add("Exterior Color")

        qgColorfinishQuestions.Add("Interior Paint Color")
        qgColorfinishQuestions.Add("Interior Color")

        combineexteriorcolor = True
        combineinteriorcolor = True

        For Each questionpromptname As String In qgColorfinishQuestions
            ' These values are reset for each prompt, so agreement is judged per prompt. br ends
            ' up holding the display name from the last window in the set.
            exteriorpaint = ""
            combinewindows = True
            br = ""

            For Each ow As Window In sourceWindow.Windows
                valueShared = CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, questionpromptname)
                br = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, questionpromptname)

                ' UNANSWERED, in any case, and whitespace-only answers both count as blank, so
                ' they take part in the comparison as "".
                If valueShared.ToUpper() = "UNANSWERED" Then
                    valueShared = ""
                End If

                If valueShared.Replace(" ", "") = "" Then
                    valueShared = ""
                End If

                ' The first non-blank value becomes the reference, and any later value that
                ' differs marks the windows as mixed. For example, the values "", "A", "A" still
                ' combine. But "A", "" or "A", "B" do not combine, because a blank after a
                ' non-blank also counts as a difference.
                If exteriorpaint = "" Then
                    exteriorpaint = valueShared

                Else
                    If exteriorpaint <> valueShared Then

                        combinewindows = False

                    End If

                End If
            Next

            ' All windows agree, but a prompt that is blank on every window is ignored. The shared
            ' display text is translated once, here, before it is stored.
            If combinewindows Then
                If exteriorpaint <> "" Then
                    If translateto = DescriptionLanguage.French Then
                        br = TranslateValuetoFrench_Answer(br)
                    End If
                    Select Case questionpromptname
                        Case qCOLORFINISHPaint
                            ' Every window answered NO to paint, so no later prompt is read and
                            ' caldd_fp_alclad stays False. The unpainted branch below then shows
                            ' the frame colour.
                            If exteriorpaint.ToUpper() = "NO" Then
                                GoTo done
                            End If

                            caldd_fp_alclad = True

                        Case qCOLORFINISHPaintColor
                            ' A general paint colour fills both sides. A later Interior Color or
                            ' Exterior Color prompt that also agrees will overwrite one side.
                            paintdesc = br
                            interiorcolor = br

                        Case "Interior Color"
                            interiorcolor = br

                        Case "Exterior Color"
                            paintdesc = br

                        Case "Exterior Paint Color"
                            ' An agreed answer containing DIFF still forces "Multiple Colors" on
                            ' that side, even though the windows match.
                            If exteriorpaint.ToUpper.Contains("DIFF") = True Then
                                combineexteriorcolor = False
                            End If

                        Case "Interior Paint Color"
                            If exteriorpaint.ToUpper.Contains("DIFF") = True Then
                                combineinteriorcolor = False
                            End If
                    End Select
                End If
            Else
                ' The windows disagree on this prompt. Only prompts that have some non-blank value
                ' affect the flags.
                If exteriorpaint = "" Then
                Else
                    Select Case questionpromptname
                        Case qCOLORFINISHPaint
                            ' A mixed paint answer still counts as painted, even if some windows
                            ' said NO.
                            caldd_fp_alclad = True

                        Case qCOLORFINISHPaintColor
                            combineexteriorcolor = False
                            combineinteriorcolor = False

                        Case "Exterior Color"
                            combineexteriorcolor = False

                        Case "Exterior Paint Color"
                            If exteriorpaint.ToUpper.Contains("DIFF") = True Then
                                combineexteriorcolor = False
                            End If

                        Case "Interior Color"
                            combineinteriorcolor = False

                        Case "Interior Paint Color"
                            If exteriorpaint.ToUpper.Contains("DIFF") = True Then
                                combineinteriorcolor = False
                            End If
                    End Select
                End If

            End If
        Next
done:
        ' Only the first window is read here, so sourceWindow.Windows must hold at least one
        ' window.
        framecolor = GenerateDescription_SingleQuestion(sourceWindow.Windows(0), qgCOLORANDFINISH, "Frame Options Color", translateto, "", False)

        If translateto = DescriptionLanguage.English Then
            ' The label text is stripped so that only the colour name stays, for example "White
            ' Frame Options" becomes "White". The French text only has its leading label removed.
            framecolor = framecolor.replace(" Frame Options", "").replace("(", "").replace(")", "")
        Else
            framecolor = framecolor.replace("Options du cadre ", "")
        End If

        ' Unpainted: both sides use the frame colour, whatever was stored in paintdesc or
        ' interiorcolor.
        If caldd_fp_alclad = False Then
            If paintdesc = "" Then
                paintdesc = framecolor
            End If
            If interiorcolor = "" Then
                interiorcolor = framecolor
            End If

            If translateto = DescriptionLanguage.English Then
                returnval = "Exterior " & framecolor & ", " & "Interior " & framecolor
            Else
                returnval = "Extérieur " & framecolor & ", " & "Intérieur " & framecolor
            End If


        Else
            ' Painted: any side with no agreed colour falls back to the frame colour. The combine
            ' flags then override either side with the multiple-colours wording.
            If paintdesc = "" Then
                paintdesc = framecolor
            End If
            If interiorcolor = "" Then
                interiorcolor = framecolor
            End If

            If translateto = DescriptionLanguage.English Then
                If combineexteriorcolor = False Then
                    paintdesc = "Multiple Colors"
                End If
                If combineinteriorcolor = False Then
                    interiorcolor = "Multiple Colors"
                End If
            Else
                If combineexteriorcolor = False Then
                    paintdesc = "multiple couleurs"
                End If
                If combineinteriorcolor = False Then
                    interiorcolor = "multiple couleurs"
                End If
            End If
            If translateto = DescriptionLanguage.English Then
                returnval = "Exterior " + paintdesc + ", Interior " + interiorcolor
            Else
                returnval = "Extérieur " + paintdesc + ", Intérieur " + interiorcolor
            End If

        End If

        Return returnval
    End Function

    ''' <summary>
    ''' Returns "Hardware : &lt;hinge&gt;" and appends a dead bolt note when the bore answer yields
    ''' text. A blank hinge type gives an empty string, even when a bore answer exists.
    ''' </summary>
    Private Function GenerateShortDescription_Hardware(ow As WeltaRia.Window, translateto As DescriptionLanguage) As String
        Dim hingetype As String
        Dim descore As String
        Dim shortstr As String
        shortstr = ""
        hingetype = GenerateDescription_SingleQuestion(ow, qgHARDWARE, "Hinge Type", translateto, "", False)
        ' The pipe-separated list is passed to the helper along with the bore question. Only
        ' whether the returned text is blank matters here; its wording is never shown.
        descore = GenerateDescription_SingleQuestion(ow, qgHARDWARE, "Bore Requirements", translateto, "NONE|1 Hole|Custom", False)
        If hingetype <> "" Then
            If translateto = DescriptionLanguage.English Then
                shortstr = "Hardware : " + hingetype
            Else
                shortstr = "Quincaillerie : " + hingetype
            End If

            If descore <> "" Then
                shortstr = shortstr + ", "
                If translateto = DescriptionLanguage.English Then
                    shortstr = shortstr + "Dead bolt"
                Else
                    shortstr = shortstr + "Pêne Dormant"
                End If
            End If


        End If


        Return shortstr
    End Function

    ''' <summary>
    ''' Builds "Frame : &lt;jamb&gt;, &lt;weatherstrip&gt; - &lt;colour&gt;", then adds the interior
    ''' and exterior material labels unless they mention wood. The labels are swapped for out-swing
    ''' units.
    ''' </summary>
    Private Function GenerateShortDescription_Frame(ow As WeltaRia.Window, translateto As DescriptionLanguage) As String
        Dim jamb As Single
        Dim frame As String
        Dim wstrip As String
        Dim exteriorframematerial As String
        Dim interiorframematerial As String
        Dim reverseswing As Boolean


        frame = ""
        If translateto = DescriptionLanguage.English Then
            frame = "Frame : "
        Else
            frame = "Cadre : "
        End If


        jamb = 0

        ' A jamb depth answer containing OTHER takes its width from the extension question. If
        ' that extension is CUSTOM, the overall custom width is used instead. Otherwise the
        ' standard jamb depth answer's numeric value is used.
        If (CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, qFRAMEJambDepth).ToUpper().Contains("OTHER")) Then
            If CSSharedFunctions.GetAnswerBackendName(ow, qgFRAME, "Other Jamb Extension Width").ToUpper() = "CUSTOM" Then
                jamb = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, "Custom Jamb Overall Width")
            Else
                jamb = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, "Other Jamb Extension Width")
            End If
        Else
            jamb = CSSharedFunctions.GetAnswerFloatValue(ow, qgFRAME, qFRAMEJambDepth)
        End If

        ' The width is turned into text by dec2frac, with 0.0625 (one sixteenth) passed as the
        ' step.
        frame = frame + CSSharedFunctions.dec2frac(jamb, 0.0625F)

        ' The weatherstrip type and colour are joined with " - " even when either is blank.
        wstrip = GenerateDescription_SingleQuestion(ow, qgFRAME, qFRAMEWeatherstrip, translateto, "", False) + " - " + GenerateDescription_SingleQuestion(ow, qgFRAME, qFRAMEWeatherStripColor, translateto, "", False)

        frame = frame + ", " + wstrip


        interiorframematerial = GenerateDescription_SingleQuestion(ow, qgFRAME, qFRAMEInteriorMaterial, translateto, "", False)
        exteriorframematerial = GenerateDescription_SingleQuestion(ow, qgFRAME, qFRAMEExterialMaterial, translateto, "", False)

        reverseswing = False
        ' Any failure while looking up the swing question is swallowed, and reverseswing then
        ' stays False.
        Try

            Dim unitTypeGroup As QuestionGroup = ow.QuestionGroups(qgUNITTYPE)
            If unitTypeGroup IsNot Nothing Then
                Dim swingQuestion As Question = unitTypeGroup.Questions("Swing Orientation")
                If swingQuestion IsNot Nothing Then
                    If swingQuestion.CurrentAnswerBackendName IsNot Nothing Then
                        ' Any swing answer containing OUT, in any case, counts as reversed.
                        If swingQuestion.CurrentAnswerBackendName.ToUpper.Contains("OUT") Then
                            reverseswing = True
                        End If
                    End If
                End If
            End If


        Catch ex As Exception

        End Try

        ' For out-swing units, each label's side word is flipped. For example, "Interior Pine"
        ' becomes "Exterior Pine", so the labels describe the swapped faces.
        If reverseswing Then
            If translateto = DescriptionLanguage.English Then
                interiorframematerial = interiorframematerial.Replace("Interior", "Exterior")
                exteriorframematerial = exteriorframematerial.Replace("Exterior", "Interior")
            Else
                interiorframematerial = interiorframematerial.Replace("Intérieur", "Extérieur")
                exteriorframematerial = exteriorframematerial.Replace("Extérieur", "Intérieur")
            End If

        End If

        ' Materials whose text contains WOOD, in any case, are left out of the summary. Only other
        ' materials are appended.
        If Not interiorframematerial.ToUpper.Contains("WOOD") Then
            frame = frame + ", " + interiorframematerial
        End If

        If Not exteriorframematerial.ToUpper.Contains("WOOD") Then
            frame = frame + ", " + exteriorframematerial
        End If


        Return frame

    End Function

#End Region

End Class
