' Gathers glass, fiberglass-slab and door-size data from a configured Window's question groups and
' dimensions for use in pricing. FillGlassDataByWindow picks question names by product type, reads
' their backend answers and fills its ByRef outputs with glazing answers, glass size, pane
' thickness, thermo thickness and shape. GetMasterGrainSlabPricing combines a door size string
' from GetDoorSize with the slab style, manufacturer and texture answers in a nested attribute
' query, then scales the value by panel count. GetDoorSize passes to GetDoorSize_NewLogic, which
' joins call height and call width strings from helper functions; for custom widths, the width is
' fitted from the frame thickness and a working width. Most helpers catch exceptions and return an
' empty string or zero rather than throwing.
Partial Public Class Pricing
    Inherits GeneratedScript_Pricing

#Region "Constants"

#End Region 'Constants

#Region "Methods"

    ''' <summary>
    ''' Every output is reset before the Select, so a product type that matches no case returns
    ''' blank answers and zero sizes. Each branch chooses a question group and question names, then
    ''' reads answers as backend names through GetAnswerBackendName.
    ''' </summary>
    Private Sub FillGlassDataByWindow(ByVal ow As Window, ByRef GlazingMethodAnswer As String, ByRef GlassTypeAnswer As String, ByRef TemperingAnswer As String, ByRef GlassEnergyAnswer As String,
                                      ByRef GlassWidth As Single, ByRef GlassHeight As Single,
                                      ByRef GlassThickness As Integer, ByRef ThermoThickness As Single, ByRef ThermoShape As String)

        Dim qgSurchargeFromAnswer As String = ""
        Dim qSurchargeFromAnswer As String = ""
        Dim qGlazingMethod As String = ""
        Dim qGlassType As String = ""
        Dim qTempering As String = ""
        Dim qEnergyGlass As String = ""
        GlazingMethodAnswer = ""
        TemperingAnswer = ""
        GlassTypeAnswer = ""
        GlassEnergyAnswer = ""
        GlassWidth = 0
        GlassHeight = 0
        GlassThickness = 0
        ThermoThickness = 0
        ThermoShape = ""
        Select Case ow.ProductType
            Case ProductTypes.SINGLESWINGENTRY
                qgSurchargeFromAnswer = qgDOORPANEL
                qGlazingMethod = "Standard Glazing Method"
                qGlassType = "Standard Glazing Type"
                qTempering = "Standard Glass Strength"
                qEnergyGlass = "Energetic Glass"
                ' All four glazing answers come from the door panel group under the shared
                ' "Standard ..." question names.
                GlazingMethodAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlazingMethod)
                GlassTypeAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlassType)
                TemperingAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qTempering)
                GlassEnergyAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qEnergyGlass)
                Dim SL As IGP_Glass_Surcharge = IGP_Glass_Surcharge.None
                ' The surcharge class of the glass type decides later whether a pane thickness of
                ' 4 is raised to 5.
                SL = Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)
                GlassWidth = GetGlassWidth(ow)
                GlassHeight = GetGlassHeight(ow)

                ' IF TRIPLE GLAZING, SET THICKNESS TO 1 1/16 to produce 3 7/8" part (47/64 thick glass)
                ThermoThickness = 0.875
                ' The match ignores case because the answer is upper-cased, so a method such as
                ' "Triple Pane" gives 1.0625 and every other method keeps 0.875.
                If GlazingMethodAnswer.ToUpper.Contains("TRIPLE") = True Then ThermoThickness = 1.0625

                'IP-1131
                GlassThickness = GetIGPGlassPaneThickness(GlassWidth, GlassHeight)
                ' The pane thickness is the larger of two lookups of the same size, and only runs
                ' when both sizes are positive; otherwise the first lookup's value stands.
                If (GlassWidth > 0 And GlassHeight > 0) Then
                    Dim AreaGT = GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    If AreaGT > GlassThickness Then
                        GlassThickness = AreaGT
                    End If
                    ' For example, a lookup of 4 on a glass type whose surcharge class is not None
                    ' becomes 5, while a thickness of 3 or 6 is left alone.
                    If (SL <> IGP_Glass_Surcharge.None) AndAlso GlassThickness = 4 Then GlassThickness = 5
                End If
                ' The single-swing entry door always reports a rectangular thermo shape; the glass
                ' size answer is not consulted here.
                Try
                    ThermoShape = "RECTANGLE"
                Catch ex As Exception

                End Try
            ' Outswing and bifold doors read the same door panel answers as the entry door, but
            ' use a fixed thermo thickness of 1 and derive the shape from the glass size answer.
            Case ProductTypes.SINGLEPANELOUTSWING, _
                 ProductTypes.TWOPANELOUTSWING, _
                 ProductTypes.THREEPANELOUTSWING, _
                 ProductTypes.FOURPANELOUTSWING, _
                 ProductTypes.BIFOLDDOOR
                qgSurchargeFromAnswer = qgDOORPANEL
                qGlazingMethod = "Standard Glazing Method"
                qGlassType = "Standard Glazing Type"
                qTempering = "Standard Glass Strength"
                qEnergyGlass = "Energetic Glass"
                Dim DoorSize_Question As String = qDOORPANELGLASSSIZE
                GlazingMethodAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlazingMethod)
                GlassTypeAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlassType)
                TemperingAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qTempering)
                GlassEnergyAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qEnergyGlass)
                Dim GT As IGP_Glass_Type = IGP_Glass_Type.not_valid
                Dim SL As IGP_Glass_Surcharge = IGP_Glass_Surcharge.None
                GT = GetIGP_Glass_Type(GlazingMethodAnswer, GlassTypeAnswer, TemperingAnswer, GlassEnergyAnswer)
                SL = Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)
                GlassWidth = GetGlassWidth(ow)
                GlassHeight = GetGlassHeight(ow)

                'BOSSIG-18
                ThermoThickness = 1
                'IP-1131
                GlassThickness = GetIGPGlassPaneThickness(GlassWidth, GlassHeight)
                ' This is the same thickness rule as the entry door: the larger lookup wins, and a
                ' surcharged glass type turns 4 into 5.
                If (GlassWidth > 0 And GlassHeight > 0) Then
                    Dim AreaGT = GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    If AreaGT > GlassThickness Then
                        GlassThickness = AreaGT
                    End If
                    If (SL <> IGP_Glass_Surcharge.None) AndAlso GlassThickness = 4 Then GlassThickness = 5
                End If
                ' The glass size answer is upper-cased and tested in a fixed order, and the first
                ' match wins, so a name containing both CAMBER and ARCH gives CAMBERTOP; with no
                ' match, ThermoShape stays "".
                Dim GlassSize As String = GetAnswerBackendName(ow, qgSurchargeFromAnswer, DoorSize_Question).ToUpper
                If GlassSize.Contains("HALF") Then
                    ThermoShape = "HALFMOON"

                ElseIf GlassSize.Contains("OVAL") Then
                    ThermoShape = "OVAL"

                ElseIf GlassSize.Contains("CAMBER") Then
                    ThermoShape = "CAMBERTOP"

                ElseIf GlassSize.Contains("SCROLL") Then
                    ThermoShape = "SCROLLTOP"

                ElseIf GlassSize.Contains("ARCH") Then
                    ThermoShape = "ARCH"

                End If
            ' Sidelites read their own panel group, with the question names prefixed "Sidelite".
            Case ProductTypes.SIDELITE
                qgSurchargeFromAnswer = qgSIDELITEPANEL
                qGlazingMethod = "Sidelite Standard Glazing Method"
                qGlassType = "Sidelite Standard Glazing Type"
                qTempering = "Sidelite Standard Glass Strength"
                qEnergyGlass = "Sidelite Energetic Glass"
                Dim SDLGlazingSizeQuestion As String = qSIDELITEGLASSSIZE
                GlazingMethodAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlazingMethod)
                GlassTypeAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlassType)
                TemperingAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qTempering)
                GlassEnergyAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qEnergyGlass)
                Dim SL As IGP_Glass_Surcharge = IGP_Glass_Surcharge.None
                SL = Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)
                GlassWidth = GetGlassWidth(ow)
                GlassHeight = GetGlassHeight(ow)
                'BOSSIG-18
                ThermoThickness = 1
                ' Unlike the door branches, GlassThickness is not looked up first, so it starts at
                ' the reset value 0 and takes the area lookup only when width and height are both
                ' positive; a zero size leaves it at 0.
                If Val(GlassWidth) > 0 And Val(GlassHeight) > 0 Then
                    Dim AreaGT = GetIGPGlassPaneThickness(Val(GlassWidth), Val(GlassHeight))
                    If AreaGT > GlassThickness Then
                        GlassThickness = AreaGT
                    End If
                    If (SL <> IGP_Glass_Surcharge.None) AndAlso GlassThickness = 4 Then GlassThickness = 5
                End If
                ' The shape keywords are tested in the same order as for doors, so the first match
                ' decides and no match leaves "".
                Dim gShape As String = GetAnswerBackendName(ow, qgSurchargeFromAnswer, SDLGlazingSizeQuestion).ToUpper
                If gShape.Contains("HALF") Then
                    ThermoShape = "HALFMOON"

                ElseIf gShape.Contains("OVAL") Then
                    ThermoShape = "OVAL"

                ElseIf gShape.Contains("CAMBER") Then
                    ThermoShape = "CAMBERTOP"

                ElseIf gShape.Contains("SCROLL") Then
                    ThermoShape = "SCROLLTOP"

                ElseIf gShape.Contains("ARCH") Then
                    ThermoShape = "ARCH"

                End If
            ' Patio doors read the general glass group and fill only the answer strings, so the
            ' glass size, thickness and shape outputs keep their reset values.
            Case ProductTypes.PATIODOOR, _
                 ProductTypes.PATIODOORTWOPANEL, _
                 ProductTypes.PATIODOORTHREEPANEL, _
                 ProductTypes.PATIODOORFOURPANEL
                qgSurchargeFromAnswer = qgGLASS
                qGlazingMethod = "Glazing Method"
                Dim SL As IGP_Glass_Surcharge = IGP_Glass_Surcharge.None
                ' Series 1 and 18 convert the glazing method into a pane type and choose an
                ' interior or exterior glass type question; all other series read the general
                ' glass type question directly.
                Select Case ow.SeriesID
                    Case 1, 18
                        ' InteriorPanel is fixed at False, so every method that tests it takes the
                        ' exterior glass type question.
                        Dim InteriorPanel As Boolean = False
                        GlazingMethodAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlazingMethod)
                        Dim PaneType As String = ""
                        qTempering = "Glass Strength"
                        ' Both sides are upper-cased, so the method answer matches these labels
                        ' regardless of case.
                        Select Case GlazingMethodAnswer.ToUpper
                            Case "Thermo Exterior Single Interior".ToUpper
                                If InteriorPanel Then
                                    PaneType = "SINGLE"
                                    qGlassType = qGLASS_INTERIORPANELGLASSTYPE
                                Else
                                    PaneType = "DOUBLE"
                                    qGlassType = qGLASS_EXTERIORPANELGLASSTYPE
                                End If
                            Case "Thermo Exterior & Interior".ToUpper
                                PaneType = "DOUBLE"
                                If InteriorPanel Then
                                    qGlassType = qGLASS_INTERIORPANELGLASSTYPE
                                Else
                                    qGlassType = qGLASS_EXTERIORPANELGLASSTYPE
                                End If
                            Case "Exterior Set Only, Thermo".ToUpper
                                PaneType = "DOUBLE"
                                qGlassType = qGLASS_EXTERIORPANELGLASSTYPE
                            Case "Single Exterior & Interior".ToUpper
                                PaneType = "SINGLE"
                                If InteriorPanel Then
                                    qGlassType = qGLASS_INTERIORPANELGLASSTYPE
                                Else
                                    qGlassType = qGLASS_EXTERIORPANELGLASSTYPE
                                End If
                            Case "Exterior Set Only, Single".ToUpper
                                PaneType = "SINGLE"
                                qGlassType = qGLASS_EXTERIORPANELGLASSTYPE
                            Case "Interior Set Only, Single".ToUpper
                                PaneType = "SINGLE"
                                qGlassType = qGLASS_INTERIORPANELGLASSTYPE
                            Case "Interior Set Only, Thermo".ToUpper
                                PaneType = "DOUBLE"
                                qGlassType = qGLASS_INTERIORPANELGLASSTYPE
                        End Select
                        ' The glazing method output is replaced by "SINGLE" or "DOUBLE"; a method
                        ' not listed above leaves PaneType empty and qGlassType at its initial "".
                        GlazingMethodAnswer = PaneType
                        GlassTypeAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlassType)
                        TemperingAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qTempering)
                        SL = Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)
                    ' Here the glazing method answer is returned as read, without the conversion
                    ' to a pane type.
                    Case Else
                        qGlassType = qGLASS_GLASSTYPE
                        qTempering = "Glass Strength"
                        GlazingMethodAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlazingMethod)
                        GlassTypeAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qGlassType)
                        TemperingAnswer = GetAnswerBackendName(ow, qgSurchargeFromAnswer, qTempering)
                        SL = Get_IGP_Glass_Surcharge_Type(GlassTypeAnswer)
                End Select
        End Select


    End Sub



    ''' <summary>
    ''' Returns 0 unless the window is a fiberglass slab and all four lookup strings are found;
    ''' otherwise the value comes from the attribute tables, multiplied by the number of panels.
    ''' </summary>
    Private Function GetMasterGrainSlabPricing(ByVal ow As Window) As Double
        Dim Available As Double = 0
        If IsFiberglassSlab(ow) Then
            'ISSUE #: 1753
            Dim GroupName As String
            Dim BEName As String
            Dim Topside As String
            Dim Description As String
            Dim qg As QuestionGroup
            Dim bSide As Boolean = False
            Dim qmanu As String = ""
            Dim qStyle As String = ""

            Dim qTexture As String = ""

            ' These product type IDs read the sidelite panel group and its fiberglass questions;
            ' all others read the door panel group.
            If ow.ProductTypeID = 1 Or _
               ow.ProductTypeID = 27 Or _
               ow.ProductTypeID = 29 Or _
               ow.ProductTypeID = 34 Or _
               ow.ProductTypeID = 39 Then
                qg = ow.QuestionGroups(qgSIDELITEPANEL)
                bSide = True

                qmanu = "Fiberglass Sidelite Manufacturer"
                qStyle = qSIDELITEFIBERGLASSSLAB
                qTexture = qSIDELITEFIBERGLASSSLABTEXTURE
            Else
                qg = ow.QuestionGroups(qgDOORPANEL)
                qmanu = "Fiberglass Slab Manufacturer"
                qStyle = qDOORPANELFIBERGLASSSLAB
                qTexture = qDOORPANELFIBERGLASSSLABTEXTURE
            End If

            GroupName = ""
            BEName = ""
            Topside = ""
            Description = ""
            ' The door size string serves as the size key in the attribute lookup; an empty result
            ' later skips the query.
            GroupName = GetDoorSize(ow)

            ' If Sidelite, Parent Question Group will be "Sidelite Panel"

            If Not qg Is Nothing Then

                ' Each answer is read only when both the question and its current answer exist;
                ' otherwise its string stays "" and the query below is skipped.
                If Not qg.Questions(qStyle) Is Nothing Then
                    If Not qg.Questions(qStyle).CurrentAnswer Is Nothing Then
                        Topside = qg.Questions(qStyle).CurrentAnswer.BackendName
                    End If
                End If

                If Not qg.Questions(qmanu) Is Nothing Then
                    If Not qg.Questions(qmanu).CurrentAnswer Is Nothing Then
                        Description = qg.Questions(qmanu).CurrentAnswer.BackendName
                    End If
                End If

                If Not qg.Questions(qTexture) Is Nothing Then
                    If Not qg.Questions(qTexture).CurrentAnswer Is Nothing Then
                        BEName = qg.Questions(qTexture).CurrentAnswer.BackendName
                    End If
                End If

                ' All four keys are required, so one missing answer leaves the price at 0.
                If BEName <> "" And GroupName <> "" And Description <> "" And Topside <> "" Then
                    Dim SqlTopQ As String = ""

                    ' The inner query picks one attrvalue matching size, style, texture and
                    ' manufacturer; single quotes are doubled so values containing an apostrophe
                    ' stay inside their SQL string literals.
                    SqlTopQ = "Select top 1 attrvalue from attributes where groupid = 446 and attr2 = '" & GroupName.Replace("'", "''") & "' " & _
                        "and attr1 = '" & Topside.Replace("'", "''") & "' " & _
                        "and attr3 = '" & BEName.Replace("'", "''") & "' " & _
                        "and flddesc = '" & Description.Replace("'", "''") & "'"

                    ' The outer query returns flddesc from rows whose attr1 equals that value; if
                    ' the inner query finds nothing, it yields NULL, the comparison fails and no
                    ' rows come back.
                    Dim strSQL As String = "Select flddesc from attributes where groupid = 549 " & _
                                        "and attr1 = (" & SqlTopQ & ")"

                    Try

                        Dim dt As DataTable = Nothing

                        FillAttributeDataset(strSQL, dt)
                        If Not dt Is Nothing Then

                            ' Each row overwrites Available, so the last row wins; commas become
                            ' periods because Val reads only '.' as a decimal point, turning
                            ' "12,5" into 12.5.
                            For Each dr As DataRow In dt.Rows
                                Available = Val(dr.Item(0).ToString.Replace(",", "."))
                            Next

                        End If

                        ' The per-panel value is scaled by panel count, so 150 for a three-panel
                        ' outswing becomes 450; other product types keep the single value.
                        Select Case ow.ProductType
                            Case ProductTypes.TWOPANELEXTERIORSWING, _
                                 ProductTypes.TWOPANELINTERIORSWING, _
                                 ProductTypes.TWOPANELOUTSWING
                                Available = Available * 2
                            Case ProductTypes.THREEPANELOUTSWING
                                Available = Available * 3
                            Case ProductTypes.FOURPANELOUTSWING
                                Available = Available * 4

                        End Select

                    Catch ex As Exception

                    End Try

                End If
            End If
        End If


        Return Available

    End Function

    Private Function GetMasterGrainSDLPricing(ByVal ow As Window) As Double
        Dim Available As Double


        ' Chooses the group and question names with the same product-type-ID split as the slab
        ' pricing.
        If IsFiberglassSlab(ow) Then
            Dim Topside As String = ""
            Dim qg As QuestionGroup
            Dim bSide As Boolean = False
            Dim qmanu As String = ""
            Dim qStyle As String = ""
            Dim qHeight As String = ""
            Dim qTexture As String = ""

            'MASTER GRAIN SIDELITE PRICING 20100408 BEGINS
            If ow.ProductTypeID = 1 Or _
               ow.ProductTypeID = 27 Or _
               ow.ProductTypeID = 29 Or _
               ow.ProductTypeID = 34 Or _
               ow.ProductTypeID = 39 Then
                qg = ow.QuestionGroups(qgSIDELITEPANEL)
                bSide = True
                qmanu = "Fiberglass Sidelite Manufacturer"
                qStyle = qSIDELITEFIBERGLASSSLAB
                qTexture = qSIDELITEFIBERGLASSSLABTEXTURE
                qHeight = ""
                Topside = ""

            Else
                qg = ow.QuestionGroups(qgDOORPANEL)
                qmanu = "Fiberglass Slab Manufacturer"
                qStyle = qDOORPANELFIBERGLASSSLAB
                qTexture = qDOORPANELFIBERGLASSSLABTEXTURE

            End If

            'MASTER GRAIN SIDELITE PRICING 20100408 ENDS

        End If

        Return Available

    End Function

    ''' <summary>
    ''' Always calls the new logic with ForceDownSizeForCustom set to False, whatever the caller
    ''' passes.
    ''' </summary>
    Private Function GetDoorSize(ByVal oWindow As Window, Optional ByVal ForceDownSizeForCustom As Boolean = False) As String

        'DTS-1180
        Return GetDoorSize_NewLogic(oWindow, False)

    End Function
    'DTS-1180
    Private Function GetDoorSize_NewLogic(ByVal oWindow As Window, Optional ByVal ForceDownSizeForCustom As Boolean = False) As String
        ' Returns "" when either the height or the width string is empty, or when any step throws.
        Dim Result As String = ""
        Try
            Dim sCallHeight As String = GetDoorSize_NewLogic_GetStrCallHeight(oWindow)
            Dim sCallWidth As String = GetDoorSize_NewLogic_GetStrCallWidth(oWindow)
            If sCallHeight <> "" AndAlso sCallWidth <> "" Then
                ' When forced, an odd width other than 35 or 29 is lowered by one, so "33" becomes
                ' "32" while "35" and "29" are kept.
                If ForceDownSizeForCustom AndAlso Val(sCallWidth) Mod 2 = 1 AndAlso Val(sCallWidth) <> 35 Then
                    If Val(sCallWidth) <> 29 Then
                        sCallWidth = (Val(sCallWidth) - 1).ToString
                    End If
                End If
                ' Series 20 formats the size as width, " X ", height, for example "36 X 80"; other
                ' series build it with GetDoorSize_NewLogic_GetDoorSizeString.
                If oWindow.SeriesID <> 20 Then
                    Result = GetDoorSize_NewLogic_GetDoorSizeString(sCallHeight, sCallWidth)
                Else
                    Result = sCallWidth & " X " & sCallHeight
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return Result
    End Function
#Region "GetDoorSize Helper Functions"

    ''' <summary>
    ''' Call height comes from the display name with its last character dropped, so a display such
    ''' as 80" gives 80; bifold doors keep the whole display name.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetStrCallHeight(ByVal oWindow As Window) As String
        Dim Result As String = ""
        Try
            Dim dCallHeight As Dimension = oWindow.Dimensions("Call Height")
            If dCallHeight.CurrentAnswer IsNot Nothing Then
                If oWindow.ProductType = ProductTypes.BIFOLDDOOR Then
                    Result = dCallHeight.CurrentAnswer.DisplayName
                Else
                    Result = dCallHeight.CurrentAnswer.DisplayName.Remove(dCallHeight.CurrentAnswer.DisplayName.Length - 1)
                End If

                ' For custom frame heights, the text before the first double quote is taken, so a
                ' backend name such as 81" Custom Frame Height gives "81"; a name without a quote
                ' makes Mid throw, and the outer Catch returns "".
                If dCallHeight.CurrentAnswer.BackendName.Contains("Custom Frame Height") Then
                    Result = Mid(dCallHeight.CurrentAnswer.BackendName, 1, InStr(dCallHeight.CurrentAnswer.BackendName, """") - 1)
                End If

                ' A "75 7/8" height, or an answer with float value -96, is reported as "76".
                If (Result.Contains("75 7/8") Or dCallHeight.CurrentAnswer.FloatValue = -96) Then Result = "76"
                ' For series 20 custom heights, the frame height is rounded to a whole number with
                ' CInt; if that fails, the earlier text is kept.
                If Result.ToUpper.Contains("CUSTOM") And oWindow.SeriesID = 20 Then


                    Try
                        Result = CInt(oWindow.Dimensions("Frame Height").Value).ToString
                    Catch ex As Exception

                    End Try

                End If
            End If

        Catch ex As Exception
            Return ""
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Call width uses the display name for standard answers; custom answers use the rounded frame
    ''' width on series 20 and a fitted answer on other series.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetStrCallWidth(ByVal oWindow As Window) As String
        Dim Result As String = ""
        Try
            Dim dCallWidth As Dimension = oWindow.Dimensions("Call Width")
            If dCallWidth IsNot Nothing Then
                If dCallWidth.CurrentAnswer IsNot Nothing Then
                    If Not dCallWidth.CurrentAnswer.BackendName.Contains("Custom") Then
                        Result = dCallWidth.CurrentAnswer.DisplayName
                    Else
                        If oWindow.SeriesID = 20 And dCallWidth.CurrentAnswer.BackendName.Contains("Custom") Then

                            Try
                                Result = CInt(oWindow.Dimensions("Frame Width").Value).ToString
                            Catch ex As Exception

                            End Try

                        Else
                            Result = Me.GetDoorSize_NewLogic_GetStrCallWidthForCustom(oWindow, dCallWidth)
                        End If
                    End If
                    ' Except for bifold doors, only the first two characters are kept, so "36\""
                    ' becomes "36"; a one-character result loses that character and becomes "",
                    ' while "Custom" passes through unchanged.
                    If oWindow.ProductType <> ProductTypes.BIFOLDDOOR Then
                        If Result <> "Custom" Then
                            If Result.Length >= 2 Then
                                Result = Result.Remove(2)
                            Else
                                Result = Result.Remove(Result.Length - 1)
                            End If
                        End If
                    End If
                End If
            End If
            'DTS-1257
        Catch ex As Exception
            ' Any failure, such as a missing "Call Width" dimension, yields "" and so an empty
            ' door size.
            Result = ""
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Scans the visible width answers for a standard width that fits the working width; the last
    ''' answer that qualifies wins. Returns its display name, "Custom" when none fits, or "" on an
    ''' error.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetStrCallWidthForCustom(ByVal oWindow As Window, ByVal oDWidth As Dimension) As String
        Dim Result As String = ""
        Try

            Dim Thickness As Single = GetDoorSize_NewLogic_GetFrameThickness(oWindow)
            Dim ThermoPaneConFrame As String = ""
            Dim dTempDimForWidth As Single = GetDoorSize_NewLogic_GetTempDimForWidth(oWindow, Thickness)
            For Each oAns As Answer In oDWidth.Answers.GetVisibleAnswers
                ' Backend names with a quote and " (" starting at their third character, such as a
                ' two-digit width followed by a note in parentheses, are skipped.
                If oAns.BackendName.Length > 4 AndAlso oAns.BackendName.Substring(2, 3) = """ (" Then
                    'do nothing
                ElseIf oWindow.ProductType = ProductTypes.SIDELITE And dTempDimForWidth <= 18.75 Then
                    ' A sidelite with a working width of at most 18.75 is pinned to the fixed
                    ' answer key, whatever the other answers are.
                    ThermoPaneConFrame = "14""15.25"
                ElseIf oAns.Visible AndAlso oAns.FloatValue > 0 AndAlso oAns.FloatValue <= dTempDimForWidth Then

                    ' The first answer that fits is taken as is; each later one replaces it only
                    ' if it is no wider than the computed door size.
                    If ThermoPaneConFrame.Length = 0 Then
                        ThermoPaneConFrame = oAns.BackendName
                    Else
                        Dim DoorSize As Single
                        Dim ProdMullQty As Integer = 1

                        Select Case oWindow.BaseProductType
                            Case ProductTypes.TWOPANELINTERIORSWING, _
                                 ProductTypes.TWOPANELOUTSWING
                                ProdMullQty = 2
                            Case ProductTypes.THREEPANELOUTSWING
                                ProdMullQty = 3
                            Case ProductTypes.FOURPANELOUTSWING
                                ProdMullQty = 4
                        End Select

                        'New Logic dts-344
                        DoorSize = 0.0F
                        ' DoorSize is the rounded working width times the panel count, plus both
                        ' frame thicknesses and 0.125; for example, 35.6 wide, one panel and 1.25
                        ' thick gives 36 + 2.5 + 0.125 = 38.625. A working width of 0 uses the
                        ' frame width instead.
                        If dTempDimForWidth = 0.0F Then
                            DoorSize = oWindow.Dimensions("Frame Width").Value
                        Else
                            DoorSize = CInt(dTempDimForWidth) * ProdMullQty + Thickness * 2 + 0.125
                        End If
                        'Door Size Logic DTS 2013
                        If oDWidth.Answers(oAns.BackendName).FloatValue <= DoorSize Then
                            ThermoPaneConFrame = oAns.BackendName
                        End If

                    End If
                End If

            Next
            If ThermoPaneConFrame.Length > 0 Then
                Result = oDWidth.Answers(ThermoPaneConFrame).DisplayName
            Else
                Result = "Custom"
            End If
        Catch ex As Exception
            Result = ""
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Jamb thickness is doubled for the two double-jamb mulling methods, so 1.5 becomes 3. A zero
    ''' result defaults to 1.25 after that step, so a missing thickness is never doubled; an
    ''' exception gives 0.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetFrameThickness(ByVal oWindow As Window) As Single
        Dim Result As Single = 0
        Try
            Result = GetAnswerFloatValue(oWindow, qgFRAME, qFRAME__JAMB_THICKNESS)
            Dim MullContMethod As String = GetAnswerBackendName(oWindow, "Unit Type", qUNITTYPE__MULLING_CONSTRUCTION_METHOD)
            If MullContMethod = "BOX TO BOX - MODULAR" OrElse MullContMethod = "DOUBLE-JAMB CONTINUOUS" Then
                Result = Result * 2
            End If
            If Result = 0 Then Result = 1.25F
        Catch ex As Exception
            Result = 0
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' With a panel width set, the working width is the frame width, except on single-panel
    ''' outswings, which use the panel width. Otherwise it is the frame width less one frame
    ''' thickness, so 38 minus 1.25 gives 36.75. Both dimensions zero, or an error, give 0.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetTempDimForWidth(ByVal oWindow As Window, ByVal frameThickness As Single) As Single
        Dim Result As Single = 0
        Try

            If oWindow.Dimensions("Panel Width").Value <> 0 Then
                If oWindow.BaseProductType <> ProductTypes.SINGLEPANELOUTSWING Then
                    Result = oWindow.Dimensions("Frame Width").Value
                Else
                    Result = oWindow.Dimensions("Panel Width").Value
                End If
            ElseIf oWindow.Dimensions("Frame Width").Value <> 0 Then
                Result = oWindow.Dimensions("Frame Width").Value
                Result = Result - frameThickness
            End If
        Catch ex As Exception
            Result = 0
        End Try
        Return Result
    End Function

#End Region



#End Region 'Methods
End Class
