' Checks a door configuration's units (oCommon.Windows) and appends Limitations entries to
' oCommon.LimitationErrors, switching each message to French when TranslateToFrench(oCommon) is
' true. The routines check three things: frame height against the range allowed by a custom slab
' height answer, dark exterior paint on PVC moulding or capping (looked up in the attributes
' table), and whether caming and hinge color codes agree across the door, sidelite and transom
' units. The caming check depends on a fixed order of calls: build and score codes, filter them to
' the main pattern with FilterCollectionToGetMainCamingPatern, then test each part with
' DoesContainCamingPatern. DoesContainShapedGlass reports whether any unit's glass size answer
' names a shaped glass.
Imports System.Data.SqlClient
Imports System.String
Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.WindowClassLibrary
Imports WeltaRia.Win32API
Imports WeltaRia.CommonConstants
Imports ZALDETIA.Componentpicker3
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices

Partial Public Class CalcLimitations
    Inherits GeneratedScript_CalcLimitations

    ''' <summary>
    ''' Scans door-type units for a custom "Call Height" selection and adds a Required exclusion
    ''' when the unit's Height falls outside the range that selection allows. The upper limit is the
    ''' matched answer's FloatValue, and the lower limit is that value minus an offset picked from
    ''' the backend name. Only the first unit found out of range is reported, because the method
    ''' then returns.
    ''' </summary>
    Private Sub ValidateCustomHeight(oCommon As VSACommon)
        For Each oWindow As Window In oCommon.Windows
            Dim oFrameDimension As Dimension
            Select Case oWindow.ProductType
                ' "Door To Sidelite" matches every ProductTypes value from Door through Sidelite
                ' inclusive, in addition to the two named values.
                Case ProductTypes.EntryDoor, ProductTypes.PatioDoor, ProductTypes.Door To ProductTypes.Sidelite
                    oFrameDimension = oWindow.Dimensions("Call Height")
                    Dim limHeight As Single = -1
                    Dim maxheight As Single = -1
                    Dim HeightName As String = ""
                    ' The limits are computed only when the dimension exists, has a current
                    ' answer, is visible and its own Value is negative. Otherwise both limits stay
                    ' at -1 and the range check below is skipped for this unit.
                    If Not IsNothing(oFrameDimension) AndAlso Not IsNothing(oFrameDimension.CurrentAnswer) AndAlso oFrameDimension.Visible AndAlso oFrameDimension.Value < 0 Then
                        For Each oAnswer As Answer In oFrameDimension.Answers
                            ' Plain And evaluates both operands, and only visible answers with a
                            ' positive FloatValue can supply a limit.
                            If oAnswer.Visible And oAnswer.FloatValue > 0 Then
                                ' An answer is matched when its DisplayName appears inside the
                                ' current answer's BackendName, so the order of Answers decides
                                ' which one wins if several match.
                                If oFrameDimension.CurrentAnswer.BackendName.Contains(oAnswer.DisplayName) Then
                                    Dim nGrillValue As Single = 0
                                    ' The offset is chosen by the first substring test that hits.
                                    ' "79" or "75 7/8" gives 60.625, "83" or "84" gives 5, "95"
                                    ' gives 11, and any other name leaves 0, which makes both
                                    ' limits equal.
                                    If oFrameDimension.CurrentAnswer.BackendName.Contains("79") Or oFrameDimension.CurrentAnswer.BackendName.Contains("75 7/8") Then
                                        nGrillValue = 60.625!
                                    ElseIf oFrameDimension.CurrentAnswer.BackendName.Contains("83") Or oFrameDimension.CurrentAnswer.BackendName.Contains("84") Then
                                        nGrillValue = 5
                                    ElseIf oFrameDimension.CurrentAnswer.BackendName.Contains("95") Then
                                        nGrillValue = 11
                                    End If
                                    ' Worked case: FloatValue 96 with "95" in the backend name
                                    ' gives limHeight 96 and maxheight 96 - 11 = 85.
                                    limHeight = oAnswer.FloatValue
                                    maxheight = limHeight - nGrillValue
                                    HeightName = oAnswer.DisplayName
                                    ' Leaves the answer loop after the first match.
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    Dim sSwingOrientation As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgUNITTYPE, "Swing Orientation")
                    ' Outswing lowers only the upper limit by a quarter inch. In the 96/85 case
                    ' the allowed range becomes 85 to 95.75. When no answer matched, limHeight
                    ' goes from -1 to -1.25 and stays non-positive.
                    If (sSwingOrientation.ToUpper.Contains("OUTSWING")) Then limHeight -= 0.25
                    ' Both limits are positive only when a matching answer was found above.
                    If limHeight > 0 And maxheight > 0 Then
                        ' The bounds themselves are allowed. With 85 to 95.75, a height of 95.75
                        ' passes and a height of 96 fails.
                        If oWindow.Height > limHeight Or oWindow.Height < maxheight Then
                            Dim lim As New Limitations
                            lim.LimitationLevel = LimitationLevels.Required
                            lim.LimitationType = LimitationTypes.Exclusion
                            lim.Message = "Custom Height " & HeightName & " Slab allows a Frame Height between " & maxheight & """ and " & limHeight & """"
                            If Not oCommon Is Nothing Then
                                If TranslateToFrench(oCommon) Then
                                    lim.Message = "Hauteur Non Standard " & HeightName & " La hauteur du cadre peut varier entre " & maxheight & """ et " & limHeight & """"
                                End If
                                ' The limitation points at the "Frame Height" dimension rather
                                ' than the "Call Height" dimension that supplied the limits.
                                lim.ReferenceToSource = oWindow.Dimensions("Frame Height")
                                oCommon.LimitationErrors.Add(lim)
                            End If
                            ' Stops the whole scan, so later units are not checked once one unit
                            ' fails.
                            Exit Sub
                        End If
                        ' A unit within range lets the loop continue to the next unit, as do
                        ' units without a match.
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns "Dark" when any attributes row in group 35 whose Attr1 equals ColorName has
    ''' AttrValue "DARK" (any case), and "" otherwise. Callers test the result with Len.
    ''' </summary>
    Private Function Validate_If_Dark_color(ColorName As String) As String
        Dim Dt As DataTable = Nothing
        Dim result As String = ""
        ' Single quotes in the color name are doubled so that the name stays inside the SQL string
        ' literal.
        Dim strSQL As String = "Select AttrValue from attributes where groupid = 35 and Attr1 = '" & Microsoft.VisualBasic.Strings.Replace(ColorName, "'", "''") & "'"
        ' Dt starts as Nothing and is expected to be filled by FillAttributeDataset. If it stays
        ' Nothing, the method returns "".
        FillAttributeDataset(strSQL.ToString, Dt)
        If Not Dt Is Nothing Then
            For Each dr As DataRow In Dt.Rows
                If Not dr Is Nothing Then
                    ' The loop does not exit early, so one dark row among several rows is enough.
                    If dr(0).ToString.ToUpper = "DARK" Then result = "Dark"
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Adds at most one Recommended exclusion per call, because each point that adds a limitation
    ''' is followed by Exit For. A PVC/PVC glass moulding on a door or sidelite panel is checked
    ''' first, then a PVC exterior frame on an inswing unit, each only when its exterior color looks
    ''' up as dark.
    ''' </summary>
    Private Sub ValidateExteriorPVCPaint(oCommon As VSACommon)
        Dim thisResult As Limitations
        Dim qComponent As Question = Nothing
        Dim strExteriorColor As String
        Dim msg As String = "You have selected a PVC Glass Moulding to be painted a dark color.  This is strongly discouraged. An aluminum exterior moulding would have a better resistance to heat buildup."
        If Not oCommon Is Nothing Then
            If TranslateToFrench(oCommon) Then
                msg = "Vous avez sélectionné une moulure à vitrail peinte d'une couleur foncée. Ceci est fortement déconseillé. Une moulure à vitrail en aluminium résiterait mieux à un accroissement de chaleur."
            End If
        End If

        For Each oWindow As Window In oCommon.Windows
            ' Either panel's moulding answer can trigger the check. The comparison is exact, so
            ' the backend name must equal "PVC Interior / PVC Exterior".
            If GetQuestionCurrentBackendName(oWindow, qgDOORPANEL, "Glass Moulding", True, "") = "PVC Interior / PVC Exterior" OrElse GetQuestionCurrentBackendName(oWindow, qgSIDELITEPANEL, "Sidelite Glass Moulding", True, "") = "PVC Interior / PVC Exterior" Then
                ' qComponent is declared once before the loop and is not reset inside it.
                strExteriorColor = GetExteriorComponentColor(oWindow, qComponent, "Glass Moulding")
                If Len(strExteriorColor) > 0 AndAlso Len(Validate_If_Dark_color(strExteriorColor)) > 0 Then
                    thisResult = New Limitations
                    thisResult.LimitationLevel = LimitationLevels.Recommended
                    thisResult.LimitationType = LimitationTypes.Exclusion
                    thisResult.Message = "You have selected a PVC Glass Moulding to be painted a dark color. This is strongly discouraged. An aluminum exterior moulding would have a better resistance to heat buildup."
                    If Not oCommon Is Nothing Then
                        If TranslateToFrench(oCommon) Then
                            thisResult.Message = "Vous avez sélectionné une moulure à vitrail peinte d'une couleur foncée. Ceci est fortement déconseillé. Une moulure à vitrail en aluminium à l'extérieur résiterait mieux à un accroissement de chaleur."
                        End If
                    End If
                    ' The limitation points at the door panel's "Glass Moulding" question when it
                    ' is visible, otherwise at the visible sidelite one.
                    If Not oWindow.QuestionGroups(qgDOORPANEL) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgDOORPANEL).Questions("Glass Moulding") Is Nothing AndAlso
                       oWindow.QuestionGroups(qgDOORPANEL).Questions("Glass Moulding").Visible Then
                        thisResult.ReferenceToSource = oWindow.QuestionGroups(qgDOORPANEL).Questions("Glass Moulding")
                    ElseIf Not oWindow.QuestionGroups(qgSIDELITEPANEL) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Glass Moulding") Is Nothing AndAlso
                       oWindow.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Glass Moulding").Visible Then
                        thisResult.ReferenceToSource = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions("Sidelite Glass Moulding")
                    End If
                    ' When neither question is visible, nothing is added, yet the Exit For below
                    ' still ends the scan.
                    If Not thisResult.ReferenceToSource Is Nothing Then oCommon.LimitationErrors.Add(thisResult)
                    Exit For
                End If
            End If
            ' Plain And evaluates both lookups. The frame check runs only for a PVC exterior frame
            ' material combined with an "Inswing" swing orientation.
            If GetQuestionCurrentBackendName(oWindow, "Frame", "Exterior Frame Material", True, "") = "PVC" And GetQuestionCurrentBackendName(oWindow, qgUNITTYPE, "Swing Orientation", True, "") = "Inswing" Then
                strExteriorColor = GetExteriorComponentColor(oWindow, qComponent, "Frame")
                ' Unlike the moulding check, this one also requires qComponent to be set.
                If Len(strExteriorColor) > 0 AndAlso Len(Validate_If_Dark_color(strExteriorColor)) > 0 AndAlso Not qComponent Is Nothing Then
                    thisResult = New Limitations
                    thisResult.LimitationLevel = LimitationLevels.Recommended
                    thisResult.LimitationType = LimitationTypes.Exclusion
                    thisResult.Message = "You have selected PVC exterior capping to be painted a dark color. This is strongly discouraged. Aluminum capping would have a better resistance to heat buildup."
                    If Not oCommon Is Nothing Then
                        If TranslateToFrench(oCommon) Then
                            thisResult.Message = "Vous avez sélectionné un recouvrement extérieur de PVC d'une couleur foncée. Ceci est fortement déconseillé. Un recouvrement extérieur en aluminium résiterait mieux à un accroissement de chaleur."
                        End If
                    End If
                    ' Refers to the "Frame Material" question of the "Frame" group, not the
                    ' "Exterior Frame Material" question tested above.
                    thisResult.ReferenceToSource = oWindow.QuestionGroups("Frame").Questions("Frame Material")
                    oCommon.LimitationErrors.Add(thisResult)
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gathers the caming answer for the door, door-transom, transom and sidelite parts plus the
    ''' hinge answer, maps each to a compatibility code, and scores each code token by how many
    ''' caming parts share it. It then keeps only the top-scoring tokens as the main pattern. When
    ''' that pattern is too spread out, a single "none match" warning is raised; otherwise each part
    ''' whose code lacks every pattern token gets its own Recommended exclusion.
    ''' </summary>
    Private Sub ValidateCamingAndHingeColors(oCommon As VSACommon)
        Dim strGlassSideliteCaming As String = ""
        Dim strGlassSideliteCamingDisplayName As String = ""
        Dim bSideliteOneAnswerOnly As Boolean = False
        Dim strGlassDoorCaming As String = ""
        Dim strGlassDoorCamingDisplayName As String = ""
        Dim bDoorOneAnswerOnly As Boolean = False
        Dim strHingeConfig As String = ""
        Dim strHingeConfigDisplayName As String = ""
        Dim strGlassTransomCamingDisplayName As String = ""
        Dim strGlassTransomCaming As String = ""
        Dim bTransomOneAnswerOnly As Boolean = False
        Dim strGlassDoorTransomCaming As String = ""
        Dim strGlassDoorTransomCamingDisplayName As String = ""
        Dim bDoorTransomOneAnswerOnly As Boolean = False
        Dim oHinge As Object = Nothing
        Dim oCamingSidelite As Object = Nothing
        Dim oCamingDoor As Object = Nothing
        Dim oCamingTransom As Object = Nothing
        Dim oCamingTransomUnit As Object = Nothing
        Dim strSideliteCaming As String
        Dim strDoorTransomCaming As String
        Dim strDoorCaming As String
        Dim strTransomCaming As String
        Dim strHingeCaming As String
        Dim strFullCodeSet As String
        Dim oControlGroupsSequence As Microsoft.VisualBasic.Collection
        Dim colKeyValuePair As Collections.Generic.KeyValuePair(Of String, Integer)
        Dim ColKeyValuePairVal As Integer
        Dim arrString() As String
        Dim ItemNumber As Integer
        Dim bFrenchPlease As Boolean
        ' Each part has a single slot, so when several units of the same kind qualify, the last
        ' one in oCommon.Windows overwrites the earlier ones.
        For Each oWindow As Window In oCommon.Windows
            If oWindow.ProductType = ProductTypes.Sidelite Then
                If Not oWindow.QuestionGroups(qgSIDELITEPANEL) Is Nothing Then
                    ' Sidelite caming counts only when the glass family is answered with something
                    ' other than "UNANSWERED" or "NO GLASS" and the caming question has a current
                    ' answer.
                    If Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswer Is Nothing AndAlso
                       (Not (oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName.ToUpper = "UNANSWERED") And
                        Not (oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSFAMILY).CurrentAnswer.BackendName.ToUpper = "NO GLASS")) AndAlso
                       Not oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).CurrentAnswer Is Nothing Then
                        strGlassSideliteCaming = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).CurrentAnswer.BackendName
                        strGlassSideliteCamingDisplayName = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).CurrentAnswer.DisplayName
                        oCamingSidelite = oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING)
                        If oWindow.QuestionGroups(qgSIDELITEPANEL).Questions(qSIDELITEGLASSCAMING).VisibleAnswerCount <= 1 Then bSideliteOneAnswerOnly = True
                    End If
                End If
            ElseIf oWindow.ProductType = ProductTypes.Door Or oWindow.ProductType = ProductTypes.Transom Then
                If Not oWindow.QuestionGroups(qgDOORPANEL) Is Nothing Then
                    ' Door-panel caming uses the same rule, but "Standard Complete Line" glass is
                    ' also excluded.
                    If Not oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY) Is Nothing AndAlso
                       Not oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer Is Nothing AndAlso
                       (Not (oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName.ToUpper = "UNANSWERED") And
                        Not (oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName.ToUpper = "NO GLASS") And
                        Not (oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswer.BackendName.ToUpper = "Standard Complete Line".ToUpper)) AndAlso
                       Not oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer Is Nothing Then
                        If oWindow.ProductType = ProductTypes.Door Then
                            ' A Door unit without an "Operation / Venting" question records no
                            ' caming at all.
                            If Not oWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting") Is Nothing Then
                                ' A Door unit whose operation is "Transom" fills the door-transom
                                ' slot. Any other answer fills the plain door slot.
                                If oWindow.QuestionGroups(qgUNITTYPE).Questions("Operation / Venting").CurrentAnswerBackendName = "Transom" Then
                                    strGlassDoorTransomCaming = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                                    strGlassDoorTransomCamingDisplayName = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.DisplayName
                                    oCamingTransom = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING)
                                    If oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).VisibleAnswerCount <= 1 Then bDoorTransomOneAnswerOnly = True
                                Else
                                    strGlassDoorCaming = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                                    strGlassDoorCamingDisplayName = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.DisplayName
                                    oCamingDoor = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING)
                                    If oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).VisibleAnswerCount <= 1 Then bDoorOneAnswerOnly = True
                                End If
                            End If
                        Else
                            ' A unit of ProductType Transom fills its own transom slot, separate
                            ' from the door-transom slot.
                            strGlassTransomCaming = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.BackendName
                            strGlassTransomCamingDisplayName = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).CurrentAnswer.DisplayName
                            oCamingTransomUnit = oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING)
                            If oWindow.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).VisibleAnswerCount <= 1 Then bTransomOneAnswerOnly = True
                        End If
                    End If
                End If
            End If

            ' The hinge is read from any unit type whose hinge question is visible and answered,
            ' and the last such unit wins.
            If Not oWindow.QuestionGroups(qgHARDWARE) Is Nothing AndAlso
               Not oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE) Is Nothing AndAlso
               oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE).Visible AndAlso
               Not oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE).CurrentAnswer Is Nothing Then
                strHingeConfig = oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE).CurrentAnswer.BackendName
                strHingeConfigDisplayName = oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE).CurrentAnswer.DisplayName
                oHinge = oWindow.QuestionGroups(qgHARDWARE).Questions(qHINGETYPE)
            End If
        Next

        strSideliteCaming = ""
        strDoorTransomCaming = ""
        strDoorCaming = ""
        strTransomCaming = ""
        strHingeCaming = ""

        If strGlassSideliteCaming.Length > 0 Then
            ' The first argument selects the lookup kind: True for caming answers and False for
            ' the hinge configuration.
            strSideliteCaming = GetCamingOrHingeCompatibilityCode(True, strGlassSideliteCaming)
        End If

        If strGlassDoorCaming.Length > 0 Then
            strDoorCaming = GetCamingOrHingeCompatibilityCode(True, strGlassDoorCaming)
        End If

        If strGlassDoorTransomCaming.Length > 0 Then
            strDoorTransomCaming = GetCamingOrHingeCompatibilityCode(True, strGlassDoorTransomCaming)
        End If

        If strGlassTransomCaming.Length > 0 Then
            strTransomCaming = GetCamingOrHingeCompatibilityCode(True, strGlassTransomCaming)
        End If

        If strHingeConfig.Length > 0 Then
            strHingeCaming = GetCamingOrHingeCompatibilityCode(False, strHingeConfig)
        End If

        strFullCodeSet = ""

        ' Only the four caming codes go into the combined set, in the order door, sidelite,
        ' transom, door-transom. The hinge code is tested against the pattern later but never
        ' scores it.
        BuildFullCodeString(strFullCodeSet, strDoorCaming)
        BuildFullCodeString(strFullCodeSet, strSideliteCaming)
        BuildFullCodeString(strFullCodeSet, strTransomCaming)
        BuildFullCodeString(strFullCodeSet, strDoorTransomCaming)

        If strFullCodeSet.Length > 0 Then
            'Add the diff code in a collection
            oControlGroupsSequence = New Microsoft.VisualBasic.Collection()
            ' Each pipe-separated token becomes one entry. If the split produces an empty token,
            ' it is contained in all four strings and scores 4.
            arrString = strFullCodeSet.Split("|"c)
            For ItemNumber = 0 To arrString.Length - 1
                ' The score counts how many caming parts contain the token, from 0 to 4. For
                ' example, door "A|B", sidelite "A" and transom "C" give A = 2, B = 1 and C = 1.
                ColKeyValuePairVal = 0
                ' String.Contains is case-sensitive, so a code that is not upper case does not
                ' match its own uppercased token and scores lower.
                If strDoorCaming.Contains(arrString(ItemNumber).ToUpper) Then ColKeyValuePairVal += 1
                If strSideliteCaming.Contains(arrString(ItemNumber).ToUpper) Then ColKeyValuePairVal += 1
                If strTransomCaming.Contains(arrString(ItemNumber).ToUpper) Then ColKeyValuePairVal += 1
                If strDoorTransomCaming.Contains(arrString(ItemNumber).ToUpper) Then ColKeyValuePairVal += 1

                ' Entries go into a 1-based VB Collection as KeyValuePair(token, score), which is
                ' the shape both helper methods below read back.
                colKeyValuePair = New Collections.Generic.KeyValuePair(Of String, Integer)(arrString(ItemNumber).ToUpper, ColKeyValuePairVal)
                oControlGroupsSequence.Add(colKeyValuePair)
            Next

            'Next check for each section to see if it's in the general pattern.
            If oControlGroupsSequence.Count > 0 Then
                bFrenchPlease = False
                bFrenchPlease = TranslateToFrench(oCommon)

                'Filter Code to get the main Pattern.
                FilterCollectionToGetMainCamingPatern(oControlGroupsSequence)
                'Evaluate if the collection contain the majority of code.
                If oControlGroupsSequence.Count >= oCommon.Windows.Count And oControlGroupsSequence.Count > 1 Then
                    Dim thisLimitation As New Limitations
                    thisLimitation.LimitationLevel = LimitationLevels.Recommended
                    thisLimitation.LimitationType = LimitationTypes.Exclusion
                    thisLimitation.ReferenceToSource = oHinge
                    If bFrenchPlease = False Then
                        thisLimitation.Message = "Please review your choices regarding caming and hinges colors, none of them matches."
                    Else
                        thisLimitation.Message = "Veuillez révisez vos choix de couleur pour les pentures et les baguettes dans les verres, aucun de vos choix n'est identique."
                    End If
                    oCommon.LimitationErrors.Add(thisLimitation)
                Else
                    'Check if hinge color match with the main pattern.
                    If DoesContainCamingPatern(oControlGroupsSequence, strHingeCaming) = False And strHingeCaming <> "" Then
                        Dim thisLimitation As New Limitations
                        thisLimitation.LimitationLevel = LimitationLevels.Recommended
                        thisLimitation.LimitationType = LimitationTypes.Exclusion
                        thisLimitation.ReferenceToSource = oHinge
                        If bFrenchPlease = False Then
                            thisLimitation.Message = "Your hinge color doesn't match with the selected caming(s) in your door configuration."
                        Else
                            thisLimitation.Message = "Votre choix de couleur de penture ne s'harmonise pas bien avec les couleurs de baguettes sélectionnée(s)."
                        End If
                        oCommon.LimitationErrors.Add(thisLimitation)
                    End If
                    'Check if transom caming match with the main pattern.
                    If DoesContainCamingPatern(oControlGroupsSequence, strTransomCaming) = False And strTransomCaming <> "" Then
                        Dim thisLimitation As New Limitations
                        thisLimitation.LimitationLevel = LimitationLevels.Recommended
                        thisLimitation.LimitationType = LimitationTypes.Exclusion
                        thisLimitation.ReferenceToSource = oCamingTransomUnit
                        If bFrenchPlease = False Then
                            thisLimitation.Message = "The caming in your transom doesn't match with the other camings in your door configuration"
                        Else
                            thisLimitation.Message = "Votre choix de baguettes pour l'imposte n'est pas similaire aux autres réponses sélectionnées dans la configuration de votre porte."
                        End If
                        oCommon.LimitationErrors.Add(thisLimitation)
                    End If
                    'Check if door transom caming match with the main pattern.
                    If DoesContainCamingPatern(oControlGroupsSequence, strDoorTransomCaming) = False And strDoorTransomCaming <> "" Then
                        Dim thisLimitation As New Limitations
                        thisLimitation.LimitationLevel = LimitationLevels.Recommended
                        thisLimitation.LimitationType = LimitationTypes.Exclusion
                        thisLimitation.ReferenceToSource = oCamingTransom
                        If bFrenchPlease = False Then
                            thisLimitation.Message = "The caming in your Transom unit doesn't match with the other camings in your door configuration"
                        Else
                            thisLimitation.Message = "Votre choix de baguettes pour l'imposte n'est pas similaire aux autres réponses sélectionnées dans la configuration de votre porte."
                        End If
                        oCommon.LimitationErrors.Add(thisLimitation)
                    End If
                    'Check if sidelite caming match with the main pattern.
                    If DoesContainCamingPatern(oControlGroupsSequence, strSideliteCaming) = False And strSideliteCaming <> "" Then
                        Dim thisLimitation As New Limitations
                        thisLimitation.LimitationLevel = LimitationLevels.Recommended
                        thisLimitation.LimitationType = LimitationTypes.Exclusion
                        thisLimitation.ReferenceToSource = oCamingSidelite
                        If bFrenchPlease = False Then
                            thisLimitation.Message = "The caming in your sidelite unit doesn't match with the other camings in your door configuration"
                        Else
                            thisLimitation.Message = "Votre choix de baguettes pour le verre dans le volet latéral n'est pas similaire aux autres réponses sélectionnées dans la configuration de votre porte."
                        End If
                        oCommon.LimitationErrors.Add(thisLimitation)
                    End If
                    'Check if door caming match with the main pattern.
                    If DoesContainCamingPatern(oControlGroupsSequence, strDoorCaming) = False And strDoorCaming <> "" Then
                        Dim thisLimitation As New Limitations
                        thisLimitation.LimitationLevel = LimitationLevels.Recommended
                        thisLimitation.LimitationType = LimitationTypes.Exclusion
                        thisLimitation.ReferenceToSource = oCamingDoor
                        If bFrenchPlease = False Then
                            thisLimitation.Message = "The caming in your door unit doesn't match with the other camings in your door configuration"
                        Else
                            thisLimitation.Message = "Votre choix de baguettes pour le verre dans la porte n'est pas similaire aux autres réponses sélectionnées."
                        End If
                        oCommon.LimitationErrors.Add(thisLimitation)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when StringToCheck, compared in upper case, contains the key of any entry in
    ''' the collection. An empty collection gives False, and an empty key gives True for any string.
    ''' </summary>
    Private Function DoesContainCamingPatern(aKeyPairCol As Collection, StringToCheck As String) As Boolean
        Dim bDoesContain As Boolean = False
        Dim nNumberColl As Integer = 1
        ' VB Collection indexes run from 1 to Count. The loop keeps going after a hit, but the
        ' result does not change.
        While nNumberColl <= aKeyPairCol.Count
            If StringToCheck.ToUpper.Contains(CType(aKeyPairCol.Item(nNumberColl), KeyValuePair(Of String, Integer)).Key.ToUpper) Then bDoesContain = True
            nNumberColl += 1
        End While
        Return bDoesContain
    End Function

    ''' <summary>
    ''' Returns True when any unit's visible, answered glass size backend name contains HALF,
    ''' CAMBER, OVAL, ARCH, ROUND or SCROLL. Sidelite units are read from the sidelite panel, and
    ''' every other product type from the door panel.
    ''' </summary>
    Private Function DoesContainShapedGlass(oCommon As VSACommon) As Boolean
        Dim result As Boolean = False
        For Each oWindow As Window In oCommon.Windows
            Dim strQGroup As String = ""
            Dim strQuestionLine As String = ""
            If oWindow.ProductType = ProductTypes.Sidelite Then
                strQGroup = qgSIDELITEPANEL
                strQuestionLine = qSIDELITEGLASSSIZE
            Else
                strQGroup = qgDOORPANEL
                strQuestionLine = qDOORPANELGLASSSIZE
            End If
            ' An exception while reading one unit is swallowed, and the scan moves on to the next
            ' unit.
            Try
                If Not oWindow.QuestionGroups(strQGroup) Is Nothing AndAlso
                    Not oWindow.QuestionGroups(strQGroup).Questions(strQuestionLine) Is Nothing AndAlso
                    oWindow.QuestionGroups(strQGroup).Questions(strQuestionLine).Visible AndAlso
                    Not oWindow.QuestionGroups(strQGroup).Questions(strQuestionLine).CurrentAnswer Is Nothing Then
                    Dim strGlassSize As String = oWindow.QuestionGroups(strQGroup).Questions(strQuestionLine).CurrentAnswer.BackendName.ToUpper
                    If strGlassSize.Contains("HALF") Then result = True
                    If strGlassSize.Contains("CAMBER") Then result = True
                    If strGlassSize.Contains("OVAL") Then result = True
                    If strGlassSize.Contains("ARCH") Then result = True
                    If strGlassSize.Contains("ROUND") Then result = True
                    If strGlassSize.Contains("SCROLL") Then result = True
                    ' Stops at the first unit with shaped glass. Because result is never reset, it
                    ' stays True.
                    If result Then Exit For
                End If
            Catch ex As Exception
                'just trap it and let the code continue
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Trims the scored collection in place so that only the top-scoring entries remain. Entries
    ''' scoring 0 are also left in place, because they can never beat the starting high score of 0.
    ''' </summary>
    Private Sub FilterCollectionToGetMainCamingPatern(ByRef aKeyPairCol As Collection)
        Dim CurrentHighScore As Integer = -1
        Dim CurrentHighScoreItem As Integer = -1
        Dim i As Integer
        Dim j As Integer
        Dim bNewHighScore As Boolean = True
        Dim ColKeyValuePairVal As KeyValuePair(Of String, Integer)
        ' Each pass removes one entry. The loop ends on a pass that finds no entry to remove,
        ' which leaves CurrentHighScore at 0.
        While CurrentHighScore <> 0
            CurrentHighScore = 0
            CurrentHighScoreItem = -1
            For i = 1 To aKeyPairCol.Count()
                For j = 1 To aKeyPairCol.Count
                    If j <> i Then
                        ' An entry is a candidate only if some other entry scores strictly higher,
                        ' so entries tied at the maximum are never removed. Among candidates, the
                        ' highest positive score wins, and ties go to the lowest index.
                        If CType(aKeyPairCol.Item(i), KeyValuePair(Of String, Integer)).Value < CType(aKeyPairCol.Item(j), KeyValuePair(Of String, Integer)).Value Then
                            If CurrentHighScore < CType(aKeyPairCol.Item(i), KeyValuePair(Of String, Integer)).Value Then
                                ColKeyValuePairVal = CType(aKeyPairCol.Item(i), KeyValuePair(Of String, Integer))
                                CurrentHighScore = ColKeyValuePairVal.Value
                                CurrentHighScoreItem = i
                            End If
                        End If
                    End If
                Next j
            Next i
            Try
                ' Example with scores [2,1,2,1]: the first pass removes index 2, the second
                ' removes the remaining 1, and the third finds nothing. Remove(-1) then throws,
                ' the exception is caught, and the loop exits.
                aKeyPairCol.Remove(CurrentHighScoreItem)
            Catch ex As Exception
                'trap it and continue
            End Try
        End While
    End Sub


End Class
