' Answers yes/no questions about windows in a product configuration: whether certain answers are
' chosen on a window, and whether a fiberglass slab exists for a door size by querying an
' attribute table. The slab checks feed CanQnADisplayFiberglassMaterial and
' UnitSideliteTypeFiltering, which then copies its answer visibility to the other windows of the
' windowset. Door glass answers are pushed onto the set's non-door windows, with the before,
' window and after question change logic run in that order. ManageJambDepth picks an overall jamb
' depth and a minimum extension, then ManageJambDepth_ManageJambValues restricts the base jamb
' answers and derives the interior extension depth from the chosen base.
Imports ZALDETIA.ComponentManagement
Imports WeltaRia
Imports WeltaRia.PKLayers
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Services
Imports ZALDETIA.User
Imports PKVG
Partial Public Class BrickmouldDimensionCalculator
 Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Checks to see if any window in the common has a Mastergrain Frame product
    ''' </summary>
    Public Function isAnyWindowSetWithMastergrainFrame(ByVal oCommon As VSACommon) As Boolean
        ' The loop does not stop at the first match, so every window is visited; a Nothing common
        ' or one with no matching window gives False.
        Dim returnValue As Boolean = False
        If Not oCommon Is Nothing Then
            For Each ow As Window In oCommon.Windows
                If IsMasterGrainFrame(ow) Then
                    returnValue = True
                End If
            Next
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Checks to see if a single window is a Mastergrain Frame product
    ''' </summary>
    Public Function IsMasterGrainFrame(ByVal ow As Window) As Boolean
        Dim returnValue As Boolean = False
        If Not ow Is Nothing Then
            ' Each level is checked for Nothing before the next lookup, and the question must be
            ' visible, so a hidden question that still holds the expected answer yields False;
            ' both sides are upper-cased, so the match ignores case.
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                If Not ow.QuestionGroups("Unit Type").Questions("Mastergrain Frame") Is Nothing Then
                    If ow.QuestionGroups("Unit Type").Questions("Mastergrain Frame").Visible = True Then
                        If Not ow.QuestionGroups("Unit Type").Questions("Mastergrain Frame").CurrentAnswer Is Nothing Then
                            If ow.QuestionGroups("Unit Type").Questions("Mastergrain Frame").CurrentAnswer.BackendName.ToUpper = "Mastergrain Frame".ToUpper Then
                                returnValue = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Checks to see if a single window has a fiberglass slab
    ''' </summary>
    Public Function IsFiberglassSlab(ByVal ow As Window) As Boolean
        Dim returnValue As Boolean = False
        If Not ow Is Nothing Then
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                If Not ow.QuestionGroups("Unit Type").Questions(qSLABMATERIAL) Is Nothing Then
                    If ow.QuestionGroups("Unit Type").Questions(qSLABMATERIAL).Visible = True Then
                        If Not ow.QuestionGroups("Unit Type").Questions(qSLABMATERIAL).CurrentAnswer Is Nothing Then
                            ' Only the answer's backend name is upper-cased, so any casing of
                            ' fiberglass matches the upper-case literal.
                            If ow.QuestionGroups("Unit Type").Questions(qSLABMATERIAL).CurrentAnswer.BackendName.ToUpper = "FIBERGLASS" Then
                                returnValue = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Determines if the Sidelite Glass Family is "Standard Quick Ship".
    ''' </summary>
    Public Function isDirectsetStandardQuickShip(ByVal sourcewindow As WeltaRia.Window) As Boolean
        Dim returnvalue As Boolean = False
        Dim SelectedSidelitePanelQuestion As WeltaRia.Question
        Dim QgGroupName As String = ""
        Dim QuestionName As String = ""

        QgGroupName = qgSIDELITEPANEL 'g/SidelitePanel
        QuestionName = qSIDELITEGLASSFAMILY 'Sidelite Glass Family

        SelectedSidelitePanelQuestion = Nothing
        ' The shared lookup takes the sidelite panel group and glass family question; if either
        ' the question or its current answer is Nothing the result stays False.
        SelectedSidelitePanelQuestion = CSSharedFunctions.GetQuestion(sourcewindow, QgGroupName, QuestionName)

        If Not SelectedSidelitePanelQuestion Is Nothing Then
            If Not SelectedSidelitePanelQuestion.CurrentAnswer Is Nothing Then
                If SelectedSidelitePanelQuestion.CurrentAnswerBackendName.ToUpper = "Standard Quick Ship".ToUpper Then
                    returnvalue = True
                End If
            End If
        End If
        Return returnvalue
    End Function

    ''' <summary>
    ''' Determines of there are fiberglass slabs availabe in the size specified
    ''' </summary>
    Public Function IsFiberglassSlabSizeAvailable(ByVal ow As Window) As Boolean
        Dim Result As Boolean = False
        Dim htmp As Single = 0.0
        Dim wTmp As Single = 0.0
        ' Texture and door size come from the same helpers, each called with False, that
        ' IsFiberglassSlabSizeAvailable's query filters need below.
        Dim fTextureText As String = PanelToSizeFilterGetSlabTexture(ow, False)
        Dim ckManu As String = ""
        Dim DoorSize As String = GetDoorSize(ow, False)
        Dim SQLStr As String = ""
        Dim dtAttributeData As DataTable
        Dim dtAttributeRow As DataRow

        htmp = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Call Height")
        wTmp = CSSharedFunctions.GetDimensionAnswerFloatValue(ow, "Call Width")

        If htmp = -1 Or wTmp = -1 Then
            ' This is a custom size - so we want to say that it IS available
            Return True
        End If
        ckManu = CSSharedFunctions.GetAnswerBackendName(ow, qgUNITTYPE, qUNITTYPE__FIBERGLASS_MANUFACTURER)

        ' The "UNANSWERED" marker is cleared so it adds no manufacturer filter to the query.
        If ckManu = "UNANSWERED" Then
            ckManu = ""
        End If

        ' An unanswered texture also drops the manufacturer filter, so with texture unanswered and
        ' a manufacturer chosen the query filters on door size alone.
        If fTextureText = "UNANSWERED" Then
            fTextureText = ""
            ckManu = ""
        End If

        SQLStr = ""
        ' Single quotes in each value are doubled so the value stays inside its quoted SQL
        ' literal; texture and manufacturer clauses are appended only when non-empty.
        SQLStr = "Select distinct Attr1 from attributes where groupID  = 446  and attr2 = '" + DoorSize.Replace("'", "''") + "'"
        If fTextureText <> "" Then
            SQLStr = SQLStr + " and attr3 = '" + fTextureText.Replace("'", "''") + "' "
        End If
        If ckManu <> "" Then
            SQLStr = SQLStr + " and flddesc = '" + ckManu.Replace("'", "''") + "'"
        End If

        dtAttributeData = Nothing
        ' FillAttributeDataset fills the table through its ByRef argument; if it leaves Nothing
        ' the result stays False.
        FillAttributeDataset(SQLStr, dtAttributeData)

        If dtAttributeData Is Nothing = False Then
            ' Any non-Nothing row sets the result, so the function answers whether the query
            ' returned at least one row.
            For Each dtAttributeRow In dtAttributeData.Rows
                If dtAttributeRow Is Nothing = False Then
                    Result = True
                End If
            Next
        End If
        If dtAttributeData IsNot Nothing Then dtAttributeData.Dispose()

        Return Result

    End Function


    ''' <summary>
    ''' Determines of there is a fiberglass slab size available by presence in the Attribute table. Does a query and looks for an attribute record
    ''' </summary>
    Public Function isFiberglassAvailable(ByVal DoorSize As String) As Boolean
        Dim SQLStr As String
        Dim dtAttributeData As DataTable

        ' Assigning to the function name sets the return value; the function ends without a Return
        ' and yields this value.
        isFiberglassAvailable = False

        SQLStr = ""

        ' Unlike isFiberglassAvailableFull, only the door size is filtered, and "top 1" limits the
        ' read to a single row.
        SQLStr = "Select top 1 attr2 from attributes where groupID  = 446  and attr2 = '" + DoorSize.Replace("'", "''") + "' order by attr2"

        dtAttributeData = Nothing
        FillAttributeDataset(SQLStr, dtAttributeData)

        If dtAttributeData Is Nothing = False Then
            For Each dtAttributeRow As DataRow In dtAttributeData.Rows
                If dtAttributeRow Is Nothing = False Then
                    isFiberglassAvailable = True
                End If
            Next
        End If
        If dtAttributeData IsNot Nothing Then dtAttributeData.Dispose()

    End Function

    ''' <summary>
    ''' Determines of there is a fiberglass slab size available by presence in the Attribute table. Does a query and looks for an attribute record
    ''' </summary>
    Public Function isFiberglassAvailableFull(ByVal DoorSize As String, ByVal Texture As String, ByVal Manufacturer As String) As Boolean
        Dim SQLStr As String
        Dim TextureValueStr As String = ""
        Dim ManufacturerValueStr As String = ""
        Dim dtAttributeData As DataTable
        Dim returnValue As Boolean = False

        SQLStr = ""
        TextureValueStr = ""
        ManufacturerValueStr = ""

        ' Here texture and manufacturer are filtered independently and "UNANSWERED" is matched in
        ' any case, unlike IsFiberglassSlabSizeAvailable, where an unanswered texture also clears
        ' the manufacturer.
        If Texture <> "" And Not Texture.ToUpper = "UNANSWERED" Then
            TextureValueStr = " and attr3 = '" + Texture.Replace("'", "''") + "' "
        Else
            TextureValueStr = ""
        End If

        If Manufacturer <> "" And Not Manufacturer.ToUpper = "UNANSWERED" Then
            ManufacturerValueStr = " and flddesc = '" + Manufacturer.Replace("'", "''") + "' "
        Else
            ManufacturerValueStr = ""
        End If

        ' With texture "T" and an unanswered manufacturer the query becomes "... attr2 = 'size'
        ' and attr3 = 'T'   order by attr2"; each clause carries its own spacing.
        SQLStr = "Select top 1 attr2 from attributes where groupID  = 446  and attr2 = '" + DoorSize.Replace("'", "''") + "' " + TextureValueStr + ManufacturerValueStr + "  order by attr2"

        dtAttributeData = Nothing
        FillAttributeDataset(SQLStr, dtAttributeData)

        If dtAttributeData Is Nothing = False Then
            For Each dtAttributeRow As DataRow In dtAttributeData.Rows
                If dtAttributeRow Is Nothing = False Then
                    returnValue = True
                End If
            Next
        End If
        If dtAttributeData IsNot Nothing Then dtAttributeData.Dispose()
        Return returnValue
    End Function

    ''' <summary>
    ''' Determines whether it should check for fiberglass slab size avalibility
    ''' </summary>
    Public Function CanQnADisplayFiberglassMaterial(ByVal ow As Window) As Boolean
        ' Defaults to True, which stays the result for other product types with no parent
        ' windowset or no main panel.
        Dim returnValue As Boolean = True
        Select Case ow.ProductType
            Case ProductTypes.Entry, _
            ProductTypes.FrenchDoor, _
            ProductTypes.PatioInswingPair, _
            ProductTypes.PatioOutswingPair, _
            ProductTypes.PatioSwingPair, _
            ProductTypes.PatioDoor
                ' The size is checked only when neither Call Height nor Call Width has a current
                ' answer; if either is answered the function returns True without a query.
                Dim checkAvailiability As Boolean = True
                If Not ow.Dimensions("Call Height") Is Nothing Then
                    If Not ow.Dimensions("Call Height").CurrentAnswer Is Nothing Then
                        checkAvailiability = False
                    End If
                End If
                If Not ow.Dimensions("Call Width") Is Nothing Then
                    If Not ow.Dimensions("Call Width").CurrentAnswer Is Nothing Then
                        checkAvailiability = False
                    End If
                End If
                If checkAvailiability Then
                    returnValue = isFiberglassAvailable(GetDoorSize(ow, False))
                End If

            Case Else
                ' Other product types judge availability by the door size of the windowset's main
                ' panel rather than their own.
                Dim sourcewindow As Window = Nothing
                If Not ow.ParentWindowset Is Nothing Then
                    sourcewindow = GetMainPanel(CType(ow.ParentWindowset, Windowset))
                    If Not sourcewindow Is Nothing Then
                        returnValue = isFiberglassAvailable(GetDoorSize(sourcewindow, False))
                    End If
                End If
        End Select
        Return returnValue
    End Function


    ''' <summary>
    ''' Edits the Direct Set Sidelite Options list based on the availability of Fiberglass slabs
    ''' </summary>
    Private Sub UnitSideliteTypeFiltering(ByVal ow As Window, ByVal Texture As String, ByVal SlabManuf As String)
        ' Only these two product types are filtered; every other window is left unchanged and
        ' nothing is synced.
        If ow.ProductType = ProductTypes.EntrySidelite Or _
        ow.ProductType = ProductTypes.SGD1Slider Then

            Dim DoorSize As String = GetDoorSize(ow, False)
            Dim i As Integer
            ' Availability is computed once before the loop and applies only to the "Steel
            ' Sidelite" answer.
            Dim CheckFiberglassAvailable As Boolean = isFiberglassAvailableFull(DoorSize, Texture, SlabManuf)
            Dim ansBackendVal As String = ""

            Dim oQuestion As Question = CSSharedFunctions.GetQuestion(ow, qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS)

            If Not oQuestion Is Nothing Then
                ' Backend names are compared exactly, case included: "Unanswered" and "Full Lite"
                ' are always shown, "Steel Sidelite" follows availability, the other listed names
                ' are hidden, and unlisted answers keep their visibility.
                For i = 0 To oQuestion.Answers.Count - 1
                    ansBackendVal = oQuestion.Answers.Item(i).BackendName
                    If ansBackendVal = "Unanswered" Then
                        oQuestion.Answers.Item(i).Visible = True
                    ElseIf ansBackendVal = "Steel Sidelite" Then
                        oQuestion.Answers.Item(i).Visible = CheckFiberglassAvailable
                    ElseIf ansBackendVal = "PVC Direct Set" Then
                        oQuestion.Answers.Item(i).Visible = False
                    ElseIf ansBackendVal = "Full Lite" Then
                        oQuestion.Answers.Item(i).Visible = True
                    ElseIf ansBackendVal = "1/2 Lite" Then
                        oQuestion.Answers.Item(i).Visible = False
                    ElseIf ansBackendVal = "3/4 Lite" Then
                        oQuestion.Answers.Item(i).Visible = False
                    ElseIf ansBackendVal = "53" Then
                        oQuestion.Answers.Item(i).Visible = False
                    ElseIf ansBackendVal = "64" Then
                        oQuestion.Answers.Item(i).Visible = False
                    ElseIf ansBackendVal = "Other" Then
                        oQuestion.Answers.Item(i).Visible = False
                    End If
                Next
            End If

            ' After filtering this window, the same visible set is copied to the other windows of
            ' its windowset.
            Me.SyncWindowSetQuestion(CType(ow.ParentWindowset, Windowset), qgUNITTYPE, qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS, ow)
        End If
    End Sub

    ''' <summary>
    ''' Collects the backend names of the reference window's visible answers, then on every other
    ''' window of the set makes each answer of the same question visible only if its name is in that
    ''' list.
    ''' </summary>
    Private Sub SyncWindowSetQuestion(ByVal ows As Windowset, ByVal QgGroup As String, ByVal QuestionName As String, ByVal refWindow As Window)

        Dim AVs As New List(Of String)
        If Not ows Is Nothing Then
            Dim refQuestion As Question = CSSharedFunctions.GetQuestion(refWindow, QgGroup, QuestionName)
            If Not refQuestion Is Nothing Then
                For Each ans As Answer In refQuestion.Answers
                    If ans.Visible Then
                        AVs.Add(ans.BackendName)
                    End If
                Next
            End If
            ' If the reference question is missing or has no visible answers, the other windows
            ' are left untouched rather than having every answer hidden.
            If AVs.Count > 0 Then
                For Each but As Window In ows.Windows
                    ' Windows are matched by ID, so the reference window itself is skipped.
                    If but.ID <> refWindow.ID Then
                        Dim butQuestion As Question = CSSharedFunctions.GetQuestion(but, QgGroup, QuestionName)
                        If Not butQuestion Is Nothing Then
                            For Each butAnswer As Answer In butQuestion.Answers
                                ' SetVisible works by backend name, so an answer whose name is
                                ' absent from the reference list is hidden.
                                butQuestion.Answers.SetVisible(AVs.Contains(butAnswer.BackendName), butAnswer.BackendName)
                            Next
                        End If
                    End If
                Next
            End If

        End If
    End Sub

    Public Function IsInternalOptionsEnabled(ByVal ow As Window) As Boolean
        Dim isEnabled As Boolean = False
        If Not ow Is Nothing Then
            If Not ow.QuestionGroups("Unit Type") Is Nothing Then
                ' The question name holds two spaces before the bracket and must match exactly;
                ' unlike IsMasterGrainFrame, the question's visibility is not checked.
                If Not ow.QuestionGroups("Unit Type").Questions("Show Additional Options  (Internal Only)") Is Nothing Then
                    If Not ow.QuestionGroups("Unit Type").Questions("Show Additional Options  (Internal Only)").CurrentAnswer Is Nothing Then
                        If ow.QuestionGroups("Unit Type").Questions("Show Additional Options  (Internal Only)").CurrentAnswerBackendName.ToUpper = "YES" Then
                            isEnabled = True
                        End If
                    End If
                End If
            End If
        End If
        Return isEnabled
    End Function

    Public Function IsFireRatedSlab(ByVal ow As Window) As Boolean
        Dim isEnabled As Boolean = False
        If Not ow Is Nothing Then
            ' AndAlso short-circuits, so each lookup runs only after the one before it returned
            ' non-Nothing.
            If Not ow.QuestionGroups("Unit Type") Is Nothing AndAlso _
                Not ow.QuestionGroups("Unit Type").Questions("Fire Rated Door") Is Nothing AndAlso _
                Not ow.QuestionGroups("Unit Type").Questions("Fire Rated Door").CurrentAnswer Is Nothing AndAlso _
                ow.QuestionGroups("Unit Type").Questions("Fire Rated Door").CurrentAnswerBackendName.ToUpper = "YES" Then
                isEnabled = True
            End If
        End If
        Return isEnabled
    End Function

    Private Sub DefaultSideliteGlassFromDoorQuestionChange(ByVal oQuestion As Question, ByVal oWindowset As Windowset)
        ' Only the four glass questions are copied; any other changed question is ignored.
        Select Case oQuestion.BackendName
            Case "Glass Family", "Glass Name", "Caming", "Glass Moulding"
                For Each ow As Window In oWindowset.Windows
                    ' Only non-door windows that have a Glass group holding a question of the same
                    ' backend name receive the door's answer.
                    If Not IsDoor(ow.ProductType) AndAlso _
                    Not ow Is Nothing AndAlso _
                    Not ow.QuestionGroups("Glass") Is Nothing AndAlso _
                    Not ow.QuestionGroups("Glass").Questions(oQuestion.BackendName) Is Nothing Then
                        Dim branchQuestion As Question = ow.QuestionGroups("Glass").Questions(oQuestion.BackendName)
                        If Not branchQuestion Is Nothing Then
                            SetAnswerAndCallQuestionChange(branchQuestion, oQuestion.CurrentAnswerBackendName, ow)
                        End If
                    End If
                Next
        End Select
    End Sub

    Private Sub SetAnswerAndCallQuestionChange(ByVal oQuestion As Question, ByVal sAnswerBackendName As String, ByVal oWindow As Window)
        ' A clone is taken before the answer changes, so the change logic receives both the new
        ' and the prior state.
        Dim originalQuestion As Question = CType(oQuestion.Clone, Question)
        ' If no answer has that backend name the current answer stays as it was, yet the change
        ' logic below still runs.
        If Not oQuestion.Answers(sAnswerBackendName) Is Nothing Then
            oQuestion.CurrentAnswer = oQuestion.Answers(sAnswerBackendName)
        End If
        ' The three change steps run in a fixed order: before logic, the window's own logic, then
        ' after logic.
        BeforeWindowQuestionChangeLogic(oQuestion, originalQuestion, oWindow)
        oWindow.QuestionChangeLogic(oQuestion, originalQuestion)
        AfterWindowQuestionChangeLogic(oQuestion, originalQuestion, oWindow)
    End Sub


#Region " Thresholds "

#Region " Manage Jamb Depth "

    Private Sub ManageJambDepth(oW As ParadigmPlus.Window)
        Try
            ' The "OTHER" jamb width chooses a custom path: slider doors and the transom series
            ' use the slider path, everything else the hinged one.
            If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__JAMB_WIDTH) = "OTHER (JAMB EXTENSION INCLUDED)" Then
                If CSSharedFunctions.IsThisASliderDoor(oW) Then
                    ManageJambDepth_Slider_Custom(oW)
                Else
                    If oW.SeriesName.ToUpper = "TRANSOM" Then
                        ManageJambDepth_Slider_Custom(oW)
                    Else
                        ManageJambDepth_Hinge_Custom(oW)
                    End If
                End If
            Else
                ' For a plain jamb width, its positive float value is the overall depth with a
                ' zero minimum extension, so a base jamb equal to it qualifies.
                If CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__JAMB_WIDTH) > 0 Then
                    ManageJambDepth_ManageJambValues(oW, CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__JAMB_WIDTH), 0.0)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ManageJambDepth_Slider_Custom(oW As ParadigmPlus.Window)
        Try

            ' The overall depth comes from the extension depth answer, or from the typed overall
            ' width when that answer is "CUSTOM".
            Dim overallJambDepth = 0.0F
            If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__OTHER_JAMB_EXTENSION_DEPTH) <> "CUSTOM" Then
                overallJambDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__OTHER_JAMB_EXTENSION_DEPTH)
            Else
                overallJambDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)
                ' For this pricebook the typed width is capped at 8.625 on the question. The local
                ' overallJambDepth takes the same capped value.
                If IsSliderUSD2016PricebookSelected(oW) Then
                    If overallJambDepth > 8.625 Then
                        oW.QuestionGroups(qgFRAME).Questions(qFRAME__CUSTOM_JAMB_OVERALL_WIDTH).CurrentFloatValue = 8.625
                        overallJambDepth = 8.625
                    End If
                End If
            End If

            ' An application method containing "3 SIDE" lowers the minimum extension from 0.75 to
            ' 0.5 and leaves the base jamb unlocked, so the valid base depths are shown instead of
            ' one forced.
            Dim applicationMethodContainsThreeSide As Boolean = CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__INTERIOR_JAMB_EXTENSION_APPLICATION_METHOD).Contains("3 SIDE")

            Dim minimumExtensionDepth As Single = 0.75
            If applicationMethodContainsThreeSide Then
                minimumExtensionDepth = 0.5
            End If

            ManageJambDepth_ManageJambValues(oW, overallJambDepth, minimumExtensionDepth, Not applicationMethodContainsThreeSide)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ManageJambDepth_Hinge_Custom(oW As ParadigmPlus.Window)
        Try
            ' The hinged path starts with the typed overall width and replaces it with the
            ' extension depth answer when jamb width is visible and that answer is neither
            ' "CUSTOM" nor "UNANSWERED".
            Dim overallJambDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)

            Dim oQbase As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__JAMB_WIDTH)

            If oQbase.Visible Then
                If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__OTHER_JAMB_EXTENSION_DEPTH).ToUpper <> "CUSTOM" Then
                    If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__OTHER_JAMB_EXTENSION_DEPTH).ToUpper <> "UNANSWERED" Then
                        overallJambDepth = CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__OTHER_JAMB_EXTENSION_DEPTH)
                    End If
                End If
            End If

            Dim minimumExtensionDepth As Single = 0.75

            ' The hinged path always locks the base jamb to one answer.
            ManageJambDepth_ManageJambValues(oW, overallJambDepth, minimumExtensionDepth, True)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ManageJambDepth_ManageJambValues(oW As ParadigmPlus.Window, overallJambDepth As Single, minimumExtensionDepth As Single, Optional lockBaseJamb As Boolean = True)
        Try
            ' The base jamb must be restricted first, because the steps below read its current
            ' answer.
            ManageJambDepth_RestrictBaseJambDepth(oW, overallJambDepth, minimumExtensionDepth, lockBaseJamb)

            Dim oCbase As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
            If Not oCbase Is Nothing AndAlso Not oCbase.CurrentAnswer Is Nothing Then
                ManageJambDepth_RestrictOverallJambDepth(oW, minimumExtensionDepth, oCbase.CurrentAnswer.FloatValue)
                ManageJambDepth_RestrictExteriorJambExtension(oW, overallJambDepth, oCbase.CurrentAnswer.FloatValue)

                ' The interior width defaults to the overall depth; "EXTEND ALL TO THE EXTERIOR"
                ' makes it the base depth, so the interior depth becomes 0, and "CUSTOM" subtracts
                ' a positive exterior depth.
                Dim interiorJambExtensionWidth As Single = overallJambDepth
                If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH) = "EXTEND ALL TO THE EXTERIOR" Then
                    interiorJambExtensionWidth = oCbase.CurrentAnswer.FloatValue
                ElseIf CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH) = "CUSTOM" Then
                    If CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH) > 0 Then
                        interiorJambExtensionWidth -= CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH)
                    End If
                End If
                Dim oCcustomInterior As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__CUSTOM_INTERIOR_JAMB_EXTENSION_DEPTH)
                ' With overall 9, base 6.625 and a custom exterior of 1, the interior width is 8
                ' and this depth is 8 - 6.625 = 1.375; it is locked so the derived value is not
                ' edited.
                oCcustomInterior.CurrentFloatValue = interiorJambExtensionWidth - oCbase.CurrentAnswer.FloatValue
                oCcustomInterior.Locked = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ManageJambDepth_RestrictBaseJambDepth(oW As ParadigmPlus.Window, overallJambDepth As Single, minimumExtensionDepth As Single, Optional lockBaseJamb As Boolean = True)
        Try
            Dim oCbase As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
            ' When locking, the largest valid base becomes the only visible answer and is
            ' selected; if none is found nothing changes here.
            If lockBaseJamb Then
                Dim oABase As Answer = ManageJambDepth_GetBiggestBaseJamb(oW, overallJambDepth, minimumExtensionDepth)
                If Not oABase Is Nothing Then
                    oCbase.HideAllAnswers()
                    oCbase.Visible = True
                    oABase.Visible = True
                    If lockBaseJamb Then
                        oCbase.CurrentAnswer = oABase
                        oCbase.Locked = True
                    End If
                    Exit Sub
                End If
            Else
                ' When not locking, all valid base answers are shown without changing the current
                ' answer.
                Dim validBaseJambs = ManageJambDepth_GetValidBaseJambs(oW, overallJambDepth, minimumExtensionDepth)
                oCbase.HideAllAnswers()
                oCbase.Visible = True
                For Each validBaseJamb In validBaseJambs
                    validBaseJamb.Visible = True
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the list of base jamb answers allowed for this window's series, frame and overall
    ''' depth; when none qualify, the "N/A" answer is returned alone.
    ''' </summary>
    Private Function ManageJambDepth_GetValidBaseJambs(oW As ParadigmPlus.Window, overallJambDepth As Single, minimumExtensionDepth As Single) As List(Of ParadigmPlus.Answer)
        Dim returnValue As New List(Of ParadigmPlus.Answer)

        Dim restrictToUSDprice As Boolean = False
        If CSSharedFunctions.IsThisASliderDoor(oW) Then
            restrictToUSDprice = IsSliderUSD2016PricebookSelected(oW)
        End If

        Dim lumaOldFrame As Boolean = HasLumaOldFrame(oW)

        Try
            Dim oCbase As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
            For Each oABase As Answer In oCbase.Answers
                ' Answers with a zero or negative value are never kept, apart from the "N/A"
                ' fallback.
                If oABase.FloatValue > 0 Then
                    ' For the two series named here a complete door keeps a fixed base value,
                    ' where series ID 18 picks 7.5 or 7.75 by HasLumaOldFrame; otherwise each
                    ' series keeps one value.
                    If oW.SeriesName.ToUpper = "LUMA" OrElse oW.SeriesName.ToUpper = "2PLUS2" Then
                        If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__COMPLETE_DOOR).Contains("COMPLETE DOOR") Then
                            If oW.SeriesID = 18 Then
                                If lumaOldFrame Then
                                    If oABase.FloatValue = 7.5 Then
                                        returnValue.Add(oABase)
                                        Exit For
                                    Else
                                        Continue For
                                    End If
                                Else
                                    If oABase.FloatValue = 7.75 Then
                                        returnValue.Add(oABase)
                                        Exit For
                                    End If
                                End If
                            Else
                                ' Other series IDs keep every 7.5 answer rather than stopping at
                                ' the first.
                                If oABase.FloatValue = 7.5 Then
                                    returnValue.Add(oABase)
                                End If
                            End If
                        ElseIf oW.SeriesName.ToUpper = "LUMA" AndAlso oABase.FloatValue = 3.5 Then
                            returnValue.Add(oABase)
                            Exit For
                        ElseIf oW.SeriesName.ToUpper = "2PLUS2" AndAlso oABase.FloatValue = 3.75 Then
                            returnValue.Add(oABase)
                            Exit For
                        End If
                    ElseIf oABase.FloatValue = 6.625 Then
                        If Not oW.ParentCommon Is Nothing Then
                            ' 6.625 is kept only for a slider common whose overall depth equals it
                            ' exactly, while 7.5 below is kept for any slider common.
                            If CSSharedFunctions.IsThisASliderDoor(CType(oW.ParentCommon, VSACommon)) AndAlso overallJambDepth = oABase.FloatValue Then
                                returnValue.Add(oABase)
                            End If
                        End If
                    ElseIf oABase.FloatValue = 7.5 Then
                        If Not oW.ParentCommon Is Nothing Then
                            If CSSharedFunctions.IsThisASliderDoor(CType(oW.ParentCommon, VSACommon)) Then
                                returnValue.Add(oABase)
                            End If
                        End If
                    ElseIf oW.SeriesName.ToUpper = "TRANSOM" Then
                        Dim oCtransomFrameMat As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL)
                        If Not oCtransomFrameMat.CurrentAnswer Is Nothing Then
                            ' A wood transom frame keeps each base that leaves at least the
                            ' minimum extension; other or unanswered materials keep only the first
                            ' 4.5625 answer.
                            If oCtransomFrameMat.CurrentAnswerBackendName.ToUpper.Contains("WOOD") Then
                                If oABase.FloatValue + minimumExtensionDepth <= overallJambDepth Then
                                    returnValue.Add(oABase)
                                End If
                            ElseIf oABase.FloatValue = 4.5625 Then
                                returnValue.Add(oABase)
                                Exit For
                            End If
                        ElseIf oABase.FloatValue = 4.5625 Then
                            returnValue.Add(oABase)
                            Exit For
                        End If
                    ElseIf oABase.FloatValue = overallJambDepth Then
                        returnValue.Add(oABase)
                    Else
                        If oABase.FloatValue <= overallJambDepth - minimumExtensionDepth Then
                            returnValue.Add(oABase)
                        End If
                    End If
                End If
            Next
            ' The "N/A" answer is looked up by name and is the only entry when nothing else
            ' qualified.
            If returnValue.Count = 0 Then
                returnValue.Add(oCbase.Answers("N/A"))
            End If
        Catch ex As Exception

        End Try
        ' If an exception is raised, the answers collected up to that point are returned.
        Return returnValue
    End Function

#End Region
#End Region

End Class
