' Adjusts answers on door and frame configurations. It hides 1 5/8 jamb thickness answers when the
' configuration mixes welded PVC, outswing and brickmould. It blanks hidden frame questions and
' fills the custom glass width and height from the chosen glass size or, for direct-set sidelites,
' from the panel size. For brickmould, it matches each window's answer against a fixed table
' chosen by swing and passes a copy of the match, with the configuration's overall extent, to an
' adjustment routine. Every routine swallows its exceptions, so a failure partway leaves the
' changes made so far in place.
Imports System.Math

Imports WeltaRia
Imports WeltaRia.CommonTools
Imports ZALDETIA.CommonLibrary

Partial Public Class BrickmouldDimensionCalculator
Inherits GeneratedScript_TransformLogic
#Region "TTT-HWC-1611 Remove thick jambs from welded PVC commercial frames"
    ''' <summary>
    ''' Each of the three flags is set by its own pass over the windows, and each pass stops at its
    ''' first match. The three facts can therefore come from different windows: one frame can be
    ''' welded PVC while another window is outswing. Answers are only ever hidden here and never
    ''' shown again, so a later call where the conditions no longer hold does not restore them.
    ''' </summary>
    Public Sub RemoveThickJambWeldedPVC(ByVal ow As Window)

        ' ParentCommon may be Nothing; the check below then skips all work without raising an
        ' error.
        Dim oc As VSACommon = ow.ParentCommon

        Dim hasweldedpvc As Boolean = False
        Dim hasoutswing As Boolean = False
        Dim hasbrickmould As Boolean = False


        ' The empty Catch hides any failure, such as a window without the frame group. Answers
        ' hidden before the failure stay hidden, and the windows after it are left untouched.
        Try
            If Not oc Is Nothing Then

                'Check if there are welded PVC shapes
                For Each w As Window In oc.Windows
                    ' Only Frame products count, and the material answer must equal "Welded PVC"
                    ' exactly.
                    If w.ProductType = ProductTypes.Frame AndAlso w.QuestionGroups(qgFRAME).Questions(qFRAME__TRANSOM_FRAME_MATERIAL).CurrentAnswerBackendName = "Welded PVC" Then
                        hasweldedpvc = True
                        Exit For
                    End If
                Next

                For Each w As Window In oc.Windows
                    ' Any product type counts, but the swing answer must be exactly "OUTSWING".
                    If CSSharedFunctions.GetAnswerBackendName(w, qgUNITTYPE, qSWINGORIENTATION) = "OUTSWING" Then
                        hasoutswing = True
                        Exit For
                    End If
                Next

                For Each w As Window In oc.Windows
                    ' Unlike the other checks, this reads the question by its literal name and
                    ' uses a substring test, so any answer whose backend name contains
                    ' "Brickmould" sets the flag.
                    If w.QuestionGroups(qgFRAME).Questions("Brickmould or Nail Fin").CurrentAnswerBackendName.Contains("Brickmould") Then
                        hasbrickmould = True
                        Exit For
                    End If
                Next

                ' The non-short-circuit And is harmless here because all three operands are plain
                ' Booleans already computed.
                If hasoutswing And hasweldedpvc And hasbrickmould Then
                    For Each w As Window In oc.Windows

                        For Each jamb As Answer In w.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS).Answers
                            ' This is a substring test, so every jamb answer whose backend name
                            ' includes "1 5/8" is hidden, in every window of the configuration.
                            If jamb.BackendName.Contains("1 5/8") Then
                                jamb.Visible = False
                            End If
                        Next


                    Next
                End If

            End If


        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Set glass size"



#Region "Extend FrameGroupSetUnansweredForNonVisible to include brickmould size of 1,key answer and non-question"
    ''' <summary>
    ''' Resets every hidden frame question to an empty state so that stale values do not carry
    ''' forward. Exempt from the reset are base jamb depth, questions whose names contain the
    ''' brickmould width or height text, and key answer groups.
    ''' </summary>
    Private Sub FrameGroupSetUnansweredForNonVisible(ByVal oW As Window)
        ' A failure on one question ends the loop, and the frame questions after it keep their
        ' values.
        Try
            If Not oW Is Nothing Then
                Dim q_Group As QuestionGroup

                q_Group = oW.QuestionGroups(qgFRAME)
                If Not q_Group Is Nothing Then
                    For Each frameQuestion As Question In q_Group.Questions
                        ' The checks are combined with AndAlso, so a visible question is skipped
                        ' before its name is examined.
                        If frameQuestion.Visible = False _
                            AndAlso (frameQuestion.BackendName <> qFRAME__BASE_JAMB_DEPTH _
                            And Not frameQuestion.BackendName.Contains("Brickmould Width") _
                            And Not frameQuestion.BackendName.Contains("Brickmould Height") _
                            And Not frameQuestion.BackendName.Contains("Brickmould Height") _
                            And Not frameQuestion.BackendName.Contains("Brickmould Height")) _
                            AndAlso frameQuestion.QuestionType <> QuestionTypes.KeyAnswerGroup _
                            Then
                            ' Dimension boxes have no answer list, so they are cleared through
                            ' their string value. Other types fall back to an "Unanswered" answer
                            ' when the question defines one and are otherwise left as they are.
                            If frameQuestion.QuestionType = QuestionTypes.DimensionBox Then
                                frameQuestion.CurrentStringValue = ""
                            ElseIf Not frameQuestion.Answers("Unanswered") Is Nothing Then
                                ' The Nothing check guards this assignment, so questions without
                                ' an "Unanswered" choice keep their current answer.
                                frameQuestion.CurrentAnswer = frameQuestion.Answers("Unanswered")
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
     End Sub
#End Region

#Region "Set glass size calculation"
    ''' <summary>
    ''' Set the custom glass size based on glass size selected from dropdown. 
    ''' Point values will be set in the backend dimension questions.
    ''' </summary>
    ''' <param name="window">Current window</param>
    ''' <remarks></remarks>
    Private Sub SetupRealGlassSize(ByRef window As Window)
        ' When window is Nothing, both question variables stay Nothing, and the check below turns
        ' the call into a no-op.
        Try
#Region "Grab relevant glass size and dimension fields"
            Dim glassSizeDimension As Question = Nothing
            Dim glassSizeHeightDimension As Question = Nothing
            Dim glassString As String = ""

            If Not window Is Nothing Then

                ' Sidelites read the sidelite panel group. Every other product type reads the door
                ' panel group for both the glass size answer and the two custom dimension
                ' questions.
                If window.ProductType = ProductTypes.Sidelite Then

                    glassString = CSSharedFunctions.GetAnswerBackendName(window, qgSIDELITEPANEL, qSIDELITEGLASSSIZE)

                    glassSizeDimension = CSSharedFunctions.GetQuestion(window, qgSIDELITEPANEL, qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_WIDTH)
                    glassSizeHeightDimension = CSSharedFunctions.GetQuestion(window, qgSIDELITEPANEL, qSIDELITEPANEL__CUSTOM_SIDELITE_GLASS_HEIGHT)
                Else
                    glassString = CSSharedFunctions.GetAnswerBackendName(window, qgDOORPANEL, qDOORPANELGLASSSIZE)

                    glassSizeDimension = CSSharedFunctions.GetQuestion(window, qgDOORPANEL, qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH)
                    glassSizeHeightDimension = CSSharedFunctions.GetQuestion(window, qgDOORPANEL, qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT)
                End If
            End If
#End Region

            ' Both target questions must exist. If either is missing, neither dimension is
            ' written.
            If Not glassSizeDimension Is Nothing AndAlso Not glassSizeHeightDimension Is Nothing Then

                'Clean the glass size prior to parsing.
                glassString = cleanGlassSizeAnswer(glassString)

                ' This answer decides the sidelite path. It is read for doors too, but only a
                ' Sidelite product type combined with a value other than "STEEL SIDELITE" takes
                ' the panel-based branch.
                Dim unitType As String = CSSharedFunctions.GetAnswerBackendName(window, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)

                ' Steel sidelites and all non-sidelite products fall through to the branch that
                ' parses the cleaned glass string.
                If window.ProductType = ProductTypes.Sidelite AndAlso unitType <> "STEEL SIDELITE" Then
                    'Direct set sidelites get their glass size from the panel dimensions.
                    Dim tarageDimensions As PointF = calculateDirectSetSideliteDimensions(window, unitType)

                    glassSizeDimension.CurrentFloatValue = tarageDimensions.X
                    glassSizeHeightDimension.CurrentFloatValue = tarageDimensions.Y
                Else

                    ' An answer containing "CUSTOM" leaves both dimensions untouched, so values
                    ' already entered there are preserved.
                    If Not glassString.ToUpper.Contains("CUSTOM") Then
                        glassSizeDimension.CurrentFloatValue = parseDimensionStringWidth(glassString)
                        glassSizeHeightDimension.CurrentFloatValue = parseDimensionStringHeight(glassString)

                        ' Any parsed value below 1, including 0 or a negative number, is raised to
                        ' 1, so the dimensions written here are never below 1.
                        If glassSizeDimension.CurrentFloatValue < 1 Then glassSizeDimension.CurrentFloatValue = 1
                        If glassSizeHeightDimension.CurrentFloatValue < 1 Then glassSizeHeightDimension.CurrentFloatValue = 1
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the cleaned version of a glass size answer.
    ''' </summary>
    ''' <param name="paramGlassSize">The glass size answer.</param>
    ''' <returns>The cleaned glass size answer.</returns>
    ''' <remarks></remarks>
    Private Function cleanGlassSizeAnswer(ByVal paramGlassSize) As String
        ' The input is uppercased first, and each suffix literal is uppercased too, so the
        ' case-sensitive Replace matches regardless of the answer's original casing. An empty
        ' string is returned as is. On any exception the original argument is returned unchanged.
        Try
            Dim returnString As String = paramGlassSize.ToUpper
            If returnString.Length > 0 Then

                ' Order matters: longer phrases must run before the shorter ones they start with.
                ' For example, "22X64 LEFT/RIGHT ARCH" becomes "22X64" at the Left/Right Arch
                ' step. If " LEFT" ran first, it would leave "22X64/RIGHT ARCH", which no later
                ' pattern removes, because " RIGHT ARCH" needs a leading space.
                returnString = Replace(returnString, " Round Top".ToUpper, "")
                returnString = Replace(returnString, " With Top Flower".ToUpper, "")
                returnString = Replace(returnString, " Left Arch".ToUpper, "")
                returnString = Replace(returnString, " Left/Right Arch".ToUpper, "")
                returnString = Replace(returnString, " Left/Right".ToUpper, "")
                returnString = Replace(returnString, " Right Arch".ToUpper, "")
                returnString = Replace(returnString, " Right".ToUpper, "")
                returnString = Replace(returnString, " Left".ToUpper, "")
                returnString = Replace(returnString, " - OVAL".ToUpper, "")
                ' The triple glazed and beveled forms must come before plain " HALF MOON";
                ' otherwise their extra words would remain after the shorter match.
                returnString = Replace(returnString, " Half moon triple glazed".ToUpper, "")
                returnString = Replace(returnString, " Half Moon Beveled".ToUpper, "")
                returnString = Replace(returnString, " Half Moon".ToUpper, "")
                returnString = Replace(returnString, " Camber Top".ToUpper, "")
                returnString = Replace(returnString, " Scroll Top".ToUpper, "")
                returnString = Replace(returnString, " Extended Arch".ToUpper, "")
            End If

            Return returnString
        Catch ex As Exception
            Return paramGlassSize
        End Try
    End Function

    ''' <summary>
    ''' Calculate Dimensions
    ''' </summary>
    ''' <param name="Window"></param>
    ''' <param name="sideliteStyle">The sidelite style of the window.</param>
    ''' <remarks></remarks>
    Private Function calculateDirectSetSideliteDimensions(ByVal Window As Window, ByVal sideliteStyle As String) As PointF
        ' Both paths start from the panel width and height answers. Example for "PVC DIRECT SET":
        ' a 14 x 80 panel gives 11.125 x 77.125. Example for "FULL LITE": the same panel gives
        ' 13.625 x 80.3125. Any other style also subtracts the mull post height and adds 1.4975;
        ' with a mull post of 10, the height becomes 80.3125 - 10 + 1.4975 = 71.81.
        Try
            'The goal here is to get the Direct Set Sidelites to be based on the exterior door dimensions

            Dim configValueX As Double = CSSharedFunctions.GetDimensionAnswerFloatValue(Window, qDIMENSION__PANEL_WIDTH)
            Dim configValueY As Double = CSSharedFunctions.GetDimensionAnswerFloatValue(Window, qDIMENSION__PANEL_HEIGHT)

            If sideliteStyle = "PVC DIRECT SET" Then
                'PVC DIRECT SET is the simple one.
                configValueX = configValueX - 2.875
                configValueY = configValueY - 2.875
            Else
                configValueX = configValueX - 0.375
                configValueY = configValueY + 0.3125

                If sideliteStyle <> "FULL LITE" Then
                    'If we're dealing with PVC Lite, remove the height of the mull post (input is same as PVC Direct Set)
                    configValueY = configValueY - CSSharedFunctions.GetAnswerFloatValue(Window, qgUNITTYPE, qUNITTYPE__HEIGHT_OF_MULL_POST) + 1.4975
                End If
            End If

            ' Only negative results are clamped to 1; an exact zero is returned as 0.
            If configValueX < 0 Then configValueX = 1
            If configValueY < 0 Then configValueY = 1

            ' PointF stores Single values, so the Double results are narrowed here.
            Return New PointF(configValueX, configValueY)
        Catch ex As Exception
            ' Any exception yields 1 x 1, the same minimum the clamps produce.
            Return New PointF(1, 1)
        End Try
    End Function
#End Region
#End Region

#Region "SET BRICKMOULD DIMENSION TTT"

    ''' <summary>
    ''' One pass over all window sets collects the configuration's extent as the largest EndX and
    ''' EndY. Because the extent starts at 0, negative ends never lower it. The same pass sets
    ''' configuration-wide flags. Nothing is adjusted unless at least one window has a brickmould or
    ''' nail fin answer. A single sliding product anywhere sends the whole configuration to the
    ''' sliding routine, which receives no outswing flag.
    ''' </summary>
    Public Sub SetBrickmouldDimensionTTT(ByRef oc As VSACommon)
        Try
            Dim Configurations As New PointF(0, 0)
            Dim hasslidingdoor As Boolean = False
            Dim hasweldedpvc As Boolean = hasweldedpvcunits(oc)
            Dim hasnon90nonrectanglewindow As Boolean = CSSharedFunctions.HasNonRectangleShapes(oc)
            Dim hasoutswing As Boolean = False
            Dim hasbmturned As Boolean = False
            Dim w As Window

            If Not oc Is Nothing Then
                For Each ws As Windowset In oc.WindowSets
                    If ws.EndX > Configurations.X Then
                        Configurations.X = ws.EndX
                    End If
                    If ws.EndY > Configurations.Y Then
                        Configurations.Y = ws.EndY

                    End If
                    For Each w In ws.Windows
                        ' The product type enum is matched through its uppercased name, so any
                        ' type whose name contains "SLIDING" counts.
                        If w.ProductType.ToString.ToUpper.Contains("SLIDING") Then
                            hasslidingdoor = True
                        End If

                        If CSSharedFunctions.GetAnswerBackendName(w, qgUNITTYPE, qSWINGORIENTATION) = "OUTSWING" Then
                            hasoutswing = True
                        End If
                        Dim BrickMoulding As String = CSSharedFunctions.GetAnswerBackendName(w, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN)

                        ' Any answer other than empty, "UNANSWERED" or "NONE" counts as turned on,
                        ' including answers that do not contain "Brickmould".
                        If BrickMoulding <> "" _
                            AndAlso BrickMoulding <> "UNANSWERED" _
                            AndAlso BrickMoulding <> "NONE" Then
                            hasbmturned = True
                        End If
                    Next
                Next
                If hasbmturned Then
                    If hasslidingdoor Then
                        SetBrickmouldDimensionTTT_slidingDoor(oc, Configurations)
                    Else
                        SetBrickmouldDimensionTTT_entranceDoor(oc, Configurations, hasoutswing)

                    End If
                End If

            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The outswing flag applies to the whole configuration, not to individual windows: when it is
    ''' set, every window uses the outswing table and has its "Custom Brickmould Size" answer
    ''' hidden. The Try wraps both loops, so an exception on one window skips all the windows after
    ''' it.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_entranceDoor(ByRef oc As VSACommon, ByVal ConfigurationDimensions As PointF, ByVal IsOutswing As Boolean)

        Try
            For Each ws As Windowset In oc.WindowSets
                For Each w As Window In ws.Windows
                    Dim brickmoulding As String = CSSharedFunctions.GetAnswerBackendName(w, qgFRAME, qFRAME__BRICKMOULD_OR_NAIL_FIN)
                    Dim bmSize As Question = CSSharedFunctions.GetQuestion(w, qgFRAME, qFRAME__BRICKMOULD_SIZE)
                    If IsOutswing Then
                        bmSize.Answers("Custom Brickmould Size").Visible = False
                    End If

                    Dim sillType As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(w, qgFRAME, qFRAME__SILL_TYPE)

                    Dim lstBrickMoulds As List(Of BrickMouldEnum) = Nothing
                    If IsOutswing Then
                        lstBrickMoulds = SetBrickmouldDimensionTTT_entranceDoor_buildBMList_Outswing()
                    Else
                        lstBrickMoulds = SetBrickmouldDimensionTTT_entranceDoor_buildBMList_Inswing()
                    End If
                    Dim Selectedbrickmould As BrickMouldEnum = Nothing

                    If lstBrickMoulds Is Nothing Then
                        Selectedbrickmould = New BrickMouldEnum("", 0, 0, 0, 0)
                    Else
                        ' An exact name match wins and ends the search. Otherwise the last entry
                        ' whose name is a substring of the answer is kept. For example, the answer
                        ' "PVC Capped Wood Brickmould, 1 1/2""" first matches "Wood Brickmould, 1
                        ' 1/2""" by containment and is then replaced by the exact entry that
                        ' follows. Entry order in the tables therefore affects the result.
                        For Each bm As BrickMouldEnum In lstBrickMoulds
                            If brickmoulding = bm.Name Then
                                ' A clone is stored so that the adjustment routine works on a
                                ' copy, not on the table entry.
                                Selectedbrickmould = bm.Clone
                                Exit For
                            ElseIf brickmoulding.Contains(bm.Name) Then
                                Selectedbrickmould = bm.Clone
                            End If

                        Next
                    End If


                    If Selectedbrickmould.Name IsNot Nothing Then
                        ' The matched entry is adjusted together with the extent collected by the
                        ' caller.
                        SetBrickmouldDimensionTTT_entranceDoor_performQAAdjustments(w, Selectedbrickmould, ConfigurationDimensions)
                    End If


                Next

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The sliding table is the inswing entrance door table, so a change to one changes both.
    ''' </summary>
    Private Function SetBrickmouldDimensionTTT_slidingDoor_buildBMList()
        Return SetBrickmouldDimensionTTT_entranceDoor_buildBMList_Inswing()


    End Function

    ''' <summary>
    ''' Each entry pairs a brickmould answer name with four numbers. In this table the second number
    ''' is half the first in every entry. A name must equal the window's answer or be contained in
    ''' it to be selected.
    ''' </summary>
    Private Function SetBrickmouldDimensionTTT_entranceDoor_buildBMList_Inswing() As Object
        Try
            Dim lstBMTurnedOn As New List(Of BrickMouldEnum)
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0.875, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, 0.8125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, 0.8125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 1.3125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 1.3125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 1.3125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 1.3125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 1.3125, 0.5, 0.25))
            Return lstBMTurnedOn
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try
    End Function

    ''' <summary>
    ''' Holds the same thirteen names as the inswing table. The PVC and 1 1/2" wood entries have
    ''' swapped first two numbers, the 2" entries use 2.75 and 1.375, and the Ext Sill 1 1/4" wood
    ''' entries sit at the end. Containment still works because the shorter wood name comes before
    ''' its PVC capped form.
    ''' </summary>
    Private Function SetBrickmouldDimensionTTT_Slider2023_buildBMList_Inswing() As Object
        Try
            Dim lstBMTurnedOn As New List(Of BrickMouldEnum)
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.625, 0.8125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.625, 0.8125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.625, 0.8125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.75, 0.875, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.75, 0.875, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.75, 1.375, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.75, 1.375, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.75, 1.375, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.75, 1.375, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 1.3125, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 1.0625, 0.5, 0.25))
            Return lstBMTurnedOn
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try
    End Function
    ''' <summary>
    ''' Every entry in the outswing table has zero for its last two numbers. The table holds twelve
    ''' names and has no Mastergrain entry.
    ''' </summary>
    Private Function SetBrickmouldDimensionTTT_entranceDoor_buildBMList_Outswing() As Object
        Try


            Dim lstBMTurnedOn As New List(Of BrickMouldEnum)
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 2.125, 1, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 2.125, 1, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.625, 1.3125, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("2"" Wood Brickmould", 3.125, 1.5, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 3.125, 1.5, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 3.125, 1.5, 0, 0))
            lstBMTurnedOn.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 3.125, 1.5, 0, 0))

            Return lstBMTurnedOn
        Catch ex As Exception
            Return New List(Of BrickMouldEnum)
        End Try
    End Function

#End Region
#Region "GLOBAL VARIABLES"
    'TRANSFORM CONSTANTS

    'Transform CONSTANTS

#End Region

End Class
