' Filters which answers are visible on door-panel, transom and sidelite questions of a Window,
' using rows read from the attributes table through FillAttributeDataset and, for sidelites, the
' PanelToSizeFilterGetGlassNameQuestion, PanelToSizeFilterGetGlassManuf and
' PanelToSizeFilterGetFilterTable helpers. The sidelite filters form a chain: supplier answers
' decide which glass-name question is used, and the glass name, size and caming answers narrow
' each later question. Caming and energetic glass read the current answers of the earlier
' questions, so they only narrow correctly once those questions hold answers. Every sidelite query
' is pinned to the literal size '13 7/8 x 79'. Two methods look across every window of every
' windowset in the shared VSACommon instead of only the window passed in.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ZALDETIA.Debug.EventLogging.VBErrorHandling
Imports WeltaRia
Imports System
Imports System.Data
Imports ZALDETIA.CommonLibrary.ZALDETIAArrayList1
Imports ZALDETIA.CommonLibrary.ZALDETIAArrayList2
Imports ZALDETIA.CommonLibrary.ZALDETIAArrayList3
Imports ZALDETIA.Data.DatabaseConnection
Imports ZALDETIA.Debug.EventLogging
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region " Question Names "


#End Region

#Region "Door Panel Caming filtering based on glass"

    ''' <summary>
    ''' Scans every window of every windowset in oCommon and returns True when isCommodityDoor holds
    ''' for at least one of them; a Nothing oCommon gives False.
    ''' </summary>
    Private Function WindowSetContainsACommodityDoor(ByVal oCommon As VSACommon) As Boolean
        'if a commodity door changed then see if the windowset contains another commodity door
        WindowSetContainsACommodityDoor = False
        ' Any exception is swallowed and the function returns the value set so far, so an error
        ' before a match gives False and an error after a match still gives True.
        Try

            If Not oCommon Is Nothing Then
                For Each windows As Windowset In oCommon.WindowSets
                    For Each windowx As Window In windows.Windows
                        ' The loops do not stop at the first match; the result is the same, but
                        ' every remaining window is still checked.
                        If isCommodityDoor(windowx) Then
                            WindowSetContainsACommodityDoor = True
                        End If
                    Next
                Next
            End If

        Catch ex As Exception

        End Try
    End Function

    'CR308:  Filter transom door styles by caming options
    Private Sub CustomTransomCamingFiltering(ByRef window As Window)

        ' Shows or hides transom door-panel caming answers depending on the glass picked. The
        ' glass family answer selects a glass-name question and a manufacturer string, and that
        ' glass name is looked up under attributes group 480 to get a text of caming codes. Each
        ' caming answer stays visible only when its code appears in that text.
        Dim sGlassFamilyManuf As String = ""
        Dim sGlassNames As String = ""

        Dim sGlassFamilyQ As String = ""
        Dim sGlassNameQ As String = ""
        Dim bFilterDone As Boolean = False

        Dim sqlCommand As String
        Dim dt As DataTable
        Dim row As DataRow
        Dim i As Integer
        Dim Filter As Boolean

        If Not window.QuestionGroups.Item(qgDOORPANEL) Is Nothing Then
            If Not window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSFAMILY) Is Nothing Then
                sGlassFamilyManuf = ""

                ' Only these six family answers set a glass-name question; any other answer,
                ' including Unanswered, leaves sGlassNameQ empty, so no lookup is done and
                ' sGlassFamilyQ stays empty.
                Select Case window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSFAMILY).CurrentAnswerBackendName

                    Case "Novatech Complete Line Glass"
                        sGlassNameQ = qDOORPANELGLASSNOVATECH
                        sGlassFamilyManuf = "Novatech"
                    Case "Specialty Complete Line Glass"
                        sGlassNameQ = qDOORPANELGLASSSPECIALTY
                        sGlassFamilyManuf = "Specialty"
                    Case "Verre Complete Line Select"
                        sGlassNameQ = qDOORPANELGLASSVERRESELECT
                        sGlassFamilyManuf = "Verre Select"
                    Case "Vitre-Art Complete Line Glass"
                        sGlassNameQ = qDOORPANELGLASSVITREART
                        sGlassFamilyManuf = "Vitreart"
                    Case "ODL Complete Line Glass"
                        sGlassNameQ = qDOORPANELGLASSODL
                        sGlassFamilyManuf = "ODL"
                    Case "Trimlite Complete Line Glass"
                        sGlassNameQ = qDOORPANELGLASSTRIMLITE
                        sGlassFamilyManuf = "Trimlite"

                End Select


                sGlassNames = ""

                If sGlassNameQ <> "" Then
                    If Not window.QuestionGroups(qgDOORPANEL).Questions.Item(sGlassNameQ) Is Nothing Then
                        sGlassNames = window.QuestionGroups(qgDOORPANEL).Questions.Item(sGlassNameQ).CurrentAnswerBackendName
                        ' The manufacturer string and the selected glass name must both match;
                        ' quotes in the glass name are doubled so a name like O'Brien still forms
                        ' a valid literal.
                        sqlCommand = "select attr3 from attributes where groupid = 480 and attr1 = '" & sGlassFamilyManuf & "' and attr2 = '" & sGlassNames.Replace("'", "''") & "' order by attr2"
                        dt = Nothing
                        FillAttributeDataset(sqlCommand, dt)
                        ' If several rows come back, the last row's attr3 wins, and bFilterDone
                        ' records that at least one row was read, even when its attr3 is blank.
                        For Each row In dt.Rows
                            If Not row Is Nothing Then
                                sGlassFamilyQ = row.Item(0).ToString
                                bFilterDone = True
                            End If
                        Next
                        dt.Dispose()
                    End If
                End If

            End If

                ' This block runs whenever the door panel group exists, even without a glass
                ' family question; in that case sGlassFamilyQ is empty and only N/A (plus
                ' Unanswered) ends up visible.
                If Not window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING) Is Nothing Then
                    For i = 0 To window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).Answers.Count - 1
                        If window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).BackendName <> "Unanswered" Then
                            'NOW FILTER Answers
                            Filter = False
                            ' Matching is by substring, so with attr3 "AB BZ" the Antique Black
                            ' and Bronze answers become visible and Antique Lead, which needs
                            ' "AL", is hidden.
                            Select Case window.QuestionGroups(qgDOORPANEL).Questions(qDOORPANELGLASSCAMING).Answers.Item(i).BackendName
                                Case "Antique Black"
                                    Filter = sGlassFamilyQ.Contains("AB")
                                ' Cases with no body, such as this one, leave Filter False, so
                                ' those answers are always hidden; a caming name not listed at all
                                ' is also hidden.
                                Case "Antique Flat lead 3/4"
                                Case "Antique Flat lead 3/8"
                                Case "Antique Grey"
                                Case "Antique Lead"
                                    Filter = sGlassFamilyQ.Contains("AL")
                                Case "Black"
                                    Filter = sGlassFamilyQ.Contains("NO")
                                Case "Black And Pewter"
                                Case "Brass"
                                    Filter = sGlassFamilyQ.Contains("BL")
                                Case "Black Chrome"
                                    Filter = sGlassFamilyQ.Contains("BC")
                                Case "Bronze"
                                    Filter = sGlassFamilyQ.Contains("BZ")
                                Case "Chrome"
                                Case "Charcoal"
                                Case "Flat lead 3/4"
                                    Filter = sGlassFamilyQ.Contains("P3")
                                Case "Georgian Pewter"
                                    Filter = sGlassFamilyQ.Contains("GP")
                                Case "Georgian White"
                                    Filter = sGlassFamilyQ.Contains("GW")
                                Case "Gold"
                                    Filter = sGlassFamilyQ.Contains("OR")
                                Case "Iron"
                                    Filter = sGlassFamilyQ.Contains("IR")
                                Case "Lead"
                                    Filter = sGlassFamilyQ.Contains("PB")
                                Case "Nickel"
                                    Filter = sGlassFamilyQ.Contains("NI")
                                Case "Onyx"
                                Case "Oil-Rubbed Bronze"
                                    Filter = sGlassFamilyQ.Contains("OB")
                                Case "Patina"
                                    Filter = sGlassFamilyQ.Contains("PA")
                                Case "Pewter"
                                    Filter = sGlassFamilyQ.Contains("PT")
                                Case "Platinum"
                                    Filter = sGlassFamilyQ.Contains("PL")
                                Case "Satin Silver"
                                Case "Satin Nickel"
                                    Filter = sGlassFamilyQ.Contains("SN")
                                Case "Silver"
                                    Filter = sGlassFamilyQ.Contains("AR")
                                Case "Stainless Steel"
                                    Filter = sGlassFamilyQ.Contains("IN")
                                Case "Venetian Bronze"
                                    Filter = sGlassFamilyQ.Contains("GV")
                                Case "Zinc"
                                    Filter = sGlassFamilyQ.Contains("ZC")

                                Case "N/A"
                                ' N/A is shown when no caming code was found (empty or all spaces)
                                ' or when the codes contain "FI"; with an empty sGlassFamilyQ it
                                ' is always shown.
                                If (sGlassFamilyQ.Replace(" ", "") = "") Or (sGlassFamilyQ.Contains("FI")) Then
                                    Filter = True
                                End If
                            End Select

                            ' Visible is written only when it differs from the wanted state, which
                            ' avoids needless property changes on the answer.
                            If Filter Then
                                If Not window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible Then
                                    window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible = True
                                End If
                            Else
                                If window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible Then
                                    window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible = False
                                End If
                            End If
                        Else
                            ' Unanswered is hidden only when a lookup row was found but carried no
                            ' caming codes; in every other case it is made visible so the user can
                            ' clear the choice.
                            If bFilterDone And sGlassFamilyQ = "" Then
                                If window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible Then
                                    window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible = False
                                End If
                            Else
                                If Not window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible Then
                                    window.QuestionGroups(qgDOORPANEL).Questions.Item(qDOORPANELGLASSCAMING).Answers.Item(i).Visible = True
                                End If
                            End If
                        End If

                    Next
                End If

        End If

    End Sub

#End Region

#Region "Sidelite Glass Size Mirror for non-custom sizes; updates to Question: qSIDELITEGLASSSIZE"

    ''' <summary>
    ''' Limits the sidelite glass size answers when a visible glass-name question and a size
    ''' question both exist in the sidelite panel group; the size question is always made visible
    ''' when present.
    ''' </summary>
    Private Sub NonCustomSideliteGlassSizeFiltering(ByRef window As Window)
        Dim SZQ As Question = Nothing
        Dim gp As Question = Nothing
        Dim sGroup As String = ""
        Dim sGlass As String = ""

        sGroup = ""
        'set the appropriate door panel tab strings
        sGroup = qgSIDELITEPANEL

        SZQ = Nothing
        gp = Nothing

        'check for custom size first
        sGlass = PanelToSizeFilterGetGlassNameQuestion(window, True)
        'there may not be a glassname question for a single entry glass size; ie. cottage
        'yes there is glass name question in cottage sidelite panel
        If Not window.QuestionGroups.Item(sGroup) Is Nothing Then
            ' The glass-name question counts only while visible, so a hidden name question stops
            ' any change to the size answers.
            If Not window.QuestionGroups(sGroup).Questions.Item(sGlass) Is Nothing Then
                If window.QuestionGroups(sGroup).Questions.Item(sGlass).Visible Then
                    SZQ = window.QuestionGroups(sGroup).Questions.Item(sGlass)
                End If

            End If

            'check for size question
            If Not window.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE) Is Nothing Then
                gp = window.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE)
                ' The size question is forced visible whenever it exists, even if the name
                ' question is missing and no filtering follows.
                If Not gp.Visible Then
                    gp.Visible = True
                End If

            End If

            Dim selectCommand As String
            Dim dt As DataTable = Nothing
            Dim sGlassManuf As String
            sGlassManuf = PanelToSizeFilterGetGlassManuf(window, True)

            Dim answers As AnswerList

            If Not SZQ Is Nothing AndAlso Not gp Is Nothing Then

                ' An unanswered glass name drops the attr2 condition, widening the lookup to every
                ' glass of the manufacturer at the fixed size.
                Dim softwareAt1 As String = " and attr2 = '" & SZQ.CurrentAnswerBackendName.Replace("'", "''") & "' "
                If SZQ.CurrentAnswerBackendName.ToUpper.Contains("UNANSWERED") Then
                    softwareAt1 = ""
                End If

                'lets filter the sizes
                selectCommand = "SELECT DISTINCT attr3 from Attributes where groupid = " & PanelToSizeFilterGetFilterTable(window) & " and attr1 = '" & sGlassManuf.Replace("'", "''") & "' " & softwareAt1 & " and attr3 = '13 7/8 x 79'"
                FillAttributeDataset(selectCommand, dt)

                answers = gp.GetVisibleAnswers()
                ' After hiding everything, only Unanswered and the fixed size '13 7/8 x 79' stay
                ' visible, so the size choice is limited to those two answers.
                gp.HideAllAnswers()
                gp.Answers.SetVisible(True, "Unanswered")
                gp.Answers.SetVisible(True, "13 7/8 x 79")

            End If

        End If
    End Sub

#End Region

#Region "Sidelite Glass Caming mirror for non-custom glasses Question: qSIDELITEGLASSCAMING"


    ''' <summary>
    ''' Limits the sidelite caming answers to the attrvalue entries stored for the current
    ''' manufacturer, glass name and the fixed size, and resets caming to Unanswered only when a
    ''' required question is absent.
    ''' </summary>
    Private Sub NonCustomSideliteGlassCamingFiltering(ByRef sourcewindow As Window)
        'filter caming options based on supplier and glass name

        Dim SZQ As Question = Nothing
        Dim gp As Question = Nothing
        Dim SrcQ As Question = Nothing
        Dim sGroup As String = ""
        Dim sGlass As String = ""
        Dim selectCommand As String
        Dim dt As DataTable
        Dim sGlassManuf As String
        Dim row As DataRow

        sGroup = ""
        'check for custom size first
        sGlass = PanelToSizeFilterGetGlassNameQuestion(sourcewindow, True)
        'set the appropriate door panel tab strings
        sGroup = qgSIDELITEPANEL
        SZQ = Nothing
        gp = Nothing
        SrcQ = Nothing


        'there may not be a glassname question for a single entry glass size; ie. cottage
        'yes there is glass name question in cottage sidelite panel
        If Not sourcewindow.QuestionGroups.Item(sGroup) Is Nothing Then
            ' As in the size filter, a hidden glass-name question is treated as absent, which
            ' sends control to the reset branch below.
            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass) Is Nothing Then
                If sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass).Visible Then
                    SZQ = sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass)
                End If

            End If

            'check for size question
            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE) Is Nothing Then
                gp = sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE)
                If Not gp.Visible Then
                    gp.Visible = True
                End If
            End If


            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSCAMING) Is Nothing Then
                SrcQ = sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSCAMING)
            End If

            ' Needs the size, glass-name and caming questions; when the name and size questions
            ' exist but either current answer is Nothing, the caming answers are left untouched.
            If Not gp Is Nothing And Not SZQ Is Nothing And Not SrcQ Is Nothing Then
                'now that we have a size question and a trim question/answer...
                'lets see if the current trim question value is set also
                If Not SZQ.CurrentAnswer Is Nothing And Not gp.CurrentAnswer Is Nothing Then
                    'lets filter the sources
                    'need to figure out if it is novatech or trimlite
                    dt = Nothing
                    sGlassManuf = PanelToSizeFilterGetGlassManuf(sourcewindow, True)
                    ' Unlike the size filter, attr2 always uses the glass name, even when it is
                    ' unanswered, so an unanswered name usually matches no rows and only
                    ' Unanswered remains.
                    selectCommand = "SELECT DISTINCT attrvalue from Attributes where groupid = " & _
                    PanelToSizeFilterGetFilterTable(sourcewindow) & "  and attr1 = '" & sGlassManuf.Replace("'", "''") & _
                    "' and attr2 = '" & SZQ.CurrentAnswerBackendName.Replace("'", "''") & "' and attr3 = '13 7/8 x 79'"

                    FillAttributeDataset(selectCommand, dt)

                    ' All caming answers are hidden before the returned values are shown; a row
                    ' value with no matching answer name has no visible effect.
                    SrcQ.HideAllAnswers()
                    SrcQ.Answers.SetVisible(True, "Unanswered")

                    If Not dt Is Nothing Then

                        For Each row In dt.Rows
                            If Not row Is Nothing Then
                                SrcQ.Answers.SetVisible(True, row.Item(0).ToString())
                            End If
                        Next
                    End If
                End If
            Else
                ' With a missing size, name or caming question, caming is reduced to Unanswered so
                ' it cannot keep a choice based on a glass that is no longer shown.
                If Not SrcQ Is Nothing Then
                    SrcQ.HideAllAnswers()
                    SrcQ.Answers.SetVisible(True, "Unanswered")
                End If
            End If
        End If


    End Sub

#End Region

#Region "Sidelite Energetic Glass mirror for non-custom glasses Question: Sidelite Energetic Glass"


    ''' <summary>
    ''' Limits the "Sidelite Energetic Glass" answers to the flddesc entries stored for the current
    ''' manufacturer, glass name, fixed size and caming answer, and shows the question once at least
    ''' one entry is found.
    ''' </summary>
    Private Sub NonCustomSideliteGlassEnergyFiltering(ByRef sourcewindow As Window)
        'filter energetic options based glass names, glass sizes, caming options and glass manufacturers

        Dim SZQ As Question = Nothing
        Dim GlassCamingQ As Question = Nothing
        Dim SrcQ As Question = Nothing
        Dim EnergyQ As Question = Nothing

        Dim sGroup As String = ""
        Dim sGlass As String = ""
        Dim selectCommand As String
        Dim dt As DataTable
        Dim sGlassManuf As String
        Dim row As DataRow

        sGroup = ""
        'check for custom size first
        sGlass = PanelToSizeFilterGetGlassNameQuestion(sourcewindow, True)
        'set the appropriate door panel tab strings
        sGroup = qgSIDELITEPANEL
        SZQ = Nothing
        GlassCamingQ = Nothing
        SrcQ = Nothing
        EnergyQ = Nothing

        'there may not be a glassname question for a single entry glass size; ie. cottage
        'yes there is glass name question in cottage sidelite panel
        If Not sourcewindow.QuestionGroups.Item(sGroup) Is Nothing Then
            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass) Is Nothing Then
                If sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass).Visible Then
                    SZQ = sourcewindow.QuestionGroups(sGroup).Questions.Item(sGlass)
                End If

            End If

            'check for size question
            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE) Is Nothing Then
                ' GlassCamingQ holds the sidelite size question; unlike the size and caming
                ' filters, its visibility is not forced here.
                GlassCamingQ = sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSSIZE)
            End If


            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSCAMING) Is Nothing Then
                SrcQ = sourcewindow.QuestionGroups(sGroup).Questions.Item(qSIDELITEGLASSCAMING)
            End If

            If Not sourcewindow.QuestionGroups(sGroup).Questions.Item("Sidelite Energetic Glass") Is Nothing Then
                EnergyQ = sourcewindow.QuestionGroups(sGroup).Questions.Item("Sidelite Energetic Glass")
            End If
        End If

        ' This check sits outside the group test, so a missing sidelite group leaves all four
        ' questions Nothing and falls to the reset branch, which then does nothing.
        If Not GlassCamingQ Is Nothing And Not SZQ Is Nothing And Not SrcQ Is Nothing And Not EnergyQ Is Nothing Then
            'now that we have a size question and a trim question/answer...
            'lets see if the current trim question value is set also
            If Not SZQ.CurrentAnswer Is Nothing And Not GlassCamingQ.CurrentAnswer Is Nothing And Not SrcQ.CurrentAnswer Is Nothing Then
                'lets filter the sources
                'need to figure out if it is novatech or trimlite
                dt = Nothing
                sGlassManuf = PanelToSizeFilterGetGlassManuf(sourcewindow, True)
                ' The caming answer narrows the lookup through attrvalue, so a change to caming
                ' must be followed by this filter for the energetic answers to match.
                selectCommand = "SELECT DISTINCT flddesc from Attributes where groupid = " & _
                PanelToSizeFilterGetFilterTable(sourcewindow) & " and attr1 = '" & sGlassManuf.Replace("'", "''") & _
                "' and attr2 = '" & SZQ.CurrentAnswerBackendName.Replace("'", "''") & "' and attr3 = '13 7/8 x 79' and attrvalue = '" & SrcQ.CurrentAnswerBackendName.Replace("'", "''") & "'"
                FillAttributeDataset(selectCommand, dt)

                EnergyQ.HideAllAnswers()
                EnergyQ.Answers.SetVisible(True, "Unanswered")

                If Not dt Is Nothing Then

                    For Each row In dt.Rows
                        If Not row Is Nothing Then
                            EnergyQ.Answers.SetVisible(True, row.Item(0).ToString())
                            ' The question is made visible only when a row comes back; with no
                            ' rows it keeps its current visibility and shows just Unanswered.
                            If Not EnergyQ.Visible Then
                                EnergyQ.Visible = True
                            End If
                        End If
                    Next
                End If
            End If
        Else
            ' When any of the four questions is missing, the energetic answers fall back to
            ' Unanswered alone, and the question's own visibility is left unchanged.
            If Not EnergyQ Is Nothing Then
                'filter scenario where glass size isn't visible on the current door panel
                EnergyQ.HideAllAnswers()
                EnergyQ.Answers.SetVisible(True, "Unanswered")
            End If

        End If


    End Sub

#End Region

#Region "Sidelite Glass Supplier/Manuf mirror for non-custom glasses; Question: qSIDELITEGLASSFAMILY"


    ''' <summary>
    ''' Keeps visible only the sidelite glass family answers whose manufacturer has at least one
    ''' attributes row at the fixed size, plus Unanswered.
    ''' </summary>
    Private Sub NonCustomSideliteGlassSupplierFiltering(ByRef window As Window)
        'Filter q:glassfamily selectively by showing the manufacturers that only have glass listed in the attributes table
        Dim sqlCommand As String
        ' Distinct manufacturer names (attr1) are read from the table chosen by
        ' PanelToSizeFilterGetFilterTable for this window.
        sqlCommand = "select distinct attr1 from attributes where groupid = " & PanelToSizeFilterGetFilterTable(window) & " and attr3 = '13 7/8 x 79'"
        Dim dtAttributes As DataTable
        Dim row As DataRow
        ' The Collection is 1-based and gets its first entry below, so Unanswered stays visible
        ' whatever the table returns.
        Dim myCollection As New Collection
        Dim i As Integer
        Dim j As Integer
        Dim foundInCollection As Boolean
        Dim sCompressedGlassName As String
        'initialize the collection with a non-existing answer
        myCollection.Add("Unanswered", Nothing, Nothing, Nothing)
        dtAttributes = Nothing

        FillAttributeDataset(sqlCommand, dtAttributes)
        If Not dtAttributes Is Nothing Then
            For Each row In dtAttributes.Rows
                If Not row Is Nothing Then
                    ' Names are uppercased and stripped of spaces and the word GLASS before
                    ' matching, so a value such as "Abc Glass" becomes "ABC"; names that match no
                    ' case add nothing, so the specialty family answer is never added and is
                    ' always hidden.
                    sCompressedGlassName = row.Item(0).ToString().ToUpper().Replace(" ", "").Replace("GLASS", "")
                    Select Case sCompressedGlassName
                        Case "NOVATECH"
                            myCollection.Add("Novatech Complete Line Glass", Nothing, Nothing, Nothing)
                        Case "VERRESELECT"
                            myCollection.Add("Verre Complete Line Select", Nothing, Nothing, Nothing)
                        Case "TRIMLITE"
                            myCollection.Add("Trimlite Complete Line Glass", Nothing, Nothing, Nothing)
                        Case "VITREART"
                            myCollection.Add("Vitre-Art Complete Line Glass", Nothing, Nothing, Nothing)
                        Case "ODL"
                            myCollection.Add("ODL Complete Line Glass", Nothing, Nothing, Nothing)
                    End Select
                End If
            Next
            dtAttributes.Dispose()
        End If
        ' This test always passes because Unanswered was added first; the real guard is whether
        ' the sidelite group and family question exist.
        If myCollection.Count > 0 Then
            If Not window.QuestionGroups.Item(qgSIDELITEPANEL) Is Nothing Then
                If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY) Is Nothing Then
                    For i = 0 To window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).Answers.Count - 1
                        foundInCollection = False
                        For j = 1 To myCollection.Count
                            If window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).Answers.Item(i).BackendName = myCollection.Item(j).ToString Then
                                foundInCollection = True
                                ' Setting j past Count ends the For loop at the first match.
                                j = myCollection.Count + 1
                            End If
                        Next
                        If foundInCollection Then
                            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).Answers.Item(i).Visible Then
                                window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).Answers.Item(i).Visible = True
                            End If
                        Else
                            ' Unlike the other branch, Visible is set to False without checking
                            ' its current value.
                            window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).Answers.Item(i).Visible = False
                        End If
                    Next
                End If
            End If
        End If

    End Sub

#End Region

#Region "Sidelite Glass Name Filtering for non-custom glasses; Question: qSIDELITEGLASSNOVATECH, qSIDELITEGLASSTRIMLITE, qSIDELITEGLASSVERRESELECT, qSIDELITEGLASSSPECIALTY, qSIDELITEGLASSVITREART"

    ''' <summary>
    ''' Shows only the glasses listed under the chosen supplier at the fixed size on the matching
    ''' sidelite glass-name question. The family answer picks the question and manufacturer string,
    ''' attr2 names are collected from the filter table, and answers are matched without regard to
    ''' case.
    ''' </summary>
    Private Sub NonCustomSideliteGlassNameFiltering(ByRef window As Window)
        Dim sGlassFamilyQ As String
        Dim sGlassFamilyManuf As String
        Dim sqlCommand As String
        Dim dtGlasses As DataTable
        Dim row As DataRow
        Dim colGlasses As Collection
        Dim i As Integer
        Dim j As Integer
        Dim bFound As Boolean

        If Not window.QuestionGroups.Item(qgSIDELITEPANEL) Is Nothing Then
            If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY) Is Nothing Then
                sGlassFamilyQ = ""
                sGlassFamilyManuf = ""
                ' The manufacturer strings here differ from the transom mapping (several carry a "
                ' Glass" suffix), so they must match attr1 exactly as this table stores it.
                Select Case window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(qSIDELITEGLASSFAMILY).CurrentAnswerBackendName

                    Case "Novatech Complete Line Glass"
                        sGlassFamilyQ = qSIDELITEGLASSNOVATECH
                        sGlassFamilyManuf = "Novatech Glass"

                    Case "Specialty Complete Line Glass"
                        sGlassFamilyQ = qSIDELITEGLASSSPECIALTY
                        sGlassFamilyManuf = "Specialty Glass"

                    Case "Verre Complete Line Select"
                        sGlassFamilyQ = qSIDELITEGLASSVERRESELECT
                        sGlassFamilyManuf = "Verre Select"

                    Case "Trimlite Complete Line Glass"
                        sGlassFamilyQ = qSIDELITEGLASSTRIMLITE
                        sGlassFamilyManuf = "Trimlite Glass"

                    Case "Vitre-Art Complete Line Glass"
                        sGlassFamilyQ = qSIDELITEGLASSVITREART
                        sGlassFamilyManuf = "Vitreart"

                    Case "ODL Complete Line Glass"
                        sGlassFamilyQ = qSIDELITEGLASSODL
                        sGlassFamilyManuf = "ODL Glass"

                End Select
                If sGlassFamilyQ <> "" Then
                    If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ) Is Nothing Then
                        ' attr3 is selected but only attr2 is used; rows are ordered by glass
                        ' name.
                        sqlCommand = "select attr2,attr3 from attributes where groupid = " & PanelToSizeFilterGetFilterTable(window) & " and attr1 = '" & sGlassFamilyManuf & "' and attr3 = '13 7/8 x 79' order by attr2"
                        dtGlasses = Nothing
                        FillAttributeDataset(sqlCommand, dtGlasses)
                        colGlasses = New Collection

                        For Each row In dtGlasses.Rows
                            If Not row Is Nothing Then
                                ' Each glass name is added without a key, so duplicate rows give
                                ' duplicate entries, each of which can match one answer.
                                colGlasses.Add(row.Item(0).ToString, Nothing, Nothing, Nothing)

                            End If
                        Next
                        dtGlasses.Dispose()

                        For i = 0 To window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Count - 1
                            If window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).BackendName <> "Unanswered" Then
                                bFound = False
                                For j = 1 To colGlasses.Count
                                    ' Comparison is case-insensitive, so an answer named "clear"
                                    ' matches a row "CLEAR".
                                    If window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).BackendName.ToUpper() = colGlasses.Item(j).ToString.ToUpper() Then
                                        bFound = True
                                        If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible Then
                                            window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible = True
                                        End If
                                        ' A matched row is removed so it cannot match a later
                                        ' answer; the loop then ends because j is pushed past the
                                        ' new Count.
                                        colGlasses.Remove(j)
                                        j = colGlasses.Count + 1
                                    End If
                                Next
                                If Not bFound Then
                                    If window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible Then
                                        window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible = False
                                    End If
                                End If
                            Else
                                ' The Unanswered answer is always kept visible so the selection
                                ' can be cleared.
                                If Not window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible Then
                                    window.QuestionGroups(qgSIDELITEPANEL).Questions.Item(sGlassFamilyQ).Answers.Item(i).Visible = True
                                End If
                            End If
                        Next
                    End If
                End If

            End If

        End If
    End Sub

#End Region

#Region "Sidelite Unit Type Filtering; Question qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS"

    ''' <summary>
    ''' Hides every listed direct-set sidelite option, Unanswered included, on this window once any
    ''' window in the shared VSACommon is a non-transom full sidelite with fixed-size decorative
    ''' glass; otherwise nothing is changed.
    ''' </summary>
    Private Sub NonCustomSideliteUnitTypeFiltering(ByRef ow As Window)
        'If the windowset holds a non-transom full sidelite with fixed-size decorative glass, then hide the direct set sidelite options
        Dim SidelitePresent As Boolean = False
        Dim oCommon As VSACommon

        ' With no ParentCommon the scan is skipped, SidelitePresent stays False and the options
        ' keep their current visibility.
        If Not ow.ParentCommon Is Nothing Then
            oCommon = ow.ParentCommon
            For Each windows As Windowset In oCommon.WindowSets
                For Each windowx As Window In windows.Windows
                    ' Every window in every windowset is checked, including ow itself, and answers
                    ' are only ever hidden here, never shown again.
                    If (Not IsTransom(windowx) AndAlso IsFullSideliteWithFixedSizeDecorativeGlass(windowx)) Then
                        SidelitePresent = True
                    End If
                Next
            Next
        End If
        If SidelitePresent Then
            ' The eight answers are hidden one at a time; if any lookup throws, the exception is
            ' swallowed and the answers after the failing line keep their current visibility.
            Try
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("Steel Sidelite").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("Full Lite").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("1/2 Lite").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("3/4 Lite").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("53").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("64").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("Other").Visible = False
                ow.QuestionGroups.Item(qgUNITTYPE).Questions.Item(qUNITTYPE__DIRECT_SET_SIDELITE_OPTIONS).Answers.Item("Unanswered").Visible = False
            Catch ex As Exception

            End Try

        End If

    End Sub


#End Region

End Class
