' Works out the image file for an entry door or sidelite, and adjusts a few drawing values for
' certain product types. FindEntryDoorImageName reads answers from the window's door and sidelite
' question groups through GetQuestionCurrentStringValue and joins them into two "::" keys for
' LookupAttribute. Later lookups overwrite earlier ones. It then writes the chosen name into the
' unit type group's Image Name question and checks that the file exists under the configurator
' images path, falling back to "No Image" keys and then a direct query on the Attributes table.
' GetQuestionCurrentStringValue calls ValidateCurrentAnswer to pick a visible answer when a
' question has none, and the overrides replace base drawing values for chosen product types.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZALDETIA.Rendering
Imports ZALDETIA.DataLayer

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing


#Region " Members "

    ''' <summary>
    ''' Name of the question group that holds the Image Name, Direct Set Sidelite Options and mull
    ''' post height questions, shared by FindEntryDoorImageName and GetGlassOffsetValue.
    ''' </summary>
    Private Const qgUNITTYPE As String = "Unit Type"

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Returns the image name prefixed with "\\", or an empty string when no lookup finds one. As a
    ''' side effect it fills the hidden, locked Image Name question. The window is not reassigned
    ''' here despite ByRef.
    ''' </summary>
    Public Function FindEntryDoorImageName(ByRef window As Window) As String
        Dim Rtn As String
        ' Default height part of the first key, kept when Call Height is missing, hidden,
        ' unanswered or holds a height not listed below.
        Dim strFrameHt As String = "80"
        Dim strFrameWd As String
        Dim LiteFamily As String
        Dim strGlass As String
        Dim strSteelStyle As String
        Dim roCheck As WeltaRia.Question
        Dim FileFound As Boolean
        Dim strPath As String
        Dim odtAttributesTable As DataTable

        ' Ticket #468 added code to set frame height
        ' SOW 1026 - These build codes have changed from single quote to double quote
        If Not window.Dimensions("Call Height") Is Nothing AndAlso window.Dimensions("Call Height").Visible AndAlso Not window.Dimensions("Call Height").CurrentAnswer Is Nothing Then
            Dim strHt As String

            strHt = window.Dimensions("Call Height").CurrentAnswer.BackendName
            If strHt.Contains("""") Then
                ' Keeps the text up to and including the first double quote, so "84"" Frame"
                ' becomes "84"" and "Custom Frame Height 95"" x" becomes "Custom Frame Height
                ' 95"". Both can then match the Case labels; text without a quote is left as is.
                strHt = Mid$(strHt, 1, InStr(strHt, """"))
            End If
            ' A 79 inch answer maps to the "80" key, so 79 and 80 share one set of images.
            Select Case strHt
                Case "79""", "Custom Frame Height 79"""
                    strFrameHt = "80"
                Case "84""", "Custom Frame Height 84"""
                    strFrameHt = "84"
                Case "95""", "Custom Frame Height 95"""
                    strFrameHt = "95"
            End Select
        End If

        'Ticket #594 W-002416 Sidelite key combination
        strFrameWd = window.ProductTypeID
        ' Only product type 39 narrower than 20 takes the Sidelite prefix. For example, width 14
        ' with an 84 answer gives "Sidelite 84", while width 36 gives "Door 84".
        If window.ProductTypeID = 39 AndAlso window.Dimensions("Frame Width").Value < 20.0 Then
            strFrameHt = "Sidelite " & strFrameHt
        Else
            strFrameHt = "Door " & strFrameHt
        End If

        'Ticket #594 W-002416 Direct set lite kit key
        LiteFamily = GetQuestionCurrentStringValue(window, "Door Panel", "Door Lite Family") 'Ex window with lite and full lite, direct set kit, steel slab, prehun, etc.
        ' For the combo entrance patio door, the sidelite family replaces the door lite family in
        ' the first key.
        If (window.ProductType = WeltaRia.ProductTypes.eComboEntrancePatioDoor) Then
            LiteFamily = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Family")
        End If

        ' The style comes from the first of six questions that yields a value, door panel before
        ' sidelite panel. Passing True makes a hidden question count as empty, so the search moves
        ' on past it.
        strSteelStyle = GetQuestionCurrentStringValue(window, "Door Panel", "Steel Slab Style", True)     'Ex SPECIAL
        If Len(strSteelStyle) = 0 Then strSteelStyle = GetQuestionCurrentStringValue(window, "Door Panel", "Fiberglass Smooth Slab Style", True)    'Ex STANDARD
        If Len(strSteelStyle) = 0 Then strSteelStyle = GetQuestionCurrentStringValue(window, "Door Panel", "Fiberglass Wood Grain Slab Style", True)    'Ex STANDARD
        If Len(strSteelStyle) = 0 Then strSteelStyle = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Steel Sidelite Style", True)     'Ex SPECIAL 
        If Len(strSteelStyle) = 0 Then strSteelStyle = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Fiberglass Smooth Sidelite Style", True)    'Ex STANDARD 
        If Len(strSteelStyle) = 0 Then strSteelStyle = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Fiberglass Wood Grain Sidelite Style", True)    'Ex STANDARD 

        strGlass = GetQuestionCurrentStringValue(window, "Door Panel", "Door Glass Family", True)
        If Len(strGlass) = 0 Then strGlass = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Glass Family", True)

        ' Same first-non-empty search over twelve glass name questions, the six door panel ones
        ' before the six sidelite ones.
        Dim NTstrGlassNamePrefix As String = GetQuestionCurrentStringValue(window, "Door Panel", "Novatech Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Door Panel", "Trimlite Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Door Panel", "Masonite Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Door Panel", "Specialty Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Door Panel", "Vitre-Art Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Door Panel", "Verre Select Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Novatech Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Trimlite Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Masonite Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Specialty Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Vitre-Art Glass Name", True)
        If Len(NTstrGlassNamePrefix) = 0 Then NTstrGlassNamePrefix = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Verre Select Glass Name", True)

        ' The glass size is upper-cased when it is put into the key, so its case in the answer
        ' does not affect the match.
        Dim strGlassSize As String = GetQuestionCurrentStringValue(window, "Door Panel", "Glass Size", True)
        If Len(strGlassSize) = 0 Then strGlassSize = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Glass Size", True)

        ' Strips these prefixes from the glass family, so "Quick Ship Clear" becomes "Clear" and
        ' both share one key.
        If strGlass.Contains("Preferred Selection ") = True Then
            strGlass = Replace(strGlass, "Preferred Selection ", "")
        End If
        If strGlass.Contains("Quick Ship ") = True Then
            strGlass = Replace(strGlass, "Quick Ship ", "")
        End If
        If strGlass.Contains("Complete Line ") = True Then
            strGlass = Replace(strGlass, "Complete Line ", "")
        End If
        ' Example keys: "Door 84::Full Lite::SPECIAL" and "Clear::Name::22X64". The values 11 and
        ' "NA" are passed to LookupAttribute as they stand.
        Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::" & Trim(strSteelStyle), Trim(strGlass) & "::" & Trim(NTstrGlassNamePrefix) & "::" & UCase(Trim(strGlassSize)), "NA")

        ' Special Requirement S-2022 - Non-Painted PRIDOC Doors.
        Dim ExecPanel As String = GetQuestionCurrentStringValue(window, "Door Panel", "Executive Panel", True)
        If Len(ExecPanel) = 0 Then ExecPanel = GetQuestionCurrentStringValue(window, "Sidelite Panel", "Sidelite Executive Panel", True)
        ' Each If from here on overwrites Rtn when its test holds, so the last one that applies
        ' wins. An executive panel with "No Glass" or "Standard" ends with the Noble Panel key and
        ' "::::No Glass".
        If Len(ExecPanel) > 0 Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::Noble Panel::" & Trim(ExecPanel), Trim(strGlass) & "::" & Trim(NTstrGlassNamePrefix) & "::" & UCase(Trim(strGlassSize)), "NA")
        End If

        If strGlass = "No Glass" Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::" & Trim(strSteelStyle), "::::No Glass", "NA")
        End If

        If Len(ExecPanel) > 0 And strGlass = "No Glass" Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::Noble Panel::" & Trim(ExecPanel), "::::No Glass", "NA")
        End If

        ' "Standard" glass uses the same second key as "No Glass".
        If strGlass = "Standard" Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::" & Trim(strSteelStyle), "::::No Glass", "NA")
        End If

        If Len(ExecPanel) > 0 And strGlass = "Standard" Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::Noble Panel::" & Trim(ExecPanel), "::::No Glass", "NA")
        End If

        ' The question receives the raw name, before the "\\" prefix and the LowE/Argon removal
        ' below, and is hidden and locked so the user cannot change it.
        If Not window.QuestionGroups(qgUNITTYPE) Is Nothing Then
            roCheck = window.QuestionGroups(qgUNITTYPE).Questions("Image Name")
            If Not roCheck Is Nothing Then
                roCheck.CurrentStringValue = Rtn
                roCheck.Visible = False
                roCheck.Locked = True
            End If
        End If
        ' The "\\" prefix marks the name as relative, so the next block can swap it for the images
        ' folder.
        If Len(Rtn) > 0 Then Rtn = "\\" & Rtn

        If Rtn.Contains("LowE/Argon") Then
            Rtn = Replace(Rtn, "LowE/Argon", "")
        End If

        If Len(Rtn) > 0 AndAlso Rtn.Contains("\\") Then
            ' Example: with images path "C:\Img" and Rtn "\\doors\a.png", this gives
            ' "C:\Img\doors\a.png". When the path already ends in "\", no second separator is
            ' added. FileFound stays False when Rtn is empty.
            strPath = Replace(Rtn, "\\", DataAccess.ConfiguratorImagesPath & "\")
            If DataAccess.ConfiguratorImagesPath.EndsWith("\") = True Then
                strPath = Replace(Rtn, "\\", DataAccess.ConfiguratorImagesPath)
            End If

            FileFound = System.IO.File.Exists(strPath)
        End If

        ' An empty name or a missing file both lead to the "No Image" lookup, which keys on glass
        ' size alone in the second key.
        If Len(Rtn) = 0 OrElse Not FileFound Then
            Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::" & Trim(strSteelStyle), "No Image::::" & UCase(Trim(strGlassSize)), "NA")

            ' With an executive panel, the panel name is added to the first key as a fourth part
            ' after the style, unlike the "Noble Panel" keys used above.
            If Len(ExecPanel) > 0 Then
                Rtn = window.LookupAttribute(11, Trim(strFrameHt) & "::" & Trim(LiteFamily) & "::" & Trim(strSteelStyle) & "::" & Trim(ExecPanel), "No Image::::" & UCase(Trim(strGlassSize)), "NA")
            End If

            ' The direct query runs only when both lookups returned nothing, the style has more
            ' than one character and the style is not "Executive Panel". Apostrophes in the size
            ' are doubled so they stay inside the SQL string literal.
            If Len(Rtn) = 0 And Len(strSteelStyle) > 1 And strSteelStyle <> "Executive Panel" Then
                ' We cant find a Jet with "No Image" in the Image Name Field, we need to look at the attributes table and try to find an image for this combo
                Dim SQLStr As String = "SELECT Attr1, AttrValue FROM Attributes WHERE Attr2 = 'No Image::::" & Replace(UCase(Trim(strGlassSize)), "'", "''") & "'"
                Me.FillAttributeDataset(SQLStr, odtAttributesTable)
                If Not odtAttributesTable Is Nothing Then
                    For Each dr As DataRow In odtAttributesTable.Rows
                        ' The first row whose Attr1 contains both the frame key and the style is
                        ' used. If no row matches, Rtn stays empty.
                        If Not dr Is Nothing AndAlso dr.Item("Attr1").ToString.Contains(strFrameHt) Then
                            If Not dr.Item("Attr1").ToString.Contains(strSteelStyle) Then
                                Continue For
                            Else
                                Rtn = dr.Item("AttrValue").ToString
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' The fallback name gets the same "\\" prefix but is not checked against the file
            ' system, and the Image Name question keeps the earlier value.
            If Len(Rtn) > 0 Then Rtn = "\\" & Rtn
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Get current string value from question 
    ''' </summary>
    Public Function GetQuestionCurrentStringValue(ByVal oW As AWindow, ByVal strQG As String, ByVal strQ As String, Optional ByVal bCheckVisiblity As Boolean = False, Optional ByRef strStringValue As String = "") As String
        Dim oQ As Question
        Dim oQG As QuestionGroup

        If Not oW.QuestionGroups(strQG) Is Nothing Then

            oQG = oW.QuestionGroups.Item(strQG)

            If Not oW Is Nothing AndAlso Not oQG Is Nothing Then

                oQ = oQG.Questions(strQ)

                If Not oQ Is Nothing Then
                    ' ValidateCurrentAnswer may set an answer here, and that answer is then
                    ' used by this call.
                    If oQ.CurrentAnswer Is Nothing Then
                        'If current answer is nothing, then try to validate it
                        'one more time
                        ValidateCurrentAnswer(oQ)

                        'If it's still nothing - return empty result
                    End If
                    If Not oQ.CurrentAnswer Is Nothing Then
                        strStringValue = oQ.CurrentAnswer.BackendName
                        If bCheckVisiblity Then
                            If oQ.Visible = True Or oQ.CommonLogicValue = WeltaRia.CommonLogicValues.cvForceVisibleTrue Then
                                Return strStringValue
                            End If
                        Else
                            Return strStringValue
                        End If

                    End If
                End If
            End If
        End If

        Return ""
    End Function

    'Try to find a visible answer, if the current answer
    '  is not visible - needed at the "export to CAD" screen.
    Private Function ValidateCurrentAnswer(ByVal oQ As Question) As Boolean
        Dim bResult As Boolean = False
        ' With no current answer, the first visible answer is taken, and nothing changes when none
        ' is visible. This is the only branch reached from GetQuestionCurrentStringValue, which
        ' calls here only when the answer is Nothing.
        If oQ.CurrentAnswer Is Nothing Then
            For Each oA As Answer In oQ.Answers
                If oA.Visible Then
                    oQ.CurrentAnswer = oA
                    bResult = True
                    Exit For
                End If
            Next
        Else
            ' When the current string value matches a hidden answer, it is replaced by the first
            ' visible one. A visible match, or no match at all, leaves the answer unchanged.
            For Each oAns As Answer In oQ.Answers
                If oQ.CurrentStringValue = oAns.StringValue Then
                    If oAns.Visible Then Exit For
                    For Each oA As Answer In oQ.Answers
                        If oA.Visible Then
                            oQ.CurrentAnswer = oA
                            bResult = True
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next
        End If
        Return bResult
    End Function

#End Region

#Region " Overrides / Overloads "

    ''' <summary>
    ''' Dual casements always draw two glass areas. Every other type keeps the base count.
    ''' </summary>
    Public Overrides Sub GetGlassCount(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType
            Case ProductTypes.eDualCasement
                DrawingInfo.GlassCount = 2
            Case Else
                MyBase.GetGlassCount(window, DrawingInfo)
        End Select
    End Sub
    ''' <summary>
    ''' Fixed unit widths: two for dual casements and four for bay windows. Other types use the base
    ''' calculation.
    ''' </summary>
    Public Overrides Sub GetUnitWide(ByVal window As AWindow, ByRef DrawingInfo As DrawingInformation)
        Select Case DrawingInfo.ProductType
            Case ProductTypes.eDualCasement
                DrawingInfo.UnitWide = 2
            Case ProductTypes.eBayWindow
                DrawingInfo.UnitWide = 4
            Case Else
                MyBase.GetUnitWide(window, DrawingInfo)
        End Select
    End Sub

    ''' <summary>
    ''' ticket #198  change to stop putting TC data in Rell field for D14 product
    ''' 
    ''' Gets the offset value.
    ''' </summary>
    ''' <param name="window">The window.</param>
    ''' <param name="ProductType">Type of the product.</param>
    ''' <param name="OffsetLocation">The offset location.</param>
    ''' <param name="lOffsetList">The offset list.</param>
    Public Overrides Function GetGlassOffsetValue(ByVal window As AWindow, ByVal ProductType As ProductTypes _
                                                      , ByVal OffsetLocation As OffsetLocations _
                                                      , ByRef lOffsetList As DrawingOffsetList) As Single

        ' Starts from the base value, which is returned unchanged unless the combo door case below
        ' applies.
        Dim rtnValue As Single = MyBase.GetGlassOffsetValue(window, ProductType, OffsetLocation, lOffsetList)
        Dim qDirectSetSideliteOption As Question = Nothing

        If window.ProductType = ProductTypes.eComboEntrancePatioDoor And OffsetLocation = OffsetLocations.TC Then
            Dim oQGUnitType As QuestionGroup = window.QuestionGroups.Item(qgUNITTYPE)
            If Not oQGUnitType Is Nothing Then
                qDirectSetSideliteOption = oQGUnitType.Questions.Item("Direct Set Sidelite Options")
            End If
            ' The answers "Unanswered", "Full Lite" and "PVC Direct Set" keep the base value. Any
            ' other answer switches to the mull post height.
            If Not qDirectSetSideliteOption Is Nothing _
                AndAlso (qDirectSetSideliteOption.CurrentAnswerBackendName <> "Unanswered" _
                And qDirectSetSideliteOption.CurrentAnswerBackendName <> "Full Lite" _
                And qDirectSetSideliteOption.CurrentAnswerBackendName <> "PVC Direct Set") Then
                qDirectSetSideliteOption = oQGUnitType.Questions.Item("Height of Mull Post (Floor to Center of Mull Post)")
                If Not qDirectSetSideliteOption Is Nothing Then
                    ' For example, a mull post height of 40 gives 40.8733. If the height question
                    ' is missing, the base value is kept.
                    rtnValue = qDirectSetSideliteOption.CurrentFloatValue + 0.8733
                End If
            End If
        End If

        Return rtnValue
    End Function

#End Region

End Class
