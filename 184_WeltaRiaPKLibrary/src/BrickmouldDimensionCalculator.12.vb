' Turns a window's configuration answers (door panel or sidelite question groups, grille
' appearance, slab, frame, series) into short code strings for glass and energy-rating lookups,
' and reads glass codes and lead times from an attributes table.
' GenerateStandardCodeForEnergyStar2 walks one panel's answers and joins pipe-separated tokens
' only while the checked answers stay standard. The smaller GenerateHingeEnergyStar3 functions
' each translate one backend name, compared in upper case, into a short token, several of them
' falling back to "NR" or "XX". Other helpers shift question order inside a group and hide and
' reset glass performance questions. The database lookups double single quotes before building SQL
' text and swallow exceptions, returning an empty string or zero.
Imports System.Math
Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Builds a code of the form STD|glazing|tint|energy|grille|size from the door panel or
    ''' sidelite group. For example, a Double Sealed Unit with Clear tint, Low E/Argon energy, a
    ''' Georgian grille and size "22 x 36 Half Moon" gives "STD|DSU|CLR|LOWE|GEOR|22X36HM". Empty
    ''' segments are left out, so token positions are not fixed, and the size is the last token.
    ''' </summary>
    Private Function GenerateStandardCodeForEnergyStar2(ByVal oW As Window, ByVal isSidelite As Boolean) As String
        Dim g_Key As String = ""
        Dim g_Energy As String = ""
        Dim g_Tint As String = ""
        Dim g_Glazing As String = ""
        Dim result As String = ""
        ' Starts true and is cleared by any non-standard answer, which stops the tint, energy and
        ' grille lookups that follow.
        Dim blAllAnsweredasStandard As Boolean = True
        Dim g_GlassFamilyQuestion As String = ""
        Dim g_GlassSizeQuestion As String = ""
        Dim g_Method_Question As String = ""
        Dim g_Tint_Question As String = ""
        Dim g_Energy_Question As String = ""
        Dim g_QG1 As String = ""
        Dim glasssize As String = ""

        ' isSidelite picks both the question group and the question names, so a caller must pass
        ' the flag that matches the window's panel.
        If isSidelite Then
            g_QG1 = qgSIDELITEPANEL
        Else
            g_QG1 = qgDOORPANEL
        End If

        If isSidelite Then
            g_GlassFamilyQuestion = qSIDELITEGLASSFAMILY
            g_GlassSizeQuestion = qSIDELITEGLASSSIZE
            g_Method_Question = "Sidelite Standard Glazing Method"
            g_Tint_Question = "Sidelite Standard Glazing Type"
            g_Energy_Question = "Sidelite Energetic Glass"
        Else
            g_GlassFamilyQuestion = qDOORPANELGLASSFAMILY
            g_GlassSizeQuestion = qDOORPANELGLASSSIZE
            g_Method_Question = "Standard Glazing Method"
            g_Tint_Question = "Standard Glazing Type"
            g_Energy_Question = "Energetic Glass"

        End If

        Try
            ' If the group is missing, nothing below is read and glazing and size stay empty, so
            ' the result is the empty string.
            If Not oW.QuestionGroups(g_QG1) Is Nothing Then
                If Not oW.QuestionGroups(g_QG1).Questions(g_GlassFamilyQuestion) Is Nothing Then
                    If Not oW.QuestionGroups(g_QG1).Questions(g_GlassFamilyQuestion).CurrentAnswer Is Nothing Then
                        ' A substring match, so any family whose backend name contains STANDARD
                        ' passes. A missing family question or unanswered family leaves the flag
                        ' true.
                        If Not oW.QuestionGroups(g_QG1).Questions(g_GlassFamilyQuestion).CurrentAnswer.BackendName.ToUpper.Contains("STANDARD") Then
                            blAllAnsweredasStandard = False
                        End If
                    End If
                End If


                If blAllAnsweredasStandard Then
                    If Not oW.QuestionGroups(g_QG1).Questions(g_GlassSizeQuestion) Is Nothing Then
                        ' A missing size question clears the flag and leaves glasssize empty,
                        ' which alone forces an empty result at the final check.
                        glasssize = oW.QuestionGroups(g_QG1).Questions(g_GlassSizeQuestion).CurrentAnswerBackendName
                    Else
                        blAllAnsweredasStandard = False
                    End If

                    ' Upper-casing runs first so the upper-case phrases can match, and spaces are
                    ' removed last. "22 x 36 Round Top" becomes "22 X 36 RT" and then "22X36RT".
                    glasssize = glasssize.ToUpper.Replace("HALF MOON", "HM").Replace("CAMBER TOP", "CT").Replace("ROUND TOP", "RT").Replace(" ", "")

                    If Not oW.QuestionGroups(g_QG1).Questions(g_Method_Question) Is Nothing Then
                        ' Only "Double Sealed Unit" keeps the flag set. The two vent methods still
                        ' set g_Glazing, so they still produce a short code such as
                        ' "STD|CVENT|22X36" because the final check looks only at glazing and
                        ' size. A missing method question leaves g_Glazing empty and the result
                        ' empty.
                        Select Case oW.QuestionGroups(g_QG1).Questions(g_Method_Question).CurrentAnswerBackendName
                            Case "Clear Vent"
                                g_Glazing = "CVENT"
                                blAllAnsweredasStandard = False
                            Case "Low E/Argon Vent"
                                g_Glazing = "LVENT"
                                blAllAnsweredasStandard = False
                            Case "Double Sealed Unit"
                                g_Glazing = "DSU"
                            Case Else
                                blAllAnsweredasStandard = False
                        End Select
                    End If

                    If blAllAnsweredasStandard Then

                        ' A tint other than Clear clears the flag, but the flag is not checked
                        ' again before the energy and grille steps, so those still run.
                        If Not oW.QuestionGroups(g_QG1).Questions(g_Tint_Question) Is Nothing Then
                            Select Case oW.QuestionGroups(g_QG1).Questions(g_Tint_Question).CurrentAnswerBackendName
                                Case "Clear"
                                    g_Tint = "CLR"
                                Case Else
                                    blAllAnsweredasStandard = False
                            End Select
                        End If

                        If Not oW.QuestionGroups(g_QG1).Questions(g_Energy_Question) Is Nothing Then
                            ' An energy answer that matches neither case leaves g_Energy empty,
                            ' and its segment is dropped from the code.
                            Select Case oW.QuestionGroups(g_QG1).Questions(g_Energy_Question).CurrentAnswerBackendName
                                Case "Clear"
                                    g_Energy = "CLR"
                                Case "Low E/Argon"
                                    g_Energy = "LOWE"
                            End Select
                        End If

                        If Not oW.Grilleapp Is Nothing Then
                            ' UnknownIncomplete and every unlisted appearance both give NONE. A
                            ' window with no grille object leaves g_Key empty, and the grille
                            ' segment is dropped.
                            Select Case oW.Grilleapp.GAI
                                Case GrilleAppearanceTypes.UnknownIncomplete
                                    g_Key = "NONE"
                                Case GrilleAppearanceTypes.RectangularGrill
                                    g_Key = "REC"
                                Case GrilleAppearanceTypes.GeorgianGrill
                                    g_Key = "GEOR"
                                Case GrilleAppearanceTypes.SpacerOnly
                                    g_Key = "SLIM"
                                Case Else
                                    g_Key = "NONE"
                            End Select
                        End If

                    End If
                End If
            End If

            ' Both glazing and size must be non-empty. Tint, energy and grille are optional, and
            ' each is appended only when set.
            If g_Glazing <> "" And glasssize <> "" Then
                result = "STD" & "|" & g_Glazing
                If g_Tint <> "" Then
                    result += "|" & g_Tint
                End If
                If g_Energy <> "" Then
                    result += "|" & g_Energy
                End If
                If g_Key <> "" Then
                    result += "|" & g_Key
                End If
                result += "|" & glasssize
            Else
                result = ""
            End If

        Catch ex As Exception

        End Try
        ' An exception anywhere in the Try block is swallowed, so the caller gets whatever result
        ' held when it was thrown, normally the empty string from the start.
        Return result
    End Function
    ''' <summary>
    ''' Matches the upper-cased size text exactly, spaces around the X included: "22 x 48" gives
    ''' "LQ", but "22X48" or any unlisted size gives "XX".
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_GlassSizeDefinition(ByVal OW As Window, ByVal size As String) As String
        Dim result As String = ""

        Select Case size.ToUpper
            Case "22 X 36", "20 X 36", "8 X 36"
                result = "LT"
            Case "22 X 48", "8 X 48", "7 X 48", "6 X 48"
                result = "LQ"
            Case "22 X 64", "20 X 64", "7 X 64", "8 X 64"
                result = "LH"
            Case "NO GLASS"
                result = "NG"
            Case Else
                result = "XX"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Chooses the sidelite or door-panel question set from the product type, reads the glass
    ''' family answer, maps it to a supplier token, and for non-standard suppliers picks that
    ''' supplier's sidelite or door-panel glass-name question.
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_ThermoSpecs(ByVal ow As Window) As String

        Dim result As String = ""
        Dim glassfamily As String
        Dim g_GlassFamilyQuestion As String = ""
        Dim g_GlassSizeQuestion As String = ""
        Dim g_Method_Question As String = ""
        Dim g_Tint_Question As String = ""
        Dim g_Energy_Question As String = ""
        Dim g_QG1 As String = ""
        Dim glasssupplier As String
        Dim glassname As String
        Dim glassname_question As String
        Dim la As Boolean = True


        ' Entrance doors set no group or question names, so the family lookup below gets empty
        ' names for them.
        If ow.producttype = ProductTypes.Sidelite Then
            g_QG1 = qgSIDELITEPANEL
            g_GlassFamilyQuestion = qSIDELITEGLASSFAMILY
            g_GlassSizeQuestion = qSIDELITEGLASSSIZE
            g_Method_Question = "Sidelite Standard Glazing Method"
            g_Tint_Question = "Sidelite Standard Glazing Type"
            g_Energy_Question = "Sidelite Energetic Glass"
        ElseIf ow.producttype = ProductTypes.EntranceDoor Then
            la = False
        Else
            g_QG1 = qgDOORPANEL
            g_GlassFamilyQuestion = qDOORPANELGLASSFAMILY
            g_GlassSizeQuestion = qDOORPANELGLASSSIZE
            g_Method_Question = "Standard Glazing Method"
            g_Tint_Question = "Standard Glazing Type"
            g_Energy_Question = "Energetic Glass"
        End If


        glassfamily = GetAnswerBackendName(ow, g_QG1, g_GlassFamilyQuestion)
        glasssupplier = GenerateHingeEnergyStar3_GlassSupplier(ow, glassfamily)
        ' Only "NR" and "NG" stop the name-question selection. "NOTRATED" and the empty token for
        ' NO GLASS both fall to Case Else and continue.
        Select Case glasssupplier
            Case "NR", "NG"
                la = False
            Case Else
                la = True
        End Select
        If la Then
            ' Standard glass returns at this point, before any glass-name question is chosen.
            If glasssupplier = "ST" Then Return result


            glassname = ""
            glassname_question = ""
            ' The sidelite branch is chosen by comparing question names, so entrance doors, whose
            ' names are empty, fall to the door-panel branch.
            If g_GlassFamilyQuestion = qSIDELITEGLASSFAMILY Then
                Select Case glasssupplier
                    Case "NV"
                        glassname_question = qSIDELITEGLASSNOVATECH
                    Case "OD"
                        glassname_question = qSIDELITEGLASSODL
                    Case "VS"
                        glassname_question = qSIDELITEGLASSVERRESELECT
                    Case "VA"
                        glassname_question = qSIDELITEGLASSVITREART
                    Case "FG"
                        glassname_question = "Sidelite Fusion Glass Name"
                    Case "TR"
                        glassname_question = qSIDELITEGLASSTRIMLITE
                End Select
            Else
                Select Case glasssupplier
                    Case "NV"
                        glassname_question = qDOORPANELGLASSNOVATECH
                    Case "OD"
                        glassname_question = qDOORPANELGLASSODL
                    Case "VS"
                        glassname_question = qDOORPANELGLASSVERRESELECT
                    Case "VA"
                        glassname_question = qDOORPANELGLASSVITREART
                    Case "FG"
                        glassname_question = "Fusion Glass Name"
                    Case "TR"
                        glassname_question = qDOORPANELGLASSTRIMLITE
                End Select
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Complete-line and quick-ship variants of a family map to the same token. NO GLASS gives an
    ''' empty string, while bored or cut-out panels and any unrecognised family give "NR", and the
    ''' specialty families give "NOTRATED".
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_GlassSupplier(ByVal ow As Window, ByVal SupplierName As String) As String
        Dim result As String = ""

        Select Case SupplierName.ToUpper
            Case "BORE NO GLASS", "CUT OUT - NO GLASS, WITH GLASS MOULDING"
                result = "NR"
            Case "NO GLASS"
                result = ""
            Case "FUSION COMPLETE LINE GLASS"
                result = "FG"
            Case "NOVATECH COMPLETE LINE GLASS", "NOVATECH QUICK SHIP GLASS"
                result = "NV"
            Case "ODL COMPLETE LINE GLASS"
                result = "OD"
            Case "SPECIALTY COMPLETE LINE GLASS", "SPECIALTY QUICK SHIP GLASS"
                result = "NOTRATED"
            Case "STANDARD COMPLETE LINE", "STANDARD QUICK SHIP"
                result = "ST"
            Case "TRIMLITE COMPLETE LINE GLASS", "TRIMLITE QUICK SHIP GLASS"
                result = "TR"
            Case "VERRE COMPLETE LINE SELECT", "VERRE QUICK SHIP SELECT"
                result = "VS"
            Case "VITRE-ART COMPLETE LINE GLASS", "VITRE-ART QUICK SHIP GLASS"
                result = "VA"
            Case Else
                result = "NR"
        End Select

        Return result
    End Function
    Private Function GenerateHingeEnergyStar3_GlassName(ByVal ow As Window, ByVal GlassName As String) As String
        Dim result As String = ""

        Select Case GlassName.ToUpper
            Case ""
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Only the literal UNANSWERED gives "NR". Any other unmatched value, the empty string
    ''' included, returns an empty string because there is no Case Else. "LOW E" and "LOW E/ARGON"
    ''' map to different tokens.
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_GlassEnergy(ByVal ow As Window, ByVal GlassEnergy As String) As String
        Dim result As String = ""

        Select Case GlassEnergy.ToUpper
            Case "UNANSWERED"
                result = "NR"
            Case "LOW E"
                result = "LW"
            Case "LOW E/ARGON"
                result = "LE"
            Case "CLEAR"
                result = "CL"
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Compared in upper case, so "Clear" and "CLEAR" both give "CL". Any unlisted tint, the empty
    ''' string included, gives "NR".
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_GlassTint(ByVal ow As Window, ByVal GlassTint As String) As String
        Dim result As String = ""

        Select Case GlassTint.ToUpper
            Case "CLEAR"
                result = "CL"
            Case "BRONZE"
                result = "BZ"
            Case "GREY"
                result = "BZ"
            Case Else
                result = "NR"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Input is upper-cased first, so a method answer such as "Clear Vent" matches. Both vent
    ''' methods give VT, and elevation vents with either grille type give EVTG.
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_ThermoGlazing(ByVal ow As Window, ByVal Glazing As String) As String
        '(required, can’t be “null”) 
        'DT = Double Insulating Glass, TT = Triple Insulating Glass, 
        'VT = Vent, MB = Miniblind, EVT = Elevation Vent, EVTG = Elevation Vent with Grills, HFG = Half Moon with Georgian Grills 
        'No Answers “NR”

        Dim result As String = ""

        Select Case Glazing.ToUpper
            Case "DOUBLE SEALED UNIT"
                result = "DT"
            Case "TRIPLE SEALED UNIT"
                result = "TT"
            Case "LOW E/ARGON VENT", "CLEAR VENT"
                result = "VT"
            Case "MINI-BLINDS, RAISE/LOWER AND TILT, LOW E"
                result = "MB"
            Case "ELEVATION VENT"
                result = "EVT"
            Case "ELEVATION VENT WITH GEORGIAN GRILLS", "ELEVATION VENT WITH RECTANGULAR GRILLS"
                result = "EVTG"
            Case "HALF MOON WITH GEORGIAN GRILLS"
                result = "HFG"
            Case Else
                result = "NR"
        End Select

        Return result
    End Function
    ''' <summary>
    ''' A null window or a missing grille object returns an empty string rather than "NR". Georgian
    ''' and rectangular grilles both give "G&lt;1", and flat glass and UnknownIncomplete both give
    ''' "NG".
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_GrillsType(ByVal ow As Window) As String
        '(required, can’t be “null”) 
        'G<1 = Grills that don’t go through to the second panel of glass 
        'G>1 = Grills that do go through to the second panel of glass (must be value for all other Glazing Designs) 
        'NG = No grills 
        'No Answers NR

        Dim result As String = ""

        If Not ow Is Nothing Then
            If Not ow.Grilleapp Is Nothing Then
                Select Case ow.Grilleapp.GAI
                    Case GrilleAppearanceTypes.GeorgianGrill, GrilleAppearanceTypes.RectangularGrill
                        result = "G<1"
                    Case GrilleAppearanceTypes.CommonGrillDimensions
                        result = "G>1"
                    Case GrilleAppearanceTypes.UnknownIncomplete, GrilleAppearanceTypes.Flatglass
                        result = "NG"
                    Case Else
                        result = "NR"
                End Select
            End If
        End If

        Return result
    End Function



    ''' <summary>
    ''' Each listed slab name gives "NX00" and unlisted names give an empty string.
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_SlabDefinition(ByVal ow As Window, ByVal slabbackendname As String) As String
        Dim result As String = ""
        'note: all Slabs should have a STEEL core so ---> for Steel Slab make sure to specify in the Slab’s backend name or in the attribute 
        'Gather Info from Frame “Slab” questions: Steel Door Style

        'NX00: Steel Doors

        Select Case slabbackendname.ToUpper
            Case "1-PANEL 36 XE"
                result = "NX00"
            Case "1-PANEL 48 XE"
                result = "NX00"
            Case "1P36CLASSIC"
                result = "NX00"
            Case "1P48CLASSIC"
                result = "NX00"
            Case "2-PANEL 36 XE SLAB"
                result = "NX00"
            Case "2-PANEL 48 XE SLAB"
                result = "NX00"
            Case "3-PANEL XE SLAB"
                result = "NX00"
            Case "5-PANEL LINEA"
                result = "NX00"
            Case "95 2-PANEL 48 XE SLAB"
                result = "NX00"
            Case "95 IN 2PBT"
                result = "NX00"
            Case "95 IN SOHO"
                result = "NX00"
            Case "ERA"
                result = "NX00"
            Case "FLUSH N600"
                result = "NX00"
            Case "MUNDO SLAB"
                result = "NX00"
            Case "OSO SLAB"
                result = "NX00"
            Case "SOHO"
                result = "NX00"
            Case "TAO"
                result = "NX00"
            Case "VICTORIA SLAB"
                result = "NX00"
            Case "VOG SLAB"
                result = "NX00"
            Case Else
                result = ""
        End Select
        ' The fiberglass check runs after the name match and overrides it, so a fiberglass slab
        ' gives "NR" whatever its name.
        If IsFiberglassSlab(ow) Then
            result = "NR"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Every product type gives "WD" except entrance doors and flush panel patio doors, which give
    ''' "N/A".
    ''' </summary>
    Private Function GenerateHingeEnergyStar3_FrameDefinition(ByVal ow As Window) As String
        Dim result As String = "WD"

        Select Case ow.producttype
            Case ProductTypes.EntranceDoor
                result = "N/A"
            Case ProductTypes.FlushPanelPatioDoor
                result = "N/A"
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Returns true for every window whose seriesid is not 18.
    ''' </summary>
    Private Function HasLumaOldFrame(ByVal ow As Window) As Boolean
        '(Frames → Frame, Internal Options ‘On’) 
        '(only if Option ‘Frame Vintage’ = ‘Pre August 2017) 
        '(assuming every non-Insulbar Luma is Old format, they should report as such). 
        'Compare to current answer “Insulbar Frame”, it is ‘New’ 
        'Else Assume Old 
        Dim result As Boolean = True
        ' For seriesid 18, disabled internal options give false. With them enabled, "Insulbar
        ' Frame" gives false, and "Pre August 2017" or any other vintage answer keeps the default
        ' true.
        If ow.seriesid = 18 Then
            If IsInternalOptionsEnabled(ow) Then
                Dim fval As String = GetAnswerBackendName(ow, qgFRAME, qFRAME__LUMA_FRAME_VINTAGE)
                If fval.ToUpper = ("Insulbar Frame").ToUpper() Then
                    result = False
                ElseIf fval.ToUpper = ("Pre August 2017").ToUpper() Then
                    result = True
                End If
            Else
                result = False
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' True only when the slab is not fiberglass and the steel slab question exists, is visible and
    ''' is answered "Executive Panel" in any letter case. QGName is passed separately from
    ''' isSidelite, so the caller must pair the group with the matching question.
    ''' </summary>
    Private Function HasExecutivePanel(ByVal ow As Window, ByVal QGName As String, ByVal isSidelite As Boolean) As Boolean
        'Steel Door: SLAB: Executive Panel
        'just has to have it
        Dim result As Boolean = False
        ' The sidelite flag switches only the question name, not the group searched.
        Dim q As String = qDOORPANELSTEELSLAB
        If isSidelite Then
            q = qSIDELITESTEELSLAB
        End If
        If Not IsFiberglassSlab(ow) Then
            If Not ow.QuestionGroups(QGName) Is Nothing Then
                If Not ow.QuestionGroups(QGName).Questions(q) Is Nothing Then
                    If ow.QuestionGroups(QGName).Questions(q).Visible Then
                        If Not ow.QuestionGroups(QGName).Questions(q).CurrentAnswer Is Nothing Then
                            If ow.QuestionGroups(QGName).Questions(q).CurrentAnswer.BackendName.ToUpper = ("Executive Panel").ToUpper() Then
                                result = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Opens a slot at order source by shifting every question whose order lies in source through
    ''' Maximum up by one. With orders 1 to 5, source 3 and Maximum 5, orders 3, 4 and 5 become 4, 5
    ''' and 6, and 3 is then free for a new question.
    ''' </summary>
    Private Sub QuestionGroupReOrder(ByRef oQ As QuestionGroup, ByVal source As Integer, ByVal Maximum As Integer)
        Dim i As Integer
        For i = 0 To oQ.Questions.Count - 1
            If oQ.Questions(i).QuestionOrder >= source And oQ.Questions(i).QuestionOrder <= Maximum Then
                oQ.Questions(i).QuestionOrder += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns -1 for a group with no questions, so a caller adding one after the maximum starts at
    ''' order 0.
    ''' </summary>
    Private Function GetMaxOrderFromQuestionGroup(ByVal oQ As QuestionGroup) As Integer
        Dim i As Integer
        Dim maxorder As Integer = -1
        For i = oQ.Questions.Count - 1 To 0 Step -1
            If oQ.Questions(i).QuestionOrder >= maxorder Then maxorder = oQ.Questions(i).QuestionOrder
        Next
        Return maxorder
    End Function

    ''' <summary>
    ''' Backend names are matched exactly, letter case included. Matching questions stay in the
    ''' group and are only hidden, with numeric values reset to 0 and text values to an empty
    ''' string.
    ''' </summary>
    Private Sub GlassDetailCleanUP(ByVal oQ As QuestionGroup)
        'remove the following from backend questions:
        'U value metric
        'U value imperial
        'Solar Heat Gain coefficient
        'Visible Transmittance
        'Zone
        'Model NRCAN
        'Sidelite U value metric
        'Sidelite U value imperial
        'Sidelite Solar Heat Gain coefficient
        'Sidelite Visible Transmittance
        'Sidelite Model NRCAN
        'Sidelite Zone
        Dim i As Integer
        ' Walks the questions from last to first. Nothing is removed, so the order does not change
        ' which questions are reset.
        For i = oQ.Questions.Count - 1 To 0 Step -1
            Select Case oQ.Questions(i).BackendName
                Case "U value metric", "U value imperial", "Solar Heat Gain Coefficient", "Visible Transmittance"
                    oQ.Questions(i).Visible = False
                    oQ.Questions(i).CurrentFloatValue = 0
                Case "Zone", "Model NRCAN"
                    oQ.Questions(i).Visible = False
                    oQ.Questions(i).CurrentStringValue = ""
                Case "Sidelite U value metric", "Sidelite U value imperial", "Sidelite Solar Heat Gain Coefficient", "Sidelite Visible Transmittance"
                    oQ.Questions(i).Visible = False
                    oQ.Questions(i).CurrentFloatValue = 0
                Case "Sidelite Model NRCAN", "Sidelite Zone"
                    oQ.Questions(i).Visible = False
                    oQ.Questions(i).CurrentStringValue = ""
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Looks up Lookupcode as Attr1 in the pricing table's attribute group and returns the first
    ''' column, Attr2. If several rows match, the last one read wins. No row or any failure returns
    ''' an empty string.
    ''' </summary>
    Private Function GetGlassCode(ByVal Lookupcode As String) As String
        Dim sql As String
        ' Doubling single quotes keeps a code such as O'X from ending the SQL string literal
        ' early.
        Lookupcode = Lookupcode.Replace("'", "''")
        sql = "Select Attr2,attr3,attrvalue,flddesc from attributes " & _
        "WHERE GroupID = " & PanelToSizeFilterGetPricingTable() & " and Attr1 = '" & Lookupcode & "'"
        Dim result As String = ""
        Try
            Dim dt As DataTable = Nothing
            FillAttributeDataset(sql, dt)
            If Not dt Is Nothing Then
                For Each orow As DataRow In dt.Rows
                    result = orow(0).ToString
                Next
            End If

        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>
    ''' Builds two lookup codes from the window's panel answers, escapes both, and returns every
    ''' matching attr3 joined by commas. Rows "A" and "B" give "A,B", and no match gives an empty
    ''' string.
    ''' </summary>
    Private Function GetStandardGlassCode(ByVal ow As Window) As String
        Dim sql, code1, code2, groupid As String
        Dim result As String = ""
        Dim sidelite As Boolean = False
        If ow.producttype = ProductTypes.Sidelite Then sidelite = True
        code1 = PanelToSizeFilterGlassSTD_GenerateLookupCode1(ow, sidelite).Replace("'", "''")
        code2 = PanelToSizeFilterGlassSTD_GenerateLookupCode2(ow, sidelite).Replace("'", "''")
        groupid = "561"
        sql = "select attr3 from attributes where groupid = " & groupid & " and attr1 = '" & code1 & "' and attr2 = '" & code2 & "'"
        Try
            Dim dt As DataTable = Nothing
            FillAttributeDataset(sql, dt)
            If Not dt Is Nothing Then
                For Each orow As DataRow In dt.Rows
                    ' The comma is added only before the second and later values, so there is
                    ' never a leading separator.
                    If result.Length > 0 Then result &= ","
                    result &= orow(0).ToString
                Next

            End If
        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same row lookup as GetGlassCode but returns the attrvalue column (index 2) as an
    ''' integer taken from the last row read.
    ''' </summary>
    Private Function GetGlassLeadTime(ByVal Lookupcode As String) As Integer
        Dim sql As String
        Lookupcode = Lookupcode.Replace("'", "''")
        sql = "Select Attr2,attr3,attrvalue,flddesc from attributes " & _
        "WHERE GroupID = " & PanelToSizeFilterGetPricingTable() & " and Attr1 = '" & Lookupcode & "'"
        Dim result As Integer = 0
        Try
            Dim dt As DataTable = Nothing
            FillAttributeDataset(sql, dt)
            If Not dt Is Nothing Then
                For Each orow As DataRow In dt.Rows
                    ' Val reads leading numeric text, so "12 days" gives 12 and non-numeric text
                    ' gives 0. CInt then rounds half to even, so "4.5" gives 4.
                    result = CInt(Val(orow(2).ToString))
                Next
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

End Class
