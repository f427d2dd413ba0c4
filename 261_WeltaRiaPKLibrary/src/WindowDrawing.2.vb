' Builds the image paths that a window drawing uses for its glass insert and its door slab, and
' runs two checks before drawing. GenerateGlassLookupCode reads the glass family, glazing, size,
' caming and energy answers from the window's Door Panel or Sidelite Panel question group and
' joins them with "::". GetGlassImagePath turns that code into a path through two attributes-table
' queries, or reads the standard-glazing answers when no code is produced.
' GenerateWindowLookupString builds a file path from the same answers without the database, and
' GetSlabImagePath finds a slab image by style, panel name and material. Each lookup catches its
' own exceptions and returns an empty or partial string instead of raising.
#Region " Imports "

Imports ZALDETIA.CommonLibrary
Imports WeltaRia

Imports WeltaRia.CommonLogicValues
#End Region

Partial Public Class WindowDrawing : Inherits GeneratedScript_Drawing

    ''' <summary>
    ''' Turns the panel's glass answers into a relative image path of the form \\Family\file, using
    ''' the sidelite or door question names according to product type. It returns an empty string
    ''' when the family answer is not listed below or when any step throws. When the panel group or
    ''' its family question is missing, ProceedWithLookup stays True and the result becomes \\.jpg.
    ''' </summary>
    Private Function GenerateWindowLookupString(ByVal oW As Window) As String

        Dim ReturnVal As String = ""
        Try
            Dim GlassSize As String = ""
            Dim Glazing As String = ""
            Dim ProceedWithLookup As Boolean = True
            Dim GlassFamily As String = ""
            Dim GlassName As String = ""
            Dim IsSidelite As Boolean = False
            Dim oG As QuestionGroup
            Dim GlassFamilyBackendName As String

            ' Only these five product type IDs read the Sidelite Panel group and the sidelite
            ' question names; every other ID reads Door Panel. GenerateGlassLookupCode repeats the
            ' same test, so the two methods choose the same group.
            If oW.ProductTypeID = 1 Or oW.ProductTypeID = 27 Or oW.ProductTypeID = 29 Or _
                 oW.ProductTypeID = 34 Or oW.ProductTypeID = 39 Then
                oG = oW.QuestionGroups("Sidelite Panel")
                IsSidelite = True
            Else
                oG = oW.QuestionGroups("Door Panel")
            End If
            If IsSidelite = True Then
                If Not oG Is Nothing Then
                    If Not oG.Questions("Sidelite Glass Family") Is Nothing Then
                        GlassFamilyBackendName = ""
                        ' The family is matched on the answer's BackendName, not its display text.
                        ' Each family's complete-line and quick-ship answers share one case, so
                        ' they map to the same glazing question and folder name.
                        GlassFamilyBackendName = oG.Questions("Sidelite Glass Family").CurrentAnswer.BackendName
                        Select Case GlassFamilyBackendName
                            Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                                GlassName = "Sidelite Novatech Glass Name"
                                GlassFamily = "Novatech"
                            Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                                GlassName = "Sidelite Specialty Glass Name"
                                GlassFamily = "Specialty"
                            Case "Verre Complete Line Select", "Verre Quick Ship Select"
                                GlassName = "Verre Select Glass Name"
                                GlassFamily = "Verre Select"
                            Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                                GlassName = "Sidelite Trimlite Glass Name"
                                GlassFamily = "Trimlite"
                            Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                                GlassName = "Sidelite Vitre-Art Glass Name"
                                GlassFamily = "Vitre Art"
                            ' An unlisted family clears ProceedWithLookup, so the method returns
                            ' an empty string rather than a partial path.
                            Case Else
                                ProceedWithLookup = False
                                ReturnVal = ""
                        End Select

                        If ProceedWithLookup = True Then
                            If GlassName <> "" Then
                                If Not oG.Questions(GlassName) Is Nothing Then
                                    ' Glazing comes from the answer's ToString(), whereas family
                                    ' and size come from BackendName. If the glazing question is
                                    ' missing, Glazing stays empty and the file name is built from
                                    ' the size alone.
                                    Glazing = oG.Questions(GlassName).CurrentAnswer.ToString()
                                End If
                            End If
                            If Not oG.Questions("Sidelite Glass Size") Is Nothing Then
                                If Not oG.Questions("Sidelite Glass Size") Is Nothing Then

                                    ' Slashes are removed here and spaces later. A size of 22 1/2
                                    ' x 36 becomes 22 12 x 36 here, then 2212X36 once the file
                                    ' name strips spaces and upper-cases it.
                                    GlassSize = oG.Questions("Sidelite Glass Size").CurrentAnswer.BackendName.Replace("/", "")
                                Else
                                    GlassSize = ""
                                End If

                            Else
                                GlassSize = ""
                            End If

                            ' For the first family in the Select, the file name is glazing then
                            ' size with no separator, plus .png. Glazing Clear and size 22 x 36
                            ' give CLEAR22X36.png. Every other sidelite family puts the size first
                            ' with an underscore and uses .jpg, giving 22X36_CLEAR.jpg.
                            If GlassFamily = "Novatech" Then
                                ReturnVal = Glazing.Replace(" ", "").ToUpper & _
                                GlassSize.Replace(" ", "").ToUpper & ".png"
                            Else

                                ReturnVal = GlassSize.Replace(" ", "").ToUpper & "_" & Glazing.Replace(" ", "").ToUpper & ".jpg"
                            End If

                        End If
                    End If
                End If
            Else
                If Not oG Is Nothing Then
                    If Not oG.Questions("Door Glass Family") Is Nothing Then
                        Dim sGlassFamily As String = ""

                        sGlassFamily = oG.Questions("Door Glass Family").CurrentAnswer.BackendName
                        ' Unlike the sidelite branch, each door family's two answers are separate
                        ' cases. Each pair still sets the same glazing question and folder name.
                        Select Case sGlassFamily
                            Case "Novatech Quick Ship Glass"
                                GlassName = "Novatech Glass Name"
                                GlassFamily = "Novatech"
                            Case "Novatech Complete Line Glass"
                                GlassName = "Novatech Glass Name"
                                GlassFamily = "Novatech"
                            Case "Specialty Quick Ship Glass"
                                GlassName = "Specialty Glass Name"
                                GlassFamily = "Specialty"
                            Case "Specialty Complete Line Glass"
                                GlassName = "Specialty Glass Name"
                                GlassFamily = "Specialty"
                            Case "Verre Quick Ship Select"
                                GlassName = "Verre Select Glass Name"
                                GlassFamily = "Verre Select"
                            Case "Verre Complete Line Select"
                                GlassName = "Verre Select Glass Name"
                                GlassFamily = "Verre Select"
                            Case "Trimlite Complete Line Glass"
                                GlassName = "Trimlite Glass Name"
                                GlassFamily = "Trimlite"
                            Case "Trimlite Quick Ship Glass"
                                GlassName = "Trimlite Glass Name"
                                GlassFamily = "Trimlite"
                            Case "Vitre-Art Quick Ship Glass"
                                GlassName = "Vitre-Art Glass Name"
                                GlassFamily = "Vitre Art"
                            Case "Vitre-Art Complete Line Glass"
                                GlassName = "Vitre-Art Glass Name"
                                GlassFamily = "Vitre Art"
                            Case Else
                                ProceedWithLookup = False
                                ReturnVal = ""
                        End Select

                        If ProceedWithLookup = True Then
                            If GlassName <> "" Then
                                If Not oG.Questions(GlassName) Is Nothing Then
                                    Glazing = oG.Questions(GlassName).CurrentAnswer.ToString()
                                End If
                            End If
                            If Not oG.Questions("Glass Size") Is Nothing Then
                                If Not oG.Questions("Glass Size") Is Nothing Then

                                    GlassSize = oG.Questions("Glass Size").CurrentAnswer.BackendName.Replace("/", "")
                                Else
                                    GlassSize = ""
                                End If

                            Else
                                GlassSize = ""
                            End If


                            ' Door file names use three layouts: the first family gives
                            ' glazing+size.png, the family tested in the ElseIf gives
                            ' glazing_size.jpg, and the rest give size_glazing.jpg. With glazing
                            ' Clear and size 22 x 36 these are CLEAR22X36.png, CLEAR_22X36.jpg and
                            ' 22X36_CLEAR.jpg.
                            If GlassFamily = "Novatech" Then
                                ReturnVal = Glazing.Replace(" ", "").ToUpper & _
                                GlassSize.Replace(" ", "").ToUpper & ".png"
                            ElseIf GlassFamily = "Verre Select" Then
                                ReturnVal = Glazing.Replace(" ", "").ToUpper & "_" & GlassSize.Replace(" ", "").ToUpper & ".jpg"
                            Else

                                ReturnVal = GlassSize.Replace(" ", "").ToUpper & "_" & Glazing.Replace(" ", "").ToUpper & ".jpg"
                            End If

                        End If
                    End If
                End If
            End If


            ' When both parts are set, the family becomes a folder under a leading \\, for example
            ' \\Family\22X36_CLEAR.jpg. If either part is empty, the branch below wraps whatever
            ' ReturnVal holds in \\ and .jpg. That yields \\.jpg when nothing was read.
            If ProceedWithLookup = True Then
                If ReturnVal.Length > 0 And GlassFamily.Length > 0 Then

                    ReturnVal = "\\" & GlassFamily & "\" & ReturnVal
                Else
                    ReturnVal = "\\" & ReturnVal & ".jpg"
                End If
            Else
                ReturnVal = ""
            End If
        Catch ex As Exception
            ' Any exception, such as a question whose CurrentAnswer is Nothing, discards all
            ' progress and returns an empty string.
            ReturnVal = ""
        End Try

        Return ReturnVal
    End Function

    ''' <summary>
    ''' Builds the key used to find a glass image in the attributes table: a family label, then the
    ''' glazing, size, caming and energy answers, joined by "::". OverRideForQuickship forces the
    ''' Quick Ship form of the label for answers that would otherwise get the plain label. The
    ''' result is an empty string for an unlisted family, a missing panel group or family question,
    ''' or any exception.
    ''' </summary>
    Private Function GenerateGlassLookupCode(ByVal oW As Window, Optional ByVal OverRideForQuickship As Boolean = False) As String
        Dim ReturnVal As String = ""

        Try
            Dim ProceedWithLookup As Boolean = True
            Dim GlazingName As String = ""
            Dim IsSidelite As Boolean = False
            Dim oG As QuestionGroup

            If oW.ProductTypeID = 1 Or oW.ProductTypeID = 27 Or _
                oW.ProductTypeID = 29 Or oW.ProductTypeID = 34 Or oW.ProductTypeID = 39 Then
                oG = oW.QuestionGroups("Sidelite Panel")
                IsSidelite = True
            Else
                oG = oW.QuestionGroups("Door Panel")
            End If
            If IsSidelite = True Then
                If Not oG Is Nothing Then
                    If Not oG.Questions("Sidelite Glass Family") Is Nothing Then
                        Dim GlassFamilyBackendName As String = ""

                        GlassFamilyBackendName = oG.Questions("Sidelite Glass Family").CurrentAnswer.BackendName
                        Select Case GlassFamilyBackendName
                            ' In the sidelite branch, the quick-ship and complete-line answers
                            ' share one case. The label therefore carries Quick Ship only when
                            ' OverRideForQuickship is True, whichever answer was chosen.
                            Case "Novatech Complete Line Glass", "Novatech Quick Ship Glass"
                                GlazingName = "Sidelite Novatech Glass Name"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Novatech Glass Quick Ship"
                                Else
                                    ReturnVal = "Novatech Glass"
                                End If


                            Case "Specialty Complete Line Glass", "Specialty Quick Ship Glass"
                                GlazingName = "Sidelite Specialty Glass Name"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Specialty Glass Quick Ship"
                                Else
                                    ReturnVal = "Specialty Glass"
                                End If

                            Case "Verre Complete Line Select", "Verre Quick Ship Select"
                                GlazingName = "Sidelite Verre Select Glass Name"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Verre Select Quick Ship"
                                Else
                                    ReturnVal = "Verre Select"
                                End If

                            Case "Trimlite Complete Line Glass", "Trimlite Quick Ship Glass"
                                GlazingName = "Sidelite Trimlite Glass Name"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Trimlite Glass Quick Ship"
                                Else
                                    ReturnVal = "Trimlite Glass"
                                End If

                            Case "Vitre-Art Complete Line Glass", "Vitre-Art Quick Ship Glass"
                                GlazingName = "Sidelite Vitre-Art Glass Name"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Vitre-Art Glass Quick Ship"
                                Else
                                    ReturnVal = "Vitre-Art Glass"
                                End If

                            ' The sidelite branch adds a sixth family that
                            ' GenerateWindowLookupString does not list. That method returns empty
                            ' for this family, while this one still builds a code.
                            Case "ODL Complete Line Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "ODL Glass Quick Ship"
                                Else
                                    ReturnVal = "ODL Glass"
                                End If

                                GlazingName = "Sidelite ODL Glass Name"

                            Case Else
                                ProceedWithLookup = False
                                ReturnVal = ""
                        End Select

                        If ProceedWithLookup = True Then

                            ' If the glazing question is absent, its segment is skipped entirely
                            ' with no "::", so the later fields shift one position left. The size,
                            ' caming and energy segments below always append their separator, even
                            ' when empty.
                            If GlazingName <> "" Then
                                If Not oG.Questions(GlazingName) Is Nothing Then
                                    ReturnVal = ReturnVal & "::" & oG.Questions(GlazingName).CurrentAnswer.ToString()
                                End If
                            End If

                            If Not oG.Questions("Sidelite Glass Size") Is Nothing Then
                                If Not oG.Questions("Sidelite Glass Size") Is Nothing Then

                                    ' Size keeps its original BackendName with slashes and spaces
                                    ' intact, unlike the file-name form built in
                                    ' GenerateWindowLookupString.
                                    ReturnVal = ReturnVal & "::" & oG.Questions("Sidelite Glass Size").CurrentAnswer.BackendName

                                Else
                                    ReturnVal = ReturnVal & "::"

                                End If
                            Else
                                ReturnVal = ReturnVal & "::"
                            End If

                            If Not oG.Questions("Sidelite Caming Options") Is Nothing Then
                                ' A caming answer of N/A is stored as an empty field, so N/A and a
                                ' missing caming question give the same code.
                                If oG.Questions("Sidelite Caming Options").CurrentAnswer.BackendName = "N/A" Then
                                    ReturnVal = ReturnVal & "::"
                                Else
                                    ReturnVal = ReturnVal & "::" & oG.Questions("Sidelite Caming Options").CurrentAnswer.BackendName
                                End If

                            Else
                                ReturnVal = ReturnVal & "::"
                            End If


                            If Not oG.Questions("Sidelite Energetic Glass") Is Nothing Then
                                ' Energy is the last segment. Label L, glazing Clear, size 22 x
                                ' 36, caming N/A and energy answer E give L::Clear::22 x 36::::E.
                                ReturnVal = ReturnVal & "::" & oG.Questions("Sidelite Energetic Glass").CurrentAnswer.BackendName

                            Else
                                ReturnVal = ReturnVal & "::"
                            End If


                        End If
                    End If
                End If
            Else
                If Not oG Is Nothing Then
                    If Not oG.Questions("Door Glass Family") Is Nothing Then
                        Dim sGlazingName As String = ""

                        sGlazingName = oG.Questions("Door Glass Family").CurrentAnswer.BackendName
                        Select Case sGlazingName
                            ' In the door branch, a quick-ship answer always gives the Quick Ship
                            ' label. A complete-line answer gives the plain label unless
                            ' OverRideForQuickship is True.
                            Case "Novatech Quick Ship Glass"
                                GlazingName = "Novatech Glass Name"
                                ReturnVal = "Novatech Glass Quick Ship"
                            Case "Novatech Complete Line Glass"
                                GlazingName = "Novatech Glass Name"
                                ReturnVal = "Novatech Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Novatech Glass Quick Ship"
                                End If

                            Case "Specialty Quick Ship Glass"
                                GlazingName = "Specialty Glass Name"
                                ReturnVal = "Specialty Glass Quick Ship"


                            Case "Specialty Complete Line Glass"
                                GlazingName = "Specialty Glass Name"
                                ReturnVal = "Specialty Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Specialty Glass Quick Ship"
                                End If

                            Case "Verre Quick Ship Select"
                                GlazingName = "Verre Select Glass Name"
                                ReturnVal = "Verre Select Quick Ship"

                            Case "Verre Complete Line Select"
                                GlazingName = "Verre Select Glass Name"
                                ReturnVal = "Verre Select"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Verre Select Quick Ship"
                                End If

                            Case "Trimlite Complete Line Glass"
                                GlazingName = "Trimlite Glass Name"
                                ReturnVal = "Trimlite Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Trimlite Glass Quick Ship"
                                End If

                            Case "Trimlite Quick Ship Glass"
                                GlazingName = "Trimlite Glass Name"
                                ReturnVal = "Trimlite Glass Quick Ship"


                            Case "Vitre-Art Quick Ship Glass"
                                GlazingName = "Vitre-Art Glass Name"
                                ReturnVal = "Vitre-Art Glass Quick Ship"

                            Case "Vitre-Art Complete Line Glass"
                                GlazingName = "Vitre-Art Glass Name"
                                ReturnVal = "Vitre-Art Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "Vitre-Art Glass Quick Ship"
                                End If

                            Case "ODL Complete Line Glass"
                                GlazingName = "ODL Glass Name"
                                ReturnVal = "ODL Glass"
                                If OverRideForQuickship = True Then
                                    ReturnVal = "ODL Glass Quick Ship"
                                End If

                            Case Else
                                ProceedWithLookup = False
                                ReturnVal = ""
                        End Select

                        ' The door code has the same five-part layout and the same rules for the
                        ' separators as the sidelite code above, but reads the unprefixed question
                        ' names.
                        If ProceedWithLookup = True Then


                            If GlazingName <> "" Then
                                If Not oG.Questions(GlazingName) Is Nothing Then
                                    ReturnVal = ReturnVal & "::" & oG.Questions(GlazingName).CurrentAnswer.ToString()
                                End If
                            End If

                            If Not oG.Questions("Glass Size") Is Nothing Then
                                If Not oG.Questions("Glass Size") Is Nothing Then

                                    ReturnVal = ReturnVal & "::" & oG.Questions("Glass Size").CurrentAnswer.BackendName

                                Else
                                    ReturnVal = ReturnVal & "::"

                                End If
                            Else
                                ReturnVal = ReturnVal & "::"
                            End If

                            If Not oG.Questions("Caming Options") Is Nothing Then
                                If oG.Questions("Caming Options").CurrentAnswer.BackendName = "N/A" Then
                                    ReturnVal = ReturnVal & "::"
                                Else
                                    ReturnVal = ReturnVal & "::" & oG.Questions("Caming Options").CurrentAnswer.BackendName
                                End If

                            Else
                                ReturnVal = ReturnVal & "::"
                            End If

                            If Not oG.Questions("Energetic Glass") Is Nothing Then
                                ReturnVal = ReturnVal & "::" & oG.Questions("Energetic Glass").CurrentAnswer.BackendName

                            Else
                                ReturnVal = ReturnVal & "::"

                            End If

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ReturnVal = ""
        End Try

        Return ReturnVal
    End Function


    ''' <summary>
    ''' Returns a \\-prefixed relative path to a window's glass image, or an empty string. A
    ''' non-empty lookup code goes through two attribute queries. An empty code is treated as a
    ''' standard panel, and the path comes from the standard glazing answers instead. Errors in
    ''' either branch are swallowed, leaving whatever path was set before the failure.
    ''' </summary>
    Private Function GetGlassImagePath(ByVal oW As Window) As String
        Dim ImagePath As String = ""
        ' Called without the override, so the code carries Quick Ship only for quick-ship door
        ' answers.
        Dim GlassLookupCode As String = GenerateGlassLookupCode(oW)

        If GlassLookupCode.Length > 0 Then

            Try

                ' Doubling single quotes keeps the lookup code inside one SQL string literal. This
                ' first query maps the code to an image name held in attr2.
                Dim SQLCode As String = "Select attr2 from attributes where groupid = 598 and attr1 = '" + GlassLookupCode.Replace("'", "''") + "'"
                Dim db As PKDataAccess = New PKDataAccess(Me)
                Dim dt As DataTable = Nothing
                Dim dsResult As DataSet
                Dim dr As DataRow
                Dim ImgName As String = ""
                Dim GlassFamily As String

                dsResult = db.ExecuteQuery(SQLCode)
                If dsResult IsNot Nothing AndAlso dsResult.Tables.Count > 0 Then
                    dt = dsResult.Tables(0)

                End If


                If dt IsNot Nothing Then
                    ' When several rows match, only the last row is kept. No match leaves ImgName
                    ' empty, which skips the second query.
                    For Each dr In dt.Rows
                        ImgName = dr(0).ToString()
                    Next
                End If

                GlassFamily = ""

                ' The second query is keyed by a family name, which is recovered from the lookup
                ' code's leading label. The tests use upper-cased text, so the label's case does
                ' not matter. A label that matches none of these leaves GlassFamily empty and the
                ' path empty.
                If GlassLookupCode.ToUpper.StartsWith("NOVATECH") Then
                    GlassFamily = "Novatech Glass"
                ElseIf GlassLookupCode.ToUpper.StartsWith("SPECIALTY") Then
                    GlassFamily = "Specialty Glass"
                ElseIf GlassLookupCode.ToUpper.StartsWith("TRIMLITE") Then
                    GlassFamily = "Trimlite Glass"
                ElseIf GlassLookupCode.ToUpper.StartsWith("VERRE") Then
                    GlassFamily = "Verre Select"

                ElseIf GlassLookupCode.ToUpper.StartsWith("VITRE") Then
                    GlassFamily = "Vitre-Art Glass"
                ElseIf GlassLookupCode.ToUpper.StartsWith("ODL") Then
                    GlassFamily = "ODL Glass"

                End If

                If GlassFamily <> "" And ImgName <> "" Then

                    dsResult = Nothing
                    db = New PKDataAccess(Me)
                    dt = Nothing
                    ' Both values are quote-escaped as before. From each matching row, attrvalue
                    ' is placed before attr3 with a backslash between them, and again the last
                    ' matching row wins.
                    dsResult = db.ExecuteQuery("select attr3, attrvalue from attributes where groupid = 427 and attr1 = '" + _
                     GlassFamily.Replace("'", "''") + "' and attr2 = '" + _
                     ImgName.Replace("'", "''") + "'")

                    If dsResult IsNot Nothing AndAlso dsResult.Tables.Count > 0 Then
                        dt = dsResult.Tables(0)

                    End If

                    If dt IsNot Nothing Then
                        For Each dr In dt.Rows

                            ImagePath = dr(1).ToString() & "\" & dr(0).ToString()

                        Next
                    End If
                End If

            Catch ex As Exception
            End Try

        Else
            'this is a standard panel
            Try
                ' Standard panels only consult the Door Panel group, whatever the product type.
                If oW.QuestionGroups("Door Panel") IsNot Nothing Then
                    ' The glazing type's help image is used only when all of these hold: the
                    ' glazing method's backend name does not contain SEALED, the type question is
                    ' visible, the type answer does not contain DELTA, and the help image is not
                    ' blank.
                    If oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method") IsNot Nothing AndAlso _
                     oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method").CurrentAnswer IsNot Nothing AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method").CurrentAnswerBackendName.ToUpper().Contains("SEALED") = False AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type") IsNot Nothing AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type").Visible AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type").CurrentAnswer IsNot Nothing AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type").CurrentAnswer.BackendName.ToUpper().Contains("DELTA") = False AndAlso _
                        oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type").CurrentAnswer.HelpImage.Replace(" ", "") <> "" Then

                        ImagePath = oW.QuestionGroups("Door Panel").Questions("Standard Glazing Type").CurrentAnswer.HelpImage

                    End If


                    'now handle the Novatech glass lookups for standards
                    If oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method") IsNot Nothing AndAlso _
                     oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method").CurrentAnswer IsNot Nothing AndAlso _
                     oW.QuestionGroups("Door Panel").Questions("Standard Glazing Method").CurrentAnswerBackendName.ToUpper().Contains("SEALED") = False Then

                        Dim GlazingPkg As String
                        Dim GlassSizeBackendName As String
                        ' This block runs after the help-image step, so a fixed path set here
                        ' replaces the help image. Packages not listed, and the mini-blind case,
                        ' leave the earlier value in place.
                        GlazingPkg = CSSharedFunctions.GetAnswerBackendName(oW, "Door Panel", "Standard Glazing Method")
                        GlassSizeBackendName = CSSharedFunctions.GetAnswerBackendName(oW, "Door Panel", "Glass Size")

                        Select Case GlazingPkg.ToUpper()
                            Case "Clear Vent".ToUpper(), "Low E/Argon Vent".ToUpper()
                                ' The upper-cased size is compared first, so a size of 22 x 36
                                ' matches "22 X 36". Any other size for these two vent packages
                                ' keeps the earlier path.
                                If GlassSizeBackendName.ToUpper = "22 X 36" = True Then
                                    ImagePath = "\Novatech Glass\02-079-050-015.jpg"
                                ElseIf GlassSizeBackendName.ToUpper = "22 X 48" = True Then
                                    ImagePath = "\Novatech Glass\03-079-057-005.jpg"
                                End If
                            Case "Mini-Blinds, Raise/Lower and Tilt, Low E".ToUpper()

                            Case "Elevation Vent".ToUpper()
                                ImagePath = "\Novatech Glass\24-079-060-002.jpg"
                            Case "Elevation Vent With Georgian Grills".ToUpper(), "Elevation Vent With Rectangular Grills".ToUpper()
                                ImagePath = "\Novatech Glass\24-017-060-002.jpg"
                        End Select
                    End If

                End If

            Catch ex As Exception

            End Try

        End If

        ' Doubled backslashes are collapsed first, then a \\ prefix is ensured. Both \\Dir\a.jpg
        ' from the query and Dir\a.jpg end up as \\Dir\a.jpg.
        If ImagePath.Length > 0 Then
            ImagePath = ImagePath.Replace("\\", "\")
            If ImagePath.StartsWith("\") = True Then
                ImagePath = "\" & ImagePath
            Else
                ImagePath = "\\" & ImagePath
            End If
        End If

        Return ImagePath

    End Function

    ''' <summary>
    ''' Looks up a slab image name by style and panel name, limited to FIBERGLASS or STEEL rows by
    ''' IsFiberglassSlab. Quotes in both inputs are doubled to keep them inside their SQL literals.
    ''' It returns attr3 from the last matching row, an empty string when nothing matches, and the
    ''' value read so far if anything throws.
    ''' </summary>
    Public Function GetSlabImagePath(ByVal slabStyle As String, Optional ByVal NobelPanelName As String = "", Optional ByVal IsFiberglassSlab As Boolean = False) As String
        Dim retVal As String = ""
        Try
            Dim sql As String = "Select attr3 from attributes where groupID = 299 and Attr1 = '" + slabStyle.Replace("'", "''") + "' and Attr2 = '" + NobelPanelName.Replace("'", "''") + "'"
            If IsFiberglassSlab = True Then
                sql = sql & " and flddesc = 'FIBERGLASS'"
            Else
                sql = sql & " and flddesc = 'STEEL'"
            End If
            Dim db As PKDataAccess = New PKDataAccess(Me)
            Dim dt As DataTable = Nothing
            Dim dsResult As DataSet
            Dim dr As DataRow

            dsResult = db.ExecuteQuery(sql)
            If dsResult IsNot Nothing AndAlso dsResult.Tables.Count > 0 Then
                dt = dsResult.Tables(0)

            End If

            If dt IsNot Nothing Then
                For Each dr In dt.Rows
                    retVal = dr(0).ToString()

                Next
            End If
            dt.Dispose()
            dt = Nothing
        Catch ex As Exception

        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Returns False when the overall width or height is not positive, or when a frame short side
    ''' or head length that is visible or required has no usable value. The checks continue after
    ''' the first failure, but the result stays False.
    ''' </summary>
    Public Function Drawing_UnitCheck(ByVal window As AWindow) As Boolean
        Dim bReturn As Boolean = True

        'make sure mainwindow height and width are set
        If window.Width <= 0 Or window.Height <= 0 Then bReturn = False

        'make sure frame sizes are set
        For Each oDim As Dimension In window.Dimensions
            ' Hidden dimensions are checked only when their logic value is Require.
            If oDim.Visible Or oDim.CommonLogicValue = CommonLogicValues.Require Then

                ' NaN fails every comparison, so the test Value <= 0 alone would let an unset NaN
                ' dimension pass. The separate IsNaN test in this case catches it.
                Select Case oDim.BackendName
                    Case "Frame Short Side", "Frame Head Length"
                        'Ensure these dimensions have been defined by the user (we can't assume default values).
                        If oDim.Value <= 0 Or Single.IsNaN(oDim.Value) Then bReturn = False
                End Select

            End If
        Next


        Return bReturn
    End Function

    ''' <summary>
    ''' Picks the Door Panel group when it has visible questions, otherwise the Sidelite Panel
    ''' group, along with that group's glass size question. It then walks the visible glass-family
    ''' questions whose answer contains Standard. The result is True on every path.
    ''' </summary>
    Public Function CommodityGlassCheck(ByVal window As Window) As Boolean

        Dim DoorGlassSize As Question = Nothing
        Dim qg As QuestionGroup = Nothing

        ' AndAlso keeps HasVisibleQuestions from being read on a missing group. When neither group
        ' qualifies, qg stays Nothing and the loop is skipped.
        If Not window.QuestionGroups("Door Panel") Is Nothing AndAlso window.QuestionGroups("Door Panel").HasVisibleQuestions Then
            qg = window.QuestionGroups("Door Panel")
            DoorGlassSize = window.QuestionGroups("Door Panel").Questions("Glass Size")
        ElseIf Not window.QuestionGroups("Sidelite Panel") Is Nothing AndAlso window.QuestionGroups("Sidelite Panel").HasVisibleQuestions Then
            qg = window.QuestionGroups("Sidelite Panel")
            DoorGlassSize = window.QuestionGroups("Sidelite Panel").Questions("Sidelite Glass Size")
        End If

        If Not qg Is Nothing Then
            If Not DoorGlassSize Is Nothing Then
                For Each q As Question In qg.Questions
                    If q.BackendName.Contains("Glass Family") Then
                        If q.Visible Then
                            If q.CurrentAnswerBackendName.Contains("Standard") Then
                                If DoorGlassSize.CurrentAnswerBackendName <> "Unanswered" Then

                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Return True
    End Function


End Class
