' Works out glass sizes, lead-time option codes, grille flags, swing orientation and brickmould
' presence for windows and doors, all from the answers held in each window's question groups and
' grille data. The width and height functions both pick a source by product type. Spring units,
' and unit types set to "Direct Set Sidelite", read the window's glass list. Sidelite units and
' door products parse a size answer such as "23 1/2 x 64", or fall back to a custom value. The
' other routines are independent of one another; each one walks the answers of one window or of a
' door's windows and returns a flag or string, or fills a caller-supplied collection.
Imports MelnoFen.VBUtilities
Imports System.Math
Imports WeltaRia
Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Returns the glass width in the units the answers use, or 0 when no branch finds a value;
    ''' product types outside the listed ones also fall through to 0.
    ''' </summary>
    Private Function GetGlassWidth(ByVal ow As Window) As Single
        Dim FinalWidth As Single = 0.0
        ' Spring units take their width directly from the glass objects rather than from question
        ' answers.
        If ow.ProductType = ProductTypes.Spring Then
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing Then
                    If Not ow.glass.Count <= 0 Then
                        ' Each glass with a positive width overwrites the result, so the last such
                        ' glass in the list wins; zero or negative widths are ignored.
                        For i As Integer = 0 To ow.glass.Count - 1
                            If Not ow.glass(i) Is Nothing Then
                                If ow.glass(i).Width > 0 Then
                                    FinalWidth = ow.glass(i).Width
                                End If

                            End If
                        Next i
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.UnitType Then
            ' Unit types split on the "Operation / Venting" answer: a direct-set sidelite uses the
            ' glass list like Spring, and any other answer reads the size from the "Sidelite
            ' Panel" group.
            If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                Dim OperationVenting As Question = ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting")
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing Then

                    If OperationVenting.CurrentAnswerBackendName = "Direct Set Sidelite" Then
                        If Not ow Is Nothing Then
                            If Not ow.glass Is Nothing Then
                                If Not ow.glass.Count <= 0 Then
                                    For i As Integer = 0 To ow.glass.Count - 1
                                        If Not ow.glass(i) Is Nothing Then
                                            If ow.glass(i).Width > 0 Then
                                                FinalWidth = ow.glass(i).Width
                                            End If

                                        End If
                                    Next i
                                End If
                            End If
                        End If
                    Else
                        Dim SideLitePanel As QuestionGroup = ow.QuestionGroups("Sidelite Panel")
                        If Not SideLitePanel Is Nothing Then
                            Dim QGetGlassSize As Question = SideLitePanel.Questions(qSIDELITEGLASSSIZE)
                            If Not QGetGlassSize Is Nothing Then
                                Dim GetGlassSize As String = QGetGlassSize.CurrentAnswerBackendName
                                If Not GetGlassSize Is Nothing Then
                                    ' Size answers are expected as "<width> x <height>", where
                                    ' each side is a whole number optionally followed by a space
                                    ' and a fraction, e.g. "23 1/2 x 64".
                                    If GetGlassSize.Contains(" x ") Then
                                        Dim sSize() As String
                                        Dim ssValue() As String
                                        sSize = Split(GetGlassSize, " x ")

                                        ' Width is the part before " x "; splitting it on spaces
                                        ' separates the whole number from an optional fraction, so
                                        ' "23 1/2" becomes ["23", "1/2"].
                                        ssValue = Split(sSize(0).Trim(), " ")
                                        If UBound(ssValue) = 0 Then
                                            ' Val reads the leading number and stops at the first
                                            ' non-numeric character, so a lone "23" gives 23.
                                            FinalWidth = Val(ssValue(0))
                                        End If

                                        ' With a fraction present, the numerator and denominator
                                        ' are divided and added: "23" and "1/2" give 23 + 1/2 =
                                        ' 23.5.
                                        If UBound(ssValue) > 0 Then
                                            Dim parts() As String = Split(ssValue(1).Trim(), "/")

                                            Dim Denom, Num As String

                                            Num = parts(0)
                                            Denom = parts(1)
                                            FinalWidth = Val(ssValue(0)) + (Val(Num) / Val(Denom))
                                        End If
                                    ElseIf GetGlassSize.Contains("Custom") Then
                                        Dim VGlassWidth As Question = SideLitePanel.Questions("Sidelite Custom Glass Size")
                                        If Not VGlassWidth Is Nothing Then
                                            FinalWidth = VGlassWidth.CurrentFloatValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.FIBERGLASSENTRY Or ow.ProductType = ProductTypes.ALUMINUMENTRY Or _
          ow.ProductType = ProductTypes.VINYLENTRY Or ow.ProductType = ProductTypes.Fire Or ow.ProductType = ProductTypes.OVERHEAD Or ow.ProductType = ProductTypes.DoorCollection Then

            'DOOR PANEL


            Dim DoorPanel As QuestionGroup = ow.QuestionGroups("Door Panel")
            ' Door products use the "Door Panel" group and the same parsing as the sidelite
            ' branch; any suffix after the height is harmless here because only the text before "
            ' x " is read.
            If Not DoorPanel Is Nothing Then
                Dim QGetGlassSize As Question = DoorPanel.Questions(qDOORPANELGLASSSIZE)
                If Not QGetGlassSize Is Nothing Then
                    Dim GetGlassSize As String = QGetGlassSize.CurrentAnswerBackendName
                    If Not GetGlassSize Is Nothing Then
                        If GetGlassSize.Contains(" x ") Then
                            Dim sSize() As String
                            Dim ssValue() As String
                            sSize = Split(GetGlassSize, " x ")

                            ssValue = Split(sSize(0).Trim(), " ")
                            If UBound(ssValue) = 0 Then
                                FinalWidth = Val(ssValue(0))
                            End If

                            If UBound(ssValue) > 0 Then
                                Dim parts() As String = Split(ssValue(1).Trim(), "/")

                                Dim Denom, Num As String

                                Num = parts(0)
                                Denom = parts(1)
                                FinalWidth = Val(ssValue(0)) + (Val(Num) / Val(Denom))
                            End If
                        ElseIf GetGlassSize.Contains("Custom") Then
                            Dim VGlassWidth As Question = DoorPanel.Questions("Custom Door Glass Size")
                            If Not VGlassWidth Is Nothing Then
                                FinalWidth = VGlassWidth.CurrentFloatValue
                            End If
                        End If
                    End If
                End If
            End If

        End If

        ' Stays 0.0 when the group, question or answer is missing, the answer matches neither
        ' pattern, or the product type is not handled.
        Return FinalWidth
    End Function
    ''' <summary>
    ''' Mirrors GetGlassWidth but reads the text after " x ", so trailing shape descriptions must be
    ''' stripped first; returns 0 when nothing matches.
    ''' </summary>
    Private Function GetGlassHeight(ByVal ow As Window) As Single
        Dim FinalHeight As Single = 0.0
        If ow.ProductType = ProductTypes.Spring Then
            If Not ow Is Nothing Then
                If Not ow.glass Is Nothing Then
                    If Not ow.glass.Count <= 0 Then
                        For i As Integer = 0 To ow.glass.Count - 1
                            If Not ow.glass(i) Is Nothing Then
                                If ow.glass(i).Height > 0 Then
                                    FinalHeight = ow.glass(i).Height
                                End If

                            End If
                        Next i
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.UnitType Then
            If Not ow.QuestionGroups(qgUNITTYPE) Is Nothing Then
                Dim OperationVenting As Question = ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting")
                If Not ow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing Then

                    If OperationVenting.CurrentAnswerBackendName = "Direct Set Sidelite" Then
                        If Not ow Is Nothing Then
                            If Not ow.glass Is Nothing Then
                                If Not ow.glass.Count <= 0 Then
                                    For i As Integer = 0 To ow.glass.Count - 1
                                        If Not ow.glass(i) Is Nothing Then
                                            If ow.glass(i).Height > 0 Then
                                                FinalHeight = ow.glass(i).Height
                                            End If

                                        End If
                                    Next i
                                End If
                            End If
                        End If
                    Else
                        Dim SideLitePanel As QuestionGroup = ow.QuestionGroups("Sidelite Panel")
                        If Not SideLitePanel Is Nothing Then
                            Dim QGetGlassSize As Question = SideLitePanel.Questions(qSIDELITEGLASSSIZE)
                            If Not QGetGlassSize Is Nothing Then
                                Dim GetGlassSize As String = QGetGlassSize.CurrentAnswerBackendName
                                ' Shape words can follow the height (e.g. "22 x 36 Half Moon"),
                                ' and they are removed so the right-hand side becomes just the
                                ' number; phrases containing "Arch" are removed before bare "
                                ' Right"/" Left" so the word "Arch" goes with them.
                                GetGlassSize = Replace(GetGlassSize, " Round Top", "")
                                GetGlassSize = Replace(GetGlassSize, " With Top Flower", "")
                                GetGlassSize = Replace(GetGlassSize, " Left Arch", "")
                                GetGlassSize = Replace(GetGlassSize, " Left/Right Arch", "")
                                GetGlassSize = Replace(GetGlassSize, " Right Arch", "")
                                GetGlassSize = Replace(GetGlassSize, " Right", "")
                                GetGlassSize = Replace(GetGlassSize, " Left", "")
                                GetGlassSize = Replace(GetGlassSize, " Left/Right", "")
                                GetGlassSize = Replace(GetGlassSize, " - OVAL", "")
                                GetGlassSize = Replace(GetGlassSize, " Half moon triple glazed", "")
                                GetGlassSize = Replace(GetGlassSize, " Half Moon Beveled", "")
                                ' " Half Moon" is removed after the longer Half Moon variants so
                                ' those variants are removed whole rather than leaving " Beveled"
                                ' or " triple glazed" behind.
                                GetGlassSize = Replace(GetGlassSize, " Half Moon", "")
                                GetGlassSize = Replace(GetGlassSize, " Camber Top", "")
                                GetGlassSize = Replace(GetGlassSize, " Scroll Top", "")
                                GetGlassSize = Replace(GetGlassSize, " Extended Arch", "")
                                If Not GetGlassSize Is Nothing Then
                                    If GetGlassSize.Contains(" x ") Then
                                        Dim sSize() As String
                                        Dim ssValue() As String
                                        sSize = Split(GetGlassSize, " x ")

                                        ' Height is the part after " x ": "22 x 36 1/4" gives
                                        ' ["36", "1/4"] and a height of 36.25; "22 x 36" gives 36.
                                        ssValue = Split(sSize(1).Trim(), " ")
                                        If UBound(ssValue) = 0 Then
                                            FinalHeight = Val(ssValue(0))
                                        End If

                                        If UBound(ssValue) > 0 Then
                                            Dim parts() As String = Split(ssValue(1).Trim(), "/")

                                            Dim Denom, Num As String

                                            Num = parts(0)
                                            Denom = parts(1)
                                            FinalHeight = Val(ssValue(0)) + (Val(Num) / Val(Denom))
                                        End If
                                    ElseIf GetGlassSize.Contains("Custom") Then
                                        ' Custom sidelite heights come from their own question,
                                        ' separate from the custom width question.
                                        Dim VGlassWidth As Question = SideLitePanel.Questions("Sidelite Custom Glass Height")
                                        If Not VGlassWidth Is Nothing Then
                                            FinalHeight = VGlassWidth.CurrentFloatValue
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf ow.ProductType = ProductTypes.FIBERGLASSENTRY Or ow.ProductType = ProductTypes.ALUMINUMENTRY Or _
         ow.ProductType = ProductTypes.VINYLENTRY Or ow.ProductType = ProductTypes.Fire Or ow.ProductType = ProductTypes.OVERHEAD Or ow.ProductType = ProductTypes.DoorCollection Then

            'DOOR PANEL


            Dim DoorPanel As QuestionGroup = ow.QuestionGroups("Door Panel")
            If Not DoorPanel Is Nothing Then
                Dim QGetGlassSize As Question = DoorPanel.Questions(qDOORPANELGLASSSIZE)
                If Not QGetGlassSize Is Nothing Then
                    Dim GetGlassSize As String = QGetGlassSize.CurrentAnswerBackendName
                    If Not GetGlassSize Is Nothing Then
                        ' The same suffix list as the sidelite branch; here the Nothing check
                        ' comes before the replacements.
                        GetGlassSize = Replace(GetGlassSize, " Round Top", "")
                        GetGlassSize = Replace(GetGlassSize, " With Top Flower", "")
                        GetGlassSize = Replace(GetGlassSize, " Left Arch", "")
                        GetGlassSize = Replace(GetGlassSize, " Left/Right Arch", "")
                        GetGlassSize = Replace(GetGlassSize, " Right Arch", "")
                        GetGlassSize = Replace(GetGlassSize, " Right", "")
                        GetGlassSize = Replace(GetGlassSize, " Left", "")
                        GetGlassSize = Replace(GetGlassSize, " Left/Right", "")
                        GetGlassSize = Replace(GetGlassSize, " - OVAL", "")
                        GetGlassSize = Replace(GetGlassSize, " Half moon triple glazed", "")
                        GetGlassSize = Replace(GetGlassSize, " Half Moon Beveled", "")
                        GetGlassSize = Replace(GetGlassSize, " Half Moon", "")
                        GetGlassSize = Replace(GetGlassSize, " Camber Top", "")
                        GetGlassSize = Replace(GetGlassSize, " Scroll Top", "")
                        GetGlassSize = Replace(GetGlassSize, " Extended Arch", "")
                        If GetGlassSize.Contains(" x ") Then
                            Dim sSize() As String
                            Dim ssValue() As String
                            sSize = Split(GetGlassSize, " x ")

                            ' After stripping, "30 x 64 Round Top" becomes "30 x 64", and the
                            ' height side "64" gives 64.
                            ssValue = Split(sSize(1).Trim(), " ")
                            If UBound(ssValue) = 0 Then
                                FinalHeight = Val(ssValue(0))
                            End If

                            If UBound(ssValue) > 0 Then
                                Dim parts() As String = Split(ssValue(1).Trim(), "/")

                                Dim Denom, Num As String

                                Num = parts(0)
                                Denom = parts(1)
                                FinalHeight = Val(ssValue(0)) + (Val(Num) / Val(Denom))
                            End If
                        ElseIf GetGlassSize.Contains("Custom") Then
                            ' Custom door heights come from "Custom Door Glass Height", not the
                            ' width question.
                            Dim VGlassWidth As Question = DoorPanel.Questions("Custom Door Glass Height")
                            If Not VGlassWidth Is Nothing Then
                                FinalHeight = VGlassWidth.CurrentFloatValue
                            End If
                        End If
                    End If
                End If
            End If

        End If

        ' 0.0 signals that no height was found, the same convention as the width function.
        Return FinalHeight
    End Function
    ''' <summary>
    ''' Appends one option code per selected extra to the caller's collection, driven by frame,
    ''' hardware, screen and unit-type answers; the collection is only added to, never cleared, so
    ''' the caller owns its starting contents.
    ''' </summary>
    Private Sub GetLeadTimeOptions(ByVal oW As Window, ByRef LeadTimeCol As Microsoft.VisualBasic.Collection)
        Dim answer As String = ""
        answer = GetCurrentAnswerBackendName(oW, qgUNITTYPE, "Mulling Construction Method")
        Select Case answer
            Case "Continuous-Structural", "Box to Box - Modular", "Double-Jamb Continuous"
                ' Items are added with no key, so Collection.Add accepts repeats and the same code
                ' can appear more than once.
                LeadTimeCol.Add("OptionsConstructionMethod", Nothing, Nothing)
        End Select

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, qFRAMEInteriorMaterial)
        ' An empty answer is treated as "not chosen"; any interior material other than "Wood
        ' Inside" counts as capping.
        If Not answer = "" Then
            If Not answer = "Wood Inside" Then
                LeadTimeCol.Add("OptionsInsideCaping", Nothing, Nothing)
            End If
        End If

        'Outside Capping - PVC/ALUMINIUM
        answer = GetCurrentAnswerBackendName(oW, qgFRAME, qFRAMEExterialMaterial)
        If Not answer = "" Then
            ' Likewise any exterior material other than plain "Wood" adds the outside capping
            ' code.
            If Not answer = "Wood" Then
                LeadTimeCol.Add("OptionsOutsideCappingPVCAluminium", Nothing, Nothing)
            End If
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "PVC Multipurpose moulding")
        ' Only the exact answer "No Door Stopper" suppresses capping clips; every other answer,
        ' including an empty one, adds the code.
        If answer = "No Door Stopper" Then

        Else
            LeadTimeCol.Add("OptionsCappingClips", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "Sill Type")
        ' Sill codes are mutually exclusive: the granite answer must match this exact literal, and
        ' "Handicapped" maps to the commercial sill code.
        If answer = "Granite (7 1/4"""" only)" Then
            LeadTimeCol.Add("OptionsGraniteSill", Nothing, Nothing)
        ElseIf answer = "Handicapped" Then
            LeadTimeCol.Add("OptionsCommercialSill", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "Sill Finish")
        ' Any of the three metal finishes adds the same anodized/mill code.
        If answer = "Clear Annodized" Or answer = "Mill Finish" Or answer = "Champagne Anodized" Then
            LeadTimeCol.Add("OptionsSillAnodizedOrMillFinish", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "Sill w/Horn Depth")
        ' Any non-empty horn depth answer counts as a sill extension.
        If Not answer = "" Then
            LeadTimeCol.Add("OptionsSillExtension", Nothing, Nothing)
        End If

        'Jamb extentions
        Dim frameGroup As QuestionGroup = oW.QuestionGroups(qgFRAME)
        ' Jamb extensions are considered only while "Other Jamb Extension Width" is visible; the
        ' custom values are then checked one by one.
        If Not frameGroup Is Nothing Then
            If Not frameGroup.Questions("Other Jamb Extension Width") Is Nothing Then
                If frameGroup.Questions("Other Jamb Extension Width").Visible Then
                    If Not frameGroup.Questions("Custom Interior Jamb Extension Width") Is Nothing Then
                        ' A positive interior width adds the frame extension code.
                        If frameGroup.Questions("Custom Interior Jamb Extension Width").CurrentFloatValue > 0 Then
                            LeadTimeCol.Add("OptionsFrameExtension", Nothing, Nothing)
                        End If
                    End If

                    If Not frameGroup.Questions("Custom Exterior Jamb Extension Depth") Is Nothing Then
                        ' A positive exterior depth adds the same code again, so a frame with both
                        ' custom values yields two entries.
                        If frameGroup.Questions("Custom Exterior Jamb Extension Depth").CurrentFloatValue > 0 Then
                            LeadTimeCol.Add("OptionsFrameExtension", Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        End If

        Dim hardwareGroup As QuestionGroup = oW.QuestionGroups(qgHARDWARE)

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Mail Slot")
        ' A mail slot counts when the answer is anything other than empty, "None", "Unanswered" or
        ' "Not Available".
        If Not answer = "None" Then
            If Not answer = "" Then
                If Not answer = "Unanswered" Then
                    If Not answer = "Not Available" Then
                        LeadTimeCol.Add("OptionsMailBox", Nothing, Nothing)
                    End If
                End If
            End If
        End If

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Hardware Type")
        ' Each of the three multipoint answers maps to the single multi-point code.
        If answer = "Multipoint Lock Installed (Active Only)" Or answer = "MP Active / Dummy Handleset Semi-Active" Or answer = "Multipoint Lock Installed" Then
            LeadTimeCol.Add("OptionsMulti-Point", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Hinge Type")
        ' Any non-empty hinge type answer adds the ball-bearing hinge code.
        If Not answer = "" Then
            LeadTimeCol.Add("OptionsBallBearingHinges", Nothing, Nothing)
        End If

        ' Upper-casing and removing spaces lets "Yes", "yes" and "Y es" all match "YES".
        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Peep Installed").ToUpper().Replace(" ", "")
        If answer = "YES" Then
            LeadTimeCol.Add("OptionsPeepHole", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Strike Option")
        ' Only the exact "Security plate" answer counts; the match is case-sensitive.
        If answer = "Security plate" Then
            LeadTimeCol.Add("OptionsSecurityPlate", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Door Knocker")
        ' A door knocker counts unless the answer is "Not Available", "Unanswered" or "None"; an
        ' empty answer therefore adds the code.
        If answer = "Not Available" Or answer = "Unanswered" Or answer = "None" Then
        Else
            LeadTimeCol.Add("OptionsDoorKnocker", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgSCREEN, "Screen Option")
        ' Unlike the knocker, an empty screen answer is excluded, along with "Unanswered" and "No
        ' Screen".
        If answer = "" Or answer = "Unanswered" Or answer = "No Screen" Then
        Else
            LeadTimeCol.Add("OptionScreen", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "Brickmould or Nail Fin")
        ' Brickmould is added for any real choice except "Nail Fin Only"; the same exclusions are
        ' used by doesWindowHasBrickMould.
        If Not answer = "" Then
            If Not answer = "Unanswered" Then
                If Not answer = "None" Then
                    If Not answer = "Nail Fin Only" Then
                        LeadTimeCol.Add("OptionsBrickmould", Nothing, Nothing)
                    End If
                End If
            End If
        End If

        answer = GetCurrentAnswerBackendName(oW, qgFRAME, "Prep Frame for Storm Door")
        ' The storm door prep check is an exact, case-sensitive match on "Yes".
        If answer = "Yes" Then
            LeadTimeCol.Add("OptionsStormDoorPrep", Nothing, Nothing)
        End If

        answer = GetCurrentAnswerBackendName(oW, qgHARDWARE, "Bore Height")
        ' Only "Custom Height" boring adds a code; standard heights add nothing.
        If answer = "Custom Height" Then
            LeadTimeCol.Add("OptionsCustomBoring", Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' True only when grille data exists and its GAI value is non-zero.
    ''' </summary>
    Private Function doesWindowHasGrills(ByVal ow As Window) As Boolean
        doesWindowHasGrills = False
        If Not ow.Grilleapp Is Nothing Then
            If ow.Grilleapp.GAI = 0 Then
                doesWindowHasGrills = False
            Else
                doesWindowHasGrills = True
            End If
        Else
            doesWindowHasGrills = False
        End If
    End Function
    ''' <summary>
    ''' True when the paint-grilles answer is "No" and GAI is 0, 1 or 2; a window with no grille
    ''' data is never regular.
    ''' </summary>
    Private Function doesWindowHasRegularGrills(ByVal oW As Window) As Boolean
        doesWindowHasRegularGrills = False
        ' Both flags start True, so a missing "Paint Grilles" question does not block the result;
        ' only an answer other than "No" does.
        Dim boolPaintGrillesNo As Boolean = True
        Dim boolGrillTypes As Boolean = True
        If Not oW.Grilleapp Is Nothing Then
            If Not oW.Grilleapp.Questions("Paint Grilles") Is Nothing Then
                If oW.Grilleapp.Questions("Paint Grilles").CurrentAnswer.BackendName = "No" Then
                    boolPaintGrillesNo = True
                Else
                    boolPaintGrillesNo = False
                End If
            End If
            ' GAI 0, 1 and 2 count as regular, so a window that doesWindowHasGrills reports as
            ' having none (GAI 0) can still be regular here; 3, which doesWindowHasOneInchGrills
            ' checks, falls in Case Else.
            Select Case oW.Grilleapp.GAI

                Case 1
                    boolGrillTypes = True
                Case 2
                    boolGrillTypes = True
                Case 0
                    boolGrillTypes = True
                Case Else

                    boolGrillTypes = False
            End Select
        Else
            boolPaintGrillesNo = False
            boolGrillTypes = False
        End If

        ' Both conditions must hold: e.g. answer "No" with GAI 3 gives False, and answer "No" with
        ' GAI 1 gives True.
        If boolPaintGrillesNo And boolGrillTypes Then
            doesWindowHasRegularGrills = True
        Else
            doesWindowHasRegularGrills = False
        End If
    End Function
    ''' <summary>
    ''' Returns the swing orientation shared by the door's windows, or a second orientation when
    ''' windows disagree and a differing window is a door-type product; returns "" when no window
    ''' has a usable answer.
    ''' </summary>
    Private Function getDoorSwingOperation(ByVal oDoor As VSACommon) As String

        Dim DoorSwingOrientation As String = ""
        'if the door have double swing orientation
        Dim bDoubleSwing As String = ""

        Dim bIsDoubleDoorDSO As Boolean = False
        Dim iSwingOrientationCount As Integer = 0

        If Not oDoor.Windows Is Nothing Then
            ' Windows are visited in collection order; the first usable answer fixes the baseline
            ' orientation.
            For Each oWin As Window In oDoor.Windows
                iSwingOrientationCount = iSwingOrientationCount + 1
                If Not oWin.QuestionGroups(qgUNITTYPE) Is Nothing Then
                    ' Spring units and windows without the unit-type group are skipped and never
                    ' affect the result.
                    If (Not oWin.ProductType = ProductTypes.Spring) Then
                        Dim Q_SwingOrientation As Question = oWin.QuestionGroups(qgUNITTYPE).Questions("Swing Orientation")
                        If Not Q_SwingOrientation Is Nothing Then
                            ' Hidden questions still count when their logic value forces display.
                            If Q_SwingOrientation.Visible Or Q_SwingOrientation.CommonLogicValue = CommonLogicValues.ForceDisplay_FDI Then
                                If Not Q_SwingOrientation.CurrentAnswer Is Nothing Then
                                    ' Comparison binds tighter than Not, which binds tighter than
                                    ' And, so this reads "answer differs from the baseline and a
                                    ' baseline exists": with answers "Left" then "Right", the
                                    ' second window takes this branch.
                                    If Not Q_SwingOrientation.CurrentAnswer.BackendName = DoorSwingOrientation And Not DoorSwingOrientation = "" Then
                                        Select Case oWin.ProductType
                                            Case ProductTypes.FIBERGLASSENTRY, ProductTypes.VINYLENTRY, ProductTypes.DoorCollection, ProductTypes.OVERHEAD
                                                ' Only fiberglass entry, vinyl entry, door
                                                ' collection and overhead windows mark the door as a
                                                ' double door; aluminum entry and other types can
                                                ' differ without changing the result.
                                                bIsDoubleDoorDSO = True

                                        End Select
                                        ' Each later differing answer overwrites the previous one,
                                        ' so the last differing window's orientation is kept.
                                        bDoubleSwing = Q_SwingOrientation.CurrentAnswer.BackendName
                                    Else
                                        ' Reached by the first usable answer and by any matching
                                        ' one; both leave the baseline at the first value.
                                        DoorSwingOrientation = Q_SwingOrientation.CurrentAnswer.BackendName
                                    End If

                                End If
                            End If

                        End If
                    End If

                End If
            Next
        End If

        'set the Door Swing Orientation
        If Not bDoubleSwing = "" Then
            ' Example: "Left" on the first window and "Right" on a vinyl entry window returns
            ' "Right"; if that window were aluminum entry, "Left" is returned.
            If bIsDoubleDoorDSO Then
                Return bDoubleSwing
            Else
                Return DoorSwingOrientation
            End If

        End If

        ' With no disagreement this is the common orientation, or "" if nothing was read.
        Return DoorSwingOrientation
    End Function
    ''' <summary>
    ''' Scans every window, but each window with a brickmould question overwrites the flag, so the
    ''' last such window decides; with no windows or no question the result stays False.
    ''' </summary>
    Private Function doesWindowHasBrickMould(ByVal door As VSACommon) As Boolean

        doesWindowHasBrickMould = False
        For Each oW As Window In door.Windows
            If Not oW.QuestionGroups(qgFRAME) Is Nothing Then

                Dim frameGroup As QuestionGroup = oW.QuestionGroups(qgFRAME)
                If Not frameGroup.Questions("Brickmould or Nail Fin") Is Nothing Then
                    Dim qBrickMould As Question = frameGroup.Questions("Brickmould or Nail Fin")
                    ' "None", "Unanswered" and "Nail Fin Only" mean no brickmould; any other
                    ' answer, including an empty one, means brickmould.
                    Select Case qBrickMould.CurrentAnswerBackendName
                        Case "None", "Unanswered", "Nail Fin Only"
                            doesWindowHasBrickMould = False
                        Case Else
                            doesWindowHasBrickMould = True
                    End Select

                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' True only when grille data exists and GAI equals 3, which doesWindowHasRegularGrills treats
    ''' as not regular.
    ''' </summary>
    Private Function doesWindowHasOneInchGrills(ByVal oW As Window) As Boolean
        doesWindowHasOneInchGrills = False
        If Not oW.Grilleapp Is Nothing Then
            If oW.Grilleapp.GAI = 3 Then
                doesWindowHasOneInchGrills = True
            Else
                doesWindowHasOneInchGrills = False
            End If
        Else
            doesWindowHasOneInchGrills = False
        End If
    End Function
End Class
