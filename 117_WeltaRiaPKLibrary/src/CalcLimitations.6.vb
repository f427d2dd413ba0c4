' Checks a project's configured windows and doors against product rules and records any problem as
' a limitation carrying an error, critical or warning level and an English or French message,
' picked by TranslateToFrench. Each validator walks oCommon.Windows, reads answers by backend name
' through CSSharedFunctions or by walking question groups, and adds limitation objects; most add
' to the project-wide oCommon.LimitationErrors list, but the shaped-toplite check adds to each
' window's own list. Several validators stop after their first hit, so at most one such message
' comes from a call. The validators do not depend on each other, apart from ValidateBrickmould,
' which hands off to its two warning helpers. IsFullSideliteWithFixedSizeDecorativeGlass is a pure
' test that returns a flag and records nothing.
Imports System.Math
Imports ZALDETIA.CommonLibrary
Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

#Region " Constants "

    '************************************************************
    '* Question Group constants
    '************************************************************

#End Region

#Region " Common And Pocket Methods "

    '----------------------------------------------------------------------------
    ' ValidateMasterGrainFrame_ForToplite
    '----------------------------------------------------------------------------
    ' Purpose:  The Mastergrain frame cannot accept shaped toplites - set a
    '           limitation to be sure that no shaped toplites are selected
    '----------------------------------------------------------------------------
    Private Sub ValidateMasterGrainFrame_ForToplite(ByVal oCommon As WeltaRia.VSACommon)
        ' Two passes are needed because the rule is project-wide: one qualifying fiberglass slab
        ' anywhere puts a limitation on every shaped toplite in the project, even ones unrelated
        ' to that slab.
        Dim MasterGrainSlabInProject As Boolean = False
        For Each oWindow As Window In oCommon.Windows
            If Me.IsFiberglassSlab(oWindow) Then
                ' GetAnswerBackendName is called with the .ToUpper on the next line applied
                ' straight to its result, so this code relies on it returning a string and not
                ' Nothing.
                Dim sFGDoorMfg As String = CSSharedFunctions.GetAnswerBackendName(oWindow, "Unit Type", "Fiberglass Door Manufacturer")
                ' Both tests ignore case: the manufacturer answer is upper-cased and compared with
                ' an upper-case literal, and the frame answer and its literal are both upper-cased
                ' before comparing.
                If sFGDoorMfg.ToUpper = "MASTERGRAIN" AndAlso _
                   CSSharedFunctions.GetAnswerBackendName(oWindow, "Unit Type", "Mastergrain Frame").ToUpper = "Mastergrain Frame".ToUpper Then
                    ' Once set, the flag is never cleared, so later windows cannot undo an earlier
                    ' match.
                    MasterGrainSlabInProject = True
                End If
            End If
        Next
        ' If no qualifying slab was found, the second pass is skipped and no toplite is flagged.
        If MasterGrainSlabInProject Then
            For Each oWindow As Window In oCommon.Windows
                ' Only rectangles pass; any other WindowTypes value on a toplite counts as shaped.
                If oWindow.ProductType = ProductTypes.Toplite AndAlso oWindow.Shape <> WindowTypes.Rectangle Then
                    ' Each offending toplite gets its own error limitation, so three shaped
                    ' toplites give three entries.
                    Dim lErr As New WeltaRia.Limitations
                    lErr.LimitationLevel = LimitationLevels.Error
                    If VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                        lErr.Message = "Les impostes non rectangulaires ne peuvent être mise sur un cadre MasterGrain."
                    Else
                        lErr.Message = "MasterGrain Frames cannot accept shaped toplites, only rectangles are allowed."
                    End If
                    ' The limitation goes on the toplite window's own list, not on
                    ' oCommon.LimitationErrors, so it belongs to that unit.
                    oWindow.LimitationErrors.Add(lErr)
                End If
            Next
        End If
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateMastgerGrainSlabSelection
    '----------------------------------------------------------------------------
    ' Purpose:  A Fiberglass slab has Mastergrain as the fiberglass Manufacturer AND
    '           at least one slab question (Slab Style Fiberglass or the type of 
    '           fiberglass texture) is invisible (because Mastergrain only has wood
    '           grain texture available in the none of the slab styles available)
    ' Action:   Set a limitation to advise the user that there is no mastergrain 
    '           slab in the requested style
    '----------------------------------------------------------------------------
    Private Sub ValidateMastgerGrainSlabSelection(ByVal oCommon As WeltaRia.VSACommon)
        ' Checked per window with no early exit, so every failing fiberglass slab from the tested
        ' manufacturer adds its own project-level error.
        For Each oWindow As Window In oCommon.Windows
            If Me.IsFiberglassSlab(oWindow) Then
                Dim sFGDoorMfg As String = CSSharedFunctions.GetAnswerBackendName(oWindow, "Unit Type", "Fiberglass Door Manufacturer")
                ' The same upper-cased manufacturer test as the toplite check decides whether the
                ' window is looked at.
                If sFGDoorMfg.ToUpper = "MASTERGRAIN" Then
                    Dim ValidProduct As Boolean = True
                    Dim sFiberglassTextureAnswer As String = CSSharedFunctions.GetAnswerBackendName(oWindow, "Unit Type", qUNITFIBERGLASSTEXTURE)
                    ' An unanswered texture means the user has not reached this choice yet, so no
                    ' limitation is raised and the window is skipped.
                    If sFiberglassTextureAnswer.ToUpper <> "UNANSWERED" Then
                        'texture is answered - make sure the slab type question is not invisible
                        Dim sGroup As String = ""
                        ' These names stay empty when no slab applies, and the visibility checks
                        ' below test for an empty group name before doing anything.
                        Dim sFGQuestion As String = ""
                        Dim sFGTextureQuestion As String = ""

                        'determine the group names
                        If oWindow.ProductType = ProductTypes.Sidelite Then
                            ' For sidelites, the group, style and texture questions differ from
                            ' those of doors.
                            sGroup = qgSIDELITEPANEL
                            sFGQuestion = "Fiberglass Sidelite Style"
                            sFGTextureQuestion = "Fiberglass Sidelite Texture"
                            ' A sidelite counts as having a slab only when its direct-set option
                            ' contains STEEL. Otherwise the names are cleared, ValidProduct stays
                            ' True, and no limitation is raised.
                            If Not CSSharedFunctions.GetAnswerBackendName(oWindow, "Unit Type", "Direct Set Sidelite Options").ToUpper.Contains("STEEL") Then
                                'no slab was selected
                                sGroup = ""
                                sFGQuestion = ""
                                sFGTextureQuestion = ""
                            End If
                        Else
                            ' Every non-sidelite product type is treated as a door and uses the
                            ' door panel group and the fiberglass slab style question.
                            sGroup = qgDOORPANEL
                            sFGQuestion = qDOORPANEL__FIBERGLASS_SLAB_STYLE
                            sFGTextureQuestion = "Fiberglass Slab Texture"
                        End If

                        'see if the questions are invisible
                        If sGroup <> "" Then
                            ' A hidden style question means the configurator offered no slab for
                            ' the current choices, and this is taken as the failure case.
                            If sFGQuestion <> "" Then
                                ' Any exception from the group or question lookup is swallowed,
                                ' which leaves ValidProduct unchanged, so a lookup that fails
                                ' counts the same as a visible question.
                                Try
                                    If oWindow.QuestionGroups(sGroup).Questions(sFGQuestion).Visible = False Then
                                        ValidProduct = False
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            ' The texture question is checked on its own, so either question being
                            ' hidden is enough to fail the window.
                            If sFGTextureQuestion <> "" Then
                                Try
                                    If oWindow.QuestionGroups(sGroup).Questions(sFGTextureQuestion).Visible = False Then
                                        ValidProduct = False
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        ' The message goes on the project list with no ReferenceToSource, so it
                        ' does not point at a specific question.
                        If ValidProduct = False Then
                            Dim lErr As New WeltaRia.Limitations
                            lErr.LimitationLevel = LimitationLevels.Error

                            Dim bSidelite As Boolean = False
                            ' The sidelite flag only picks the second sentence of the message,
                            ' which tells the user to add glass to get panel choices. Doors get a
                            ' size or glass explanation instead.
                            If oWindow.ProductType = ProductTypes.Sidelite Then
                                bSidelite = True
                            End If

                            ' Both languages build the message in two parts: a shared first
                            ' sentence, then a product-specific sentence added with &=.
                            If VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                lErr.Message = "Panneau de porte Mastergrain non disponible."
                                If bSidelite = True Then
                                    lErr.Message &= " Pour la majorité des lattéraux vous devez ajouter un verre pour avoir un choix de panneau."
                                Else
                                    lErr.Message &= " Aucun choix disponible dû a des limitations de verre ou de dimensions de panneau."
                                End If
                            Else
                                lErr.Message = "MasterGrain slab could not be selected."
                                If bSidelite = True Then
                                    lErr.Message &= " For most sidelites you must add a glass in order to get a choice of panel."
                                Else
                                    lErr.Message &= " No slab could be selected due to size or glass requirements."
                                End If
                            End If
                            oCommon.LimitationErrors.Add(lErr)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    '----------------------------------------------------------------------------
    ' IsFullSideliteWithFixedSizeDecorativeGlass
    '----------------------------------------------------------------------------
    ' Purpose:  Certain fixed sidelites (36-50" wide and full panel height) require 
    '           the decorative glass size to be fixed at the factory to 16-1/4.  In 
    '           these cases the user is NOT allowed to change the decorative glass 
    '           width.
    ' Inputs:   oW: Window to check.
    ' Outputs:  False if the window does NOT require a fixed glass width.   
    '           True if the window does have a fixed glass width.
    '----------------------------------------------------------------------------
    Private Function IsFullSideliteWithFixedSizeDecorativeGlass(ByVal oW As Window) As Boolean
        ' Starts False, so any missing object along the chain makes the function answer False
        ' rather than throw.
        Dim bFullSidelite As Boolean = False
        ' A Nothing window returns False at once.
        If oW Is Nothing = False Then
            If oW.ProductType = ProductTypes.Sidelite Then
                ' Each level is looked up and tested for Nothing before the next is read; the
                ' group and question indexers are called again at every level instead of being
                ' cached.
                If oW.QuestionGroups(qgUNITTYPE) Is Nothing = False Then
                    If oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options") Is Nothing = False Then
                        Dim sSideliteStyle As String = oW.QuestionGroups(qgUNITTYPE).Questions("Direct Set Sidelite Options").CurrentAnswerBackendName
                        ' Exact, case-sensitive match: only this one direct-set answer can
                        ' qualify, and any other answer text returns False.
                        If sSideliteStyle = "PVC Direct Set" Then

                            If oW.Dimensions("Call Width") Is Nothing = False Then
                                If oW.Dimensions("Call Width").CurrentAnswerBackendName Is Nothing = False Then
                                    ' This is a substring test on the call-width backend name, so
                                    ' any backend name that contains "16." qualifies wherever that
                                    ' text appears in it.
                                    If oW.Dimensions("Call Width").CurrentAnswerBackendName.Contains("16.") Then
                                        '40-50" full height sidelite
                                        bFullSidelite = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' True only when the window is a sidelite, has that exact direct-set answer, and has a
        ' matching call width.
        Return bFullSidelite
    End Function

    '----------------------------------------------------------------------------
    ' ValidateBrickmould
    '----------------------------------------------------------------------------
    ' Purpose:  Make sure that the brickmould selected and the frame material are
    '           suitable for one another
    '----------------------------------------------------------------------------
    Private Sub ValidateBrickmould(ByVal oCommon As WeltaRia.VSACommon)
        ' Any unexpected exception ends the whole check silently, and remaining windows are not
        ' validated.
        Try
            ' The Try above covers the whole loop, so an exception on one window also skips every
            ' window after it.
            If oCommon Is Nothing = False AndAlso oCommon.Windows Is Nothing = False Then
                For Each oWindow As Window In oCommon.Windows

                    If oWindow Is Nothing = False Then
                        ' The swing question is read only to make sure the unit-type group exists
                        ' and the swing is answered; doors with no swing question are skipped.
                        Dim oGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups(qgUNITTYPE)
                        If oGroup Is Nothing = False Then
                            Dim oSwing As WeltaRia.Question = oGroup.Questions("Swing Orientation")
                            If oSwing Is Nothing = False Then
                                ' Brickmould, exterior and interior frame answers all come from
                                ' the Frame group, and all three must exist and be answered before
                                ' any rule is tested.
                                Dim oFrameGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups("Frame")
                                If oFrameGroup Is Nothing = False Then
                                    Dim oBrickMouldQuestion As WeltaRia.Question = oFrameGroup.Questions("Brickmould or Nail Fin")
                                    Dim oExtFrameQuestion As WeltaRia.Question = oFrameGroup.Questions("Exterior Frame Material")
                                    Dim oIntQuestion As WeltaRia.Question = oFrameGroup.Questions("Interior Frame Material")

                                    If oBrickMouldQuestion Is Nothing = False AndAlso oExtFrameQuestion Is Nothing = False AndAlso oIntQuestion Is Nothing = False AndAlso _
                                       oBrickMouldQuestion.CurrentAnswerBackendName Is Nothing = False AndAlso oExtFrameQuestion.CurrentAnswerBackendName Is Nothing = False AndAlso oIntQuestion.CurrentAnswerBackendName Is Nothing = False AndAlso oSwing.CurrentAnswerBackendName Is Nothing = False Then
                                        ' Swing is compared in upper case, so "Inswing" and
                                        ' "INSWING" both match. Inswing doors test the exterior
                                        ' frame, and outswing doors test the interior frame.
                                        If oSwing.CurrentAnswerBackendName.ToUpper = "INSWING" Then
                                            '1. Original Warning: for INSWING DOORS: PVC or PVC-Capped brickmould selected AND exterior frame material chosen was wood - limitation must warn the user that this is not allowed
                                            If oBrickMouldQuestion.CurrentAnswerBackendName.Contains("PVC") AndAlso oExtFrameQuestion.CurrentAnswerBackendName = "Wood" Then
                                                ' Any brickmould whose backend name contains "PVC"
                                                ' (plain or capped) on an exterior frame answered
                                                ' exactly "Wood" gets the critical limitation. Exit
                                                ' For ends the scan, so one call records at most one
                                                ' brickmould limitation.
                                                ValidateBrickmould_WarnPVCBMOnWood(oCommon, oBrickMouldQuestion)
                                                Exit For

                                                '2. NEW WARNING: INSWING DOOR - IF WOOD BRICKMOULD SELECTED AND PVC OR ALU EXTERIOR FRAME SELECTED THEN WARNING NEEDS TO POP UP
                                            ElseIf oBrickMouldQuestion.CurrentAnswerBackendName.Contains("Wood Brickmould") AndAlso Not oBrickMouldQuestion.CurrentAnswerBackendName.Contains("PVC Capped") AndAlso (oExtFrameQuestion.CurrentAnswerBackendName.Contains("PVC") Or oExtFrameQuestion.CurrentAnswerBackendName.ToUpper.Contains("ALU")) Then
                                                ' A wood brickmould that is not PVC-capped, on an
                                                ' exterior frame containing "PVC" or, ignoring case,
                                                ' "ALU", only warns. It is tested after the PVC
                                                ' rule, so a window matching both gets the critical
                                                ' message.
                                                ValidateBrickmould_WarnWoodBMOnCapped(oCommon, oBrickMouldQuestion)
                                                Exit For
                                            End If

                                        ElseIf oSwing.CurrentAnswerBackendName.ToUpper = "OUTSWING" Then
                                            '3. Original Warning: for OUTSWING DOORS: PVC or PVC-Capped brickmould selected AND interior frame material chosen was wood - limitation must warn the user that this is not allowed
                                            If oBrickMouldQuestion.CurrentAnswerBackendName.Contains("PVC") And oIntQuestion.CurrentAnswerBackendName = "Wood Inside" Then
                                                ' The outswing version of the PVC rule: the interior
                                                ' frame must be exactly "Wood Inside". As with
                                                ' inswing, the first match ends the loop.
                                                ValidateBrickmould_WarnPVCBMOnWood(oCommon, oBrickMouldQuestion)
                                                Exit For

                                                '4. NEW WARNING: OUTSWING DOOR - IF WOOD BRICKMOULD SELECTED AND PVC INTERIOR FRAME HAVE BEEN SELECTED THEN WARNING HAS TO POP UP
                                            ElseIf oBrickMouldQuestion.CurrentAnswerBackendName.Contains("Wood Brickmould") AndAlso _
                                                  Not oBrickMouldQuestion.CurrentAnswerBackendName.Contains("PVC Capped") AndAlso _
                                                  oIntQuestion.CurrentAnswerBackendName = "PVC Inside" Then

                                                ' Outswing wood brickmould only warns against an
                                                ' interior frame of exactly "PVC Inside"; aluminum
                                                ' is not considered on this side.
                                                ValidateBrickmould_WarnWoodBMOnCapped(oCommon, oBrickMouldQuestion)
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateBrickmould_WarnWoodBMOnCapped
    '----------------------------------------------------------------------------
    ' Purpose:  NEW LIMITATION CODE : WARNING IF WOOD BRICKMOULD IS SELECTED ON CAPPED FRAMES
    '           Create new warning limitation for when a wood brickmould is selected and user is attempting 
    '           to select of PVC or ALU exterior frame material
    '----------------------------------------------------------------------------
    Private Sub ValidateBrickmould_WarnWoodBMOnCapped(ByVal oCommon As WeltaRia.VSACommon, ByVal oBrickmouldQ As WeltaRia.Question)
        ' The warning's only link back to the user's choice is the brickmould question passed in;
        ' the level is Warning, so it can be reviewed rather than blocking.
        Try
            Dim lErr As New WeltaRia.Limitations
            lErr.LimitationLevel = LimitationLevels.Warning
            lErr.LimitationType = LimitationTypes.PriceLimitation
            lErr.Message = "A Wood Brickmould has been selected for a capped frame.  Please verify your choice."
            ' The English message is set first and replaced only when oCommon exists and French is
            ' wanted, so a Nothing oCommon still leaves an English message.
            If oCommon IsNot Nothing AndAlso VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                lErr.Message = "Une moulure à brique en bois a été sélectionnée pour un cadre recouvert.  Veuillez vérifier votre choix."
            End If
            ' If oCommon is Nothing this Add throws, the Catch absorbs it, and nothing is
            ' recorded.
            oCommon.LimitationErrors.Add(lErr)
            lErr.ReferenceToSource = oBrickmouldQ

        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateBrickmould_WarnPVCBMOnWood
    '----------------------------------------------------------------------------
    ' Purpose:  This limitation warns the user not to select PVC or PVC-Capped Brickmoulds on an
    '           uncapped (wood) frame
    '----------------------------------------------------------------------------
    Private Sub ValidateBrickmould_WarnPVCBMOnWood(ByVal oCommon As WeltaRia.VSACommon, ByVal oBrickmouldQ As WeltaRia.Question)
        ' Same shape as the wood-on-capped helper, but the level is Critical, matching the message
        ' that this combination is not allowed rather than something to verify.
        Try
            Dim lErr As New WeltaRia.Limitations
            lErr.LimitationLevel = LimitationLevels.Critical
            lErr.LimitationType = LimitationTypes.PriceLimitation
            lErr.Message = "A PVC or PVC-Capped brickmould has been selected for a wood frame.  This is not allowed by the configuration rules."
            If oCommon IsNot Nothing AndAlso VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                lErr.Message = "Une moulure à brique en PVC ou recouverte de PVC a été sélectionnée pour un cadre non recouvert.  Ceci est interdit par les règles de configuration."
            End If
            ' Added to the project list, with the reference pointing at the brickmould question so
            ' the message leads back to that answer.
            oCommon.LimitationErrors.Add(lErr)
            lErr.ReferenceToSource = oBrickmouldQ

        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateBackset
    '----------------------------------------------------------------------------
    ' Purpose:  make sure that the Call width is suitable for the backset at the time of import.
    '           If the Call Width does not correspond to the backset at the time of import,
    '           introduce a warning limitation.
    '----------------------------------------------------------------------------
    Private Sub ValidateBackset(ByVal oCommon As WeltaRia.VSACommon)
        ' Only the door-like product types listed below are checked; every other type passes
        ' untouched.
        If oCommon Is Nothing = False AndAlso oCommon.Windows Is Nothing = False Then
            For Each oWindow As Window In oCommon.Windows
                If oWindow Is Nothing = False Then
                    If oWindow.ProductType = ProductTypes.Door Or _
                            oWindow.ProductType = ProductTypes.MiddlePanel Or _
                            oWindow.ProductType = ProductTypes.VantLite Or _
                            oWindow.ProductType = ProductTypes.BiFoldD4070 Or _
                            oWindow.ProductType = ProductTypes.TriFoldMDEC Or _
                            oWindow.ProductType = ProductTypes.TriFoldD4070 Then
                        '*** 2003.06.25: Added WeltaRia.ProductTypes.Door To list of ProductTypes
                        'to be validated in order to satisfy issue 0000279

                        If oWindow.Dimensions("Call Width") Is Nothing = False Then
                            ' The call width is taken from the display name rather than the
                            ' backend name, because only its first two characters are needed.
                            If oWindow.Dimensions("Call Width").CurrentAnswer Is Nothing = False Then
                                ' Leaving out this Nothing check would let a missing display name
                                ' reach Left, which returns an empty string for Nothing, so no
                                ' width branch would match anyway.
                                Dim sCallWidthDisplay As String = oWindow.Dimensions("Call Width").CurrentAnswer.DisplayName
                                If sCallWidthDisplay Is Nothing = False Then
                                    ' Left takes the first two characters: a display name starting
                                    ' with "34" gives "34", and a one-digit width would give a
                                    ' digit plus whatever follows it.
                                    Dim sCallWidthVal As String = Microsoft.VisualBasic.Left(sCallWidthDisplay, 2)
                                    ' The hardware group and its backset question are used without
                                    ' a Nothing check, so a door without them would raise an
                                    ' exception here.
                                    Dim oBSQ As WeltaRia.Question = oWindow.QuestionGroups(qgHARDWARE).Questions("Bore Backset")
                                    If oBSQ.CurrentAnswerBackendName Is Nothing = False Then
                                        Dim sBackSetValue As String = oBSQ.CurrentAnswerBackendName
                                        ' The width sets which backset is standard: widths 24, 28,
                                        ' 29, 30 and 32 expect 2 3/8, and widths 34, 35, 36 and 42
                                        ' expect 2 3/4.
                                        If sBackSetValue <> Nothing Then
                                            '*** 2003.06.25: changed sCallWidthVal from 34 to 32 in order to
                                            'satisfy issue 0000279

                                            '2.75 backset width
                                            If sCallWidthVal = "32" Or sCallWidthVal = "30" Or sCallWidthVal = "28" Or sCallWidthVal = "24" Or sCallWidthVal = "29" Then
                                                'only the slab case is concerned
                                                Dim sSlabMaterial As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, qSLABMATERIAL)
                                                ' The slab style is looked up only for steel or
                                                ' fiberglass slabs and stays empty for other
                                                ' materials, so the Contains tests below match
                                                ' nothing for them.
                                                Dim sSlabStyle As String = ""
                                                If sSlabMaterial = "STEEL" Then
                                                    sSlabStyle = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANEL__STEEL_SLAB_STYLE)
                                                ElseIf sSlabMaterial = "FIBERGLASS" Then
                                                    sSlabStyle = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANEL__FIBERGLASS_SLAB_STYLE)
                                                End If

                                                ' A 2 3/4 backset on a narrow slab raises the
                                                ' warning, except at width 32 when the slab style
                                                ' contains either of the two checked spellings; that
                                                ' window is then skipped with Continue For.
                                                If sBackSetValue.Contains("2 3/4") Then
                                                    If sCallWidthVal = "32" Then
                                                        If (sSlabStyle.Contains("CRAFTSMAN")) Then Continue For
                                                        If (sSlabStyle.Contains("CRAFSTMAN")) Then Continue For
                                                    End If
                                                    'If the backset is 2 3/4 but the callwidth is 2 3/8 the the warning is as follows. 
                                                    Dim lErr As New WeltaRia.Limitations
                                                    lErr.LimitationLevel = LimitationLevels.Warning
                                                    lErr.LimitationType = LimitationTypes.PriceLimitation
                                                    ' The message names 2 3/8 because that is the
                                                    ' standard for this width group; the user's 2 3/4
                                                    ' answer is being questioned.
                                                    lErr.Message = "The standard backset for this size of slab is 2 3/8. Please verify your answer."
                                                    If oCommon IsNot Nothing AndAlso VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                                        lErr.Message = "L'écartement standard est de 2 3/8 pour cette grandeur de panneau. Veuillez vérifier votre réponse"
                                                    End If
                                                    oCommon.LimitationErrors.Add(lErr)
                                                    ' The reference points at the backset question
                                                    ' rather than the call width, since that is the
                                                    ' answer the message asks the user to verify.
                                                    lErr.ReferenceToSource = oWindow.QuestionGroups(qgHARDWARE).Questions("Bore Backset")
                                                    ' Return leaves the whole method, so one call
                                                    ' records at most one backset warning and later
                                                    ' doors are not checked.
                                                    Return

                                                End If


                                                '#1A REVISIONS: ADDED STEEL OR ALUMINUM OR FIBERGLASS TO CALL WIDTH 33-36" SECTION OF CONTROL
                                                '2 3/8 Backset width
                                            ElseIf sCallWidthVal = "34" Or sCallWidthVal = "35" Or sCallWidthVal = "36" Or sCallWidthVal = "42" Then  '3-8 adding call width of 42
                                                ' For the wide group, a 2 3/8 backset is the
                                                ' mismatch; no slab-style exception applies here.
                                                If sBackSetValue.Contains("2 3/8") Then
                                                    'If the backset is 2 3/8 but the callwidth is 2 3/4 the the warning is as follows. 
                                                    Dim lErr As New WeltaRia.Limitations
                                                    lErr.LimitationLevel = LimitationLevels.Warning
                                                    lErr.LimitationType = LimitationTypes.PriceLimitation
                                                    lErr.Message = "The standard backset for this size of slab is 2 3/4. Please verify your answer."
                                                    If oCommon IsNot Nothing AndAlso VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                                        lErr.Message = "L'écartement standard est de 2 3/4 pour cette grandeur de panneau. Veuillez vérifier votre réponse"
                                                    End If
                                                    oCommon.LimitationErrors.Add(lErr)
                                                    lErr.ReferenceToSource = oWindow.QuestionGroups(qgHARDWARE).Questions("Bore Backset")
                                                    ' As in the narrow-width branch, the first warning
                                                    ' ends the scan of all remaining windows.
                                                    Return
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateSlabAndGMColor
    '----------------------------------------------------------------------------
    ' Purpose:      This validation method is being added to ensure that if the
    '               color of the slab and the grain matched frame material are 
    '               different and neither the slab or grain matched frame material
    '               is being painted then a warning limitation will pop up.
    '----------------------------------------------------------------------------
    Private Sub ValidateSlabAndGMColor(ByVal oCommon As WeltaRia.VSACommon)
        ' Works out which frame sides are PVC-type and which are painted, then warns only when a
        ' cream-white frame-options answer is present and the painted sides do not cover the PVC
        ' ones.
        If oCommon Is Nothing = False AndAlso oCommon.Windows Is Nothing = False Then
            For Each oWindow As Window In oCommon.Windows
                If oWindow Is Nothing = False Then
                    Dim oCFGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups(qgCOLORFINISH)
                    If oCFGroup Is Nothing = False Then
                        Dim oCreamWhiteQuestion As WeltaRia.Question = oCFGroup.Questions("Frame Options Color")
                        Dim oColorQ As WeltaRia.Question = oCFGroup.Questions("Color")
                        If oColorQ Is Nothing = False Then
                            ' Defaults to "White" when the color has no string value; this text
                            ' goes into the message unless the slab is fiberglass.
                            Dim sSlabColor As String = "White"
                            If oColorQ.CurrentStringValue Is Nothing = False Then
                                sSlabColor = oColorQ.CurrentStringValue
                            End If
                            Dim lBlnPvcSlab As Boolean = False
                            Dim lBlnPvcGrain As Boolean = False
                            Dim lBlnPvcSlabPainted As Boolean = False
                            Dim lBlnPvcGrainPainted As Boolean = False
                            Dim lBlnFiberglass As Boolean = False

                            ' Without a Frame group, all material flags stay False, so the check
                            ' below can never pass and the warning depends only on the cream-white
                            ' answer.
                            Dim oFrameGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups("Frame")
                            If oFrameGroup Is Nothing = False Then
                                ' Both this question and the interior post question feed the
                                ' slab-side flag; either one containing "PVC" sets it.
                                Dim oExterior As WeltaRia.Question = oFrameGroup.Questions("Interior Frame Material")
                                If oExterior Is Nothing = False AndAlso oExterior.CurrentAnswerBackendName Is Nothing = False Then
                                    If oExterior.CurrentAnswerBackendName.Contains("PVC") Then
                                        lBlnPvcSlab = True
                                    End If
                                End If
                                Dim oInterior As WeltaRia.Question = oFrameGroup.Questions("Interior Post Material")
                                If oInterior Is Nothing = False AndAlso oInterior.CurrentAnswerBackendName Is Nothing = False Then
                                    If oInterior.CurrentAnswerBackendName.Contains("PVC") Then
                                        lBlnPvcSlab = True
                                    End If
                                End If
                                ' The grain-side flag is set by an exterior frame containing "PVC"
                                ' or "Aluminum", or by a multipurpose moulding answer containing
                                ' "MOULDING" in any case.
                                Dim oExtFrame As WeltaRia.Question = oFrameGroup.Questions("Exterior Frame Material")
                                If oExtFrame Is Nothing = False AndAlso oExtFrame.CurrentAnswerBackendName Is Nothing = False Then
                                    If oExtFrame.CurrentAnswerBackendName.Contains("PVC") Or oExtFrame.CurrentAnswerBackendName.Contains("Aluminum") Then
                                        lBlnPvcGrain = True
                                    End If
                                End If
                                Dim oPVCMM As WeltaRia.Question = oFrameGroup.Questions("PVC Multipurpose moulding")
                                If oPVCMM Is Nothing = False AndAlso oPVCMM.CurrentAnswerBackendName Is Nothing = False Then
                                    If oPVCMM.CurrentAnswerBackendName.ToUpper.Contains("MOULDING") Then
                                        lBlnPvcGrain = True
                                    End If
                                End If

                            End If

                            ' Fiberglass only changes the wording of the message and has no part
                            ' in deciding whether to warn.
                            lBlnFiberglass = Me.IsFiberglassSlab(oWindow)
                            Dim oCFFrameGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups(qgCOLORFINISH)
                            If oCFFrameGroup Is Nothing = False Then
                                Dim oPaint As WeltaRia.Question = oCFFrameGroup.Questions("Paint")
                                If oPaint Is Nothing = False AndAlso oPaint.CurrentAnswerBackendName Is Nothing = False Then
                                    ' The exterior side counts as painted only when the paint
                                    ' answer covers the exterior and the exterior paint color's
                                    ' backend name contains "all" (case-sensitive).
                                    If oPaint.CurrentAnswerBackendName = "Exterior" Or oPaint.CurrentAnswerBackendName = "Yes (Exterior and Interior Same)" Or oPaint.CurrentAnswerBackendName = "Yes (Exterior and Interior Different)" Then
                                        Dim oExt As WeltaRia.Question = oCFFrameGroup.Questions("Exterior Paint Color")
                                        If oExt Is Nothing = False AndAlso oExt.CurrentAnswer Is Nothing = False Then
                                            If oExt.CurrentAnswerBackendName.Contains("all") Then
                                                lBlnPvcGrainPainted = True
                                            End If
                                        End If
                                    End If
                                    ' The interior side works the same way and sets the slab-side
                                    ' painted flag.
                                    If oPaint.CurrentAnswerBackendName = "Interior" Or oPaint.CurrentAnswerBackendName = "Yes (Exterior and Interior Same)" Or oPaint.CurrentAnswerBackendName = "Yes (Exterior and Interior Different)" Then
                                        Dim oInt As WeltaRia.Question = oCFFrameGroup.Questions("Interior Paint Color")
                                        If oInt Is Nothing = False AndAlso oInt.CurrentAnswer Is Nothing = False Then
                                            If oInt.CurrentAnswerBackendName.Contains("all") Then
                                                lBlnPvcSlabPainted = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' The check passes only when every PVC-flagged side is painted.
                            ' Example: PVC interior, no PVC exterior and a qualifying interior
                            ' paint gives True, so no warning. With neither side flagged, it stays
                            ' False and the warning depends only on the cream-white answer.
                            Dim blnSlabCheck As Boolean = False
                            If lBlnPvcSlab = True And lBlnPvcGrain = False Then
                                If lBlnPvcSlabPainted = True Then
                                    blnSlabCheck = True
                                End If
                            ElseIf lBlnPvcGrain = True And lBlnPvcSlab = False Then
                                If lBlnPvcGrainPainted Then
                                    blnSlabCheck = True
                                End If
                            ElseIf lBlnPvcSlab = True And lBlnPvcGrain = True Then
                                If lBlnPvcSlabPainted = True And lBlnPvcGrainPainted = True Then
                                    blnSlabCheck = True
                                End If
                            End If

                            ' The answer must match the cream-white backend name exactly; with any
                            ' other frame-options color, no warning is raised whatever the paint
                            ' state.
                            If blnSlabCheck = False AndAlso oCreamWhiteQuestion Is Nothing = False AndAlso oCreamWhiteQuestion.CurrentAnswerBackendName = "Cream White (#137)" Then
                                Dim lErr As New WeltaRia.Limitations
                                lErr.LimitationLevel = LimitationLevels.Warning
                                lErr.LimitationType = LimitationTypes.PriceLimitation
                                ' For fiberglass slabs the color text is replaced by a phrase
                                ' about the original finish, and this is repeated in French below
                                ' because the English value of sSlabColor would otherwise carry
                                ' over.
                                If lBlnFiberglass Then
                                    sSlabColor = "with their original fiberglass finish"
                                End If
                                lErr.Message = "The Cream White Frame Options are selected. If not chosen to be painted, slab(s) will remain " & sSlabColor & " and glass moulding and sweep will remain white #141"
                                If oCommon IsNot Nothing AndAlso VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                    If lBlnFiberglass Then
                                        sSlabColor = "avec leur fini fibre de verre original"
                                    End If
                                    lErr.Message = "Les options de cadre blanc crème ont été sélectionnées. A moins de choisir de les peinturer, les panneaux resteront " & sSlabColor & " et les moulures a vitrail et le(s) balai(s) resteront Blanc #141"
                                End If
                                oCommon.LimitationErrors.Add(lErr)
                                ' The reference is looked up again by group and name and points at
                                ' the frame-options color question tested above.
                                lErr.ReferenceToSource = oWindow.QuestionGroups(qgCOLORFINISH).Questions("Frame Options Color")
                                ' Exit For ends the scan, so one project gets at most one
                                ' cream-white warning.
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateSliderRequiredPanels
    '----------------------------------------------------------------------------
    ' Purpose:  If BFD or TFD with Slider option in the Right panel, then one more 
    '               required panels question has to be answered.
    ' Revisions: Dec-6-2008 issue#41 Don't let user finish for without finishing with 
    '               all required answers.
    '----------------------------------------------------------------------------
    Private Sub ValidateSliderRequiredPanels(ByVal oCommon As WeltaRia.VSACommon)
        ' For each window where both tests pass, raises an error when no visible required-panel
        ' question has an answer containing YES, so nothing is built without a panel.
        If oCommon Is Nothing = False AndAlso oCommon.Windows Is Nothing = False Then
            For Each oWindow As Window In oCommon.Windows
                If oWindow Is Nothing = False Then
                    If IsInternalOptionsEnabled(oWindow) AndAlso IsThisASliderDoor(oWindow) Then
                        Dim slideMeterSide As String = ""
                        ' Reads the unit-type group's question that has the same name as the group
                        ' and upper-cases its answer; only answers containing PANEL or GLASS go on
                        ' to the required-panel scan.
                        slideMeterSide = CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, qgUNITTYPE).ToUpper
                        If slideMeterSide.Contains("PANEL") Or slideMeterSide.Contains("GLASS") Then
                            ' Despite its name, this flag turns True once some visible
                            ' required-panel question is answered with a backend name containing
                            ' YES (any case), and that True is what lets the window pass.
                            Dim reqNotAnswered As Boolean = False
                            Dim requiredPanelQ As WeltaRia.Question = Nothing
                            If oWindow.QuestionGroups("Required Panels") Is Nothing = False Then
                                For Each oQuest As WeltaRia.Question In oWindow.QuestionGroups("Required Panels").Questions
                                    If oQuest.Visible Then
                                        ' The first visible question is kept as the reference
                                        ' target, whether or not it is answered.
                                        If requiredPanelQ Is Nothing Then
                                            requiredPanelQ = oQuest
                                        End If
                                        ' Hidden questions are ignored completely, and visible but
                                        ' unanswered ones count as not YES.
                                        If oQuest.CurrentAnswer Is Nothing = False Then
                                            If oQuest.CurrentAnswerBackendName.ToUpper.Contains("YES") Then
                                                reqNotAnswered = True
                                            End If
                                        End If
                                    End If
                                Next
                                ' No visible YES answer, including the case of no visible
                                ' questions at all, gives a blocking error; requiredPanelQ is then
                                ' still Nothing if nothing was visible.
                                If reqNotAnswered = False Then
                                    'Throw a come back for a required panels
                                    Dim lErr As New WeltaRia.Limitations
                                    lErr.LimitationLevel = LimitationLevels.Error
                                    lErr.LimitationType = LimitationTypes.PriceLimitation
                                    If VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                        lErr.Message = "Sélectionnez un panneau, autrement rien ne sera produit dans l'usine."
                                    Else
                                        lErr.Message = "Select a panel, otherwise nothing will be produced in the plant."
                                    End If
                                    oCommon.LimitationErrors.Add(lErr)
                                    ' No Exit For follows, so every slider window that fails adds
                                    ' its own error.
                                    lErr.ReferenceToSource = requiredPanelQ
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    '----------------------------------------------------------------------------
    ' ValidateValenciaOnToplites
    '----------------------------------------------------------------------------
    ' Purpose:  Not enough space on top of sidelites to have the bars vertical
    '           thus need to switch to a standard design
    ' Revisions:  [2012/04/18] VALENCIA TOPLITE SPACING CALC ERROR 
    '----------------------------------------------------------------------------
    Private Sub ValidateValenciaOnToplites(ByVal oCommon As WeltaRia.VSACommon)
        ' oCommon and its Windows collection are used without Nothing checks here.
        For Each oWin As WeltaRia.Window In oCommon.Windows
            If oWin.ProductType = ProductTypes.Toplite Then
                If oWin.Grilleapp Is Nothing = False Then
                    ' Grille application codes 0 and 10 are skipped with Continue For, which moves
                    ' on to the next window.
                    Select Case oWin.Grilleapp.GAI
                        Case 0, 10
                            Continue For
                    End Select
                    'we only care about standard looking grills
                    If oWin.Grillepattern Is Nothing = False AndAlso oWin.Grillepattern.GPI = 5 Then
                        ' Stays False unless the calculation completes with a short spacing, so an
                        ' exception anywhere in the Try means no warning.
                        Dim bViol As Boolean = False
                        Dim dVerticleSpacing As Single = 0.0F
                        Try
                            Dim dBarSpace As Single = 0.0F
                            dBarSpace = GetGrilleBarSpacing(oWin)
                            'output of this is based on Outside grilles, so the bar space needs to be subtracted (twice???)
                            Dim dGlassHeight As Single = CSSharedFunctions.GetDimensionAnswerFloatValue(oWin, "Frame Height")
                            ' The transom material decides how much frame is taken off the frame
                            ' height to get the glass height; a material containing neither PVC
                            ' nor WOOD keeps the full frame height.
                            Dim sTransomMaterial As String = CSSharedFunctions.GetAnswerBackendName(oWin, "Frame", "Transom Frame Material").ToUpper
                            Dim dFurtingFrameHeight As Single = 0.0F
                            If sTransomMaterial.Contains("PVC") Then
                                '2012/04/18 VALENCIA TOPLITE SPACING CALC ERROR
                                dGlassHeight = dGlassHeight - 3
                            ElseIf sTransomMaterial.Contains("WOOD") Then
                                ' Example: frame height 12 with a wood transom gives 10.3125. A
                                ' bar spacing of 5 then leaves 5.3125, which passes; the same
                                ' toplite with a PVC transom gives 12 - 3 - 5 = 4 and warns.
                                dGlassHeight = CSng(dGlassHeight - 1.6875)
                            End If
                            dVerticleSpacing = dGlassHeight - dBarSpace
                            ' Anything under 5 inches of vertical bar is a violation; exactly 5.0
                            ' passes.
                            If dVerticleSpacing < 5.0F Then bViol = True  'insure that the grills will be at least 5 inches long
                        Catch ex As Exception

                        End Try

                        If bViol Then
                            Dim lErr As New WeltaRia.Limitations
                            lErr.LimitationLevel = LimitationLevels.Warning
                            ' This is a warning of type VSAE with no ReferenceToSource, and one is
                            ' added for each violating toplite, since the loop has no early exit.
                            lErr.LimitationType = LimitationTypes.VSAE
                            If VSAUtils.CommonConstants.TranslateToFrench(oCommon) Then
                                lErr.Message = "Il y as moins de 5"" entre le bas du verre de votre imposte et la barre de soutient du carrelage Valence. Si vous désirez avoir des barres qui font toute la hauteur, changez le modèle de carrelage pour Standard."
                            Else
                                lErr.Message = "There is less than 5"" from the bottom of the glass to the vertical bar in your toplite's Valencia grills. If you desire for your bars going the full height of the unit, change your grill pattern to Standard."
                            End If
                            oCommon.LimitationErrors.Add(lErr)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

#End Region

End Class
