' Evaluates named Boolean conditions for bill-of-materials rules by branching on the text of
' FunctionName inside CustomCondition. Exact names are matched first, in a Select that runs only
' when the parameters carry a source window. Prefix and substring patterns follow; they carry
' their arguments inside the name itself, such as an instruction number, an operator and a value.
' These are parsed out and compared with the current assembly's instructions, the current part,
' client settings or window measurements. Letter-pattern names, positional names and a final set
' of parent-based checks come after that, and any name still unanswered goes to the base class.
' Several branches read m_oCurrentAssembly or m_oCurrentPart, so those members must be set before
' the call.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
Imports System.Math
Imports ZALDETIA.DataLayer
Imports WeltaRia.UIDB
Imports ZALDETIA.Utilities.String

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials


#Region "Business Partner Specific Code"

#End Region

#Region "Non-CodeSmith Managed Code"

#Region "Custom Conditions"

    ''' <summary>
    ''' This returns true\false based upon various conditions. It is called from the custom_condition() calls in tables similar to CW_RULE_DEFAULTS in Stock.mdb
    ''' Custom_Condition fields are not modified by the user, so as to avoid breaking Paradigm +.
    ''' </summary>
    ''' <param name="FunctionName">A string that contains the name of the .Net function to be run and used to evaluate the custom_condition.</param>
    ''' <param name="Params">Generic object that will return one window and one Assembly. Where an Assembly is not available Nothing is returned for that object.</param>
    ''' <remarks>Add the code described in the named function to this method.</remarks>
    Protected Overrides Function CustomCondition _
        (ByVal FunctionName As String, ByVal Params As NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam) _
        As Boolean

        ' The exact-name checks below run only when a source window is supplied. Names are
        ' compared case-sensitively, and a name that matches no Case drops out of the Select into
        ' the pattern checks further down.
        If Params.SourceWindow IsNot Nothing Then
            Select Case FunctionName

                Case "IsClientFrench"
                    Return IsClientFrench(Params.SourceWindow)

                Case "IsSillExtended"
                    Return IsSillExtended(Params.SourceWindow)

                ' Both hinge cases share one helper and pass the side as upper-case text.
                Case "IsHingedOnLeftSL"
                    Return IsHingedOnSL(Params.SourceWindow, "LEFT")

                Case "IsHingedOnRightSL"
                    Return IsHingedOnSL(Params.SourceWindow, "RIGHT")

                Case "IsSillWithHorn"
                    Return IsSillWithHorn(Params.SourceWindow)

                Case "IsMultiWide"
                    ' A windowset more than one unit wide counts as multi-wide, so a NumberWide of
                    ' 1 or 0 gives False.
                    If Params.SourceWindow.ParentWindowset.NumberWide > 1 Then
                        Return True
                    Else
                        Return False
                    End If

                Case "IsThisWindowTheMainUnit"
                    Return IsThisWindowTheMainUnit(Params.SourceWindow)

                Case "HasOutswingMainWindow"
                    Return HasOutswingMainWindow(Params.SourceWindow)

                Case "IsWindowFacingVisible" 'checks if the side of the building that the specific unit in question is on, is visible to the customer
                    Return IsWindowFacingVisible(Params.SourceWindow)

                Case "IsPartInTrackPoint" 'checks if TrackPoint Part for this window- Used for EPT BOM
                    ' Tests the part currently being processed rather than the window. When no
                    ' current part is set, the answer stays False.
                    Dim IsPartTrackpoint As Boolean = False
                    If Params.SourceWindow IsNot Nothing Then
                        If m_oCurrentPart IsNot Nothing Then
                            Dim PartID As String = ""
                            PartID = m_oCurrentPart.ID
                            IsPartTrackpoint = CheckIfTrackpointPartExists(PartID, False, True, False)
                        End If
                    End If
                    Return IsPartTrackpoint

                Case "IsSlabInTrackPoint" 'checks if TrackPoint Slab for this window- Used for EPT BOM
                    Dim IsSlabTrackpoint As Boolean = False
                    ' Only the existence check is inside the Try; the slab ID is looked up before
                    ' it. An exception from the check leaves the result False.
                    Dim slabId As String = GetSlabID(Params.SourceWindow)
                    Try
                        IsSlabTrackpoint = CheckIfTrackpointPartExists(slabId, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return IsSlabTrackpoint

                Case "IsDecLiteInTrackPoint" 'checks if TrackPoint DecLite for this window- Used for EPT BOM
                    Dim IsDecLiteTrackpoint As Boolean = False
                    ' Same pattern as the slab case, using the window's decorative lite ID.
                    Dim decLiteId As String = GetDecLiteId(Params.SourceWindow)
                    Try
                        IsDecLiteTrackpoint = CheckIfTrackpointPartExists(decLiteId, False, True, False)
                    Catch ex As Exception

                    End Try
                    Return IsDecLiteTrackpoint

                Case "IsThermoInTrackPoint" 'checks if TrackPoint Thermo for this window- Used for EPT BOM
                    Dim IsThermoTrackpoint As Boolean = False
                    ' Same pattern again, using the thermo ID; the lookup itself runs outside the
                    ' Try.
                    Dim thermoID As String = GetThermoId(Params.SourceWindow)
                    Try
                        IsThermoTrackpoint = CheckIfTrackpointPartExists(thermoID, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return IsThermoTrackpoint

                Case "IsSFrameInTrackpoint" 'checks if TrackPoint SFrame for this window- Used for EPT BOM
                    Dim IsSfTrackpoint As Boolean = False
                    ' Here the value checked is the S-frame code returned for the window, not an
                    ' ID.
                    Dim sfName As String = GetSframeCode(Params.SourceWindow)
                    Try
                        IsSfTrackpoint = CheckIfTrackpointPartExists(sfName, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return IsSfTrackpoint

                Case "IsNobleInTrackpoint" 'checks if TrackPoint Noble for this window- Used for EPT BOM
                    Dim IsNobleTrackPoint As Boolean = False
                    ' Same pattern, using the noble ID.
                    Dim nobleId As String = GetNobleId(Params.SourceWindow)
                    Try
                        IsNobleTrackPoint = CheckIfTrackpointPartExists(nobleId, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return IsNobleTrackPoint

                Case "HasPaintedParts" 'checks if this window has any painted parts. (frame/slab/gridbar) Validate for Paint.
                    Try
                        ' If this throws, False is returned.
                        Return HasPaintedParts(Params.SourceWindow, m_oCurrentAssembly)
                    Catch ex As Exception
                        Return False
                    End Try

                Case "IsGlassMouldingInTrackpoint" 'checks if the Glass Moulding derived from a Trackpoint code
                    Dim IsMouldingTrackPoint As Boolean = False
                    ' Same pattern, using the glass moulding ID.
                    Dim mouldingId As String = GetMouldingID(Params.SourceWindow)
                    Try
                        IsMouldingTrackPoint = CheckIfTrackpointPartExists(mouldingId, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return IsMouldingTrackPoint

                Case "IsSlabPainted" 'checks if the slab is painted - On APpliedTreatment file
                    ' Unlike HasPaintedParts, the three paint checks have no Try, so an exception
                    ' from the PAINT_ helpers reaches the caller.
                    Return PAINT_IsSlabPainted(Params.SourceWindow)

                Case "IsFramePainted" 'checks if the frame is painted on the APpliedTreatment file
                    Return PAINT_IsFramePainted(Params.SourceWindow)

                Case "IsGlassMouldingPainted" 'checks if the glass moulding is painted
                    Return PAINT_IsGlassMouldingPainted(Params.SourceWindow)

                Case "IsThisASliderDoor"
                    Try
                        ' Prefers the parent common unit when the window has one and otherwise
                        ' tests the window itself. Any exception becomes False.
                        If Params.SourceWindow.ParentCommon IsNot Nothing Then
                            Return CSSharedFunctions.IsThisASliderDoor(Params.SourceWindow.ParentCommon)
                        Else
                            Return CSSharedFunctions.IsThisASliderDoor(Params.SourceWindow)
                        End If
                    Catch ex As Exception
                        Return False
                    End Try

                Case "IsThisASliderDoorSidelite"
                    Try
                        ' Same parent-first choice as the slider door test, for the sidelite
                        ' variant.
                        If Params.SourceWindow.ParentCommon IsNot Nothing Then
                            Return CSSharedFunctions.IsThisASliderDoorSidelite(Params.SourceWindow.ParentCommon)
                        Else
                            Return CSSharedFunctions.IsThisASliderDoorSidelite(Params.SourceWindow)
                        End If
                    Catch ex As Exception
                        Return False
                    End Try

                Case "IsGroundLevelDirectSetSeparateSidelite"
                    Try

                        ' Any exception from this helper and from the two below becomes False.
                        Return IsGroundLevelDirectSetSeparateSidelite(Params.SourceWindow)
                    Catch ex As Exception
                        Return False
                    End Try

                Case "GetCanGoOnRobot"
                    Try
                        Return GetCanGoOnRobot(Params.SourceWindow)
                    Catch ex As Exception
                        Return False
                    End Try

                Case "GetCanGoOnUPAL"
                    Try
                        Return GetCanGoOnUPAL(Params.SourceWindow)
                    Catch ex As Exception
                        Return False
                    End Try

                Case "IsThisAHingeDoor"
                    Try
                        ' Unlike the slider tests, a window without a parent common unit is never
                        ' treated as a hinge door.
                        If Params.SourceWindow.ParentCommon IsNot Nothing Then
                            Return CSSharedFunctions.IsThisAHingeDoor(Params.SourceWindow.ParentCommon)
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        Return False
                    End Try

                Case "IsGlassMouldingIncluded"
                    Return IsGlassMouldingIncluded(Params.SourceWindow)


            End Select
        End If


        ' IsSlabCallWidth may appear anywhere in the name, and the text left after removing it is
        ' the configuration name; for example, IsSlabCallWidthABC passes ABC. For Inserts, or when
        ' there is no window, nothing is returned here and the name continues to the later checks.
        If FunctionName.Contains("IsSlabCallWidth") Then
            If Params.SourceWindow IsNot Nothing Then
                If (Params.SourceWindow.ProductType <> ProductTypes.Inserts) Then
                    Dim configurationName As String = Replace(FunctionName, "IsSlabCallWidth", "")
                    Return IsSlabCallWidth(Params.SourceWindow, configurationName)

                End If
            End If
        ElseIf FunctionName.ToUpper = "ISDEV" Then 'checks to see whether the database is development or test and not production
            ' Casts the shared app config to its concrete type and looks for the marker text in
            ' the upper-cased connection string. A failed cast or a missing value is swallowed.
            ' When there is no match, the name continues to the later checks and then to the base
            ' class.
            Try
                If ParadigmPlusAppConfig IsNot Nothing Then
                    If CType(ParadigmPlusAppConfig, Global.WeltaRia.ParadigmPlusAppConfig).CenterpointConnectionString.ToUpper.Contains("WTSTEST") Then
                        Return True
                    End If
                End If
            Catch ex As Exception

            End Try

        ElseIf FunctionName.Contains("IsExtJamb") Then 'checks if the current window has an exterior jamb of the specified width
            ' Without a window the branch returns nothing and the name falls through. P stands for
            ' the decimal point, and the first of G, E or S that is present picks the comparison;
            ' for example, IsExtJambG1P5 becomes G1.5 and is True when the width exceeds 1.5.
            If Params.SourceWindow IsNot Nothing Then
                Dim isJamb As Boolean = False
                Dim specifiedSpec As String = FunctionName.Replace("IsExtJamb", "").Replace("P", ".")
                If specifiedSpec.Contains("G") Then 'Greater than
                    Dim extJambWidth As Single = GetExtJambWidth(Params.SourceWindow)
                    ' Both sides are compared as numbers.
                    If extJambWidth > CSng(Val(specifiedSpec.Replace("G", ""))) Then
                        isJamb = True
                    End If
                ElseIf specifiedSpec.Contains("E") Then 'Equal to
                    Dim extJambWidth As Single = GetExtJambWidth(Params.SourceWindow)
                    ' Equal is a text comparison against the width's ToString, so the spec must be
                    ' written the way the width prints: E1P5 matches 1.5, but E1P50 does not.
                    If extJambWidth.ToString() = specifiedSpec.Replace("E", "") Then
                        isJamb = True
                    End If
                ElseIf specifiedSpec.Contains("S") Then 'Smaller than
                    Dim extJambWidth As Single = GetExtJambWidth(Params.SourceWindow)
                    ' Smaller-than parses the number with Val, as the G case does; a spec with
                    ' none of G, E or S returns False.
                    If extJambWidth < CSng(Val(specifiedSpec.Replace("S", ""))) Then
                        isJamb = True
                    End If
                End If
                Return isJamb
            End If
        ElseIf FunctionName.ToUpper() = "DoesPanelFitInRobot".ToUpper Then
            Dim strBottomOfLiteHorizon As String = ""
            Dim strSHmACm As String = ""
            Dim DoesPanelFitInRobot As Boolean = False
            ' boIsAPanelOnly starts True and becomes False only when the unit-type answer lacks
            ' COMPLETE, so a lookup that throws keeps it True.
            Dim boIsAPanelOnly As Boolean = True
            Try
                ' This attribute is applicable to only Wrapping, and unit is already welded
                If (Not CSSharedFunctions.GetAnswerBackendName(Params.SourceWindow, qgUNITTYPE, qgUNITTYPE).ToUpper.Contains("Complete".ToUpper)) Then
                    boIsAPanelOnly = False
                End If
            Catch ex As Exception
            End Try
            If boIsAPanelOnly = True Then
                ' For assemblies whose name contains WRAPPING, the decision is handed entirely to
                ' GetCanGoOnRobot.
                If m_oCurrentAssembly.Name.ToUpper.Contains("WRAPPING") Then
                    DoesPanelFitInRobot = GetCanGoOnRobot(Params.SourceWindow)
                Else
                    Try
                        ' Instruction values are read as text and may use a comma as the decimal
                        ' separator. The commas are replaced before Val, which only understands a
                        ' period. If either read throws or comes back empty, the result stays
                        ' False.
                        strBottomOfLiteHorizon = GetCurrentAssemblyInstruction("634")
                        strSHmACm = GetCurrentAssemblyInstruction("635")
                    Catch ex As Exception
                    End Try


                    If (strBottomOfLiteHorizon <> "" And strSHmACm <> "") Then
                        ' Fits when instruction 635 lies between 71.625 and 73.625 inclusive and
                        ' instruction 634 is at most 43.8125. For example, 72,5 and 40 become 72.5
                        ' and 40, so the result is True.
                        If ((Val(strSHmACm.Replace(",", ".")) >= 71.625) And (Val(strSHmACm.Replace(",", ".")) <= 73.625)) AndAlso (Val(strBottomOfLiteHorizon.Replace(",", ".")) <= 43.8125) Then
                            DoesPanelFitInRobot = True
                        End If
                        ' For series 4, 5, 21 and 22 the 634 limit tightens to 38.375, so 634 = 40
                        ' resets the result above to False. This series rule exists only in this
                        ' branch.
                        Select Case Params.SourceWindow.SeriesID
                            Case 4, 5, 21, 22
                                If (Val(strBottomOfLiteHorizon.Replace(",", ".")) > 38.375) Then
                                    DoesPanelFitInRobot = False
                                End If
                        End Select
                    End If
                End If
            ElseIf (CSSharedFunctions.GetAnswerBackendName(Params.SourceWindow, qgUNITTYPE, qgUNITTYPE).ToUpper.Contains("Panel Only".ToUpper) = True) Then
                ' Reached when the answer lacks COMPLETE but contains PANEL ONLY. The same size
                ' limits apply without the series rule, and any other unit type gives False.
                Try
                    strBottomOfLiteHorizon = GetCurrentAssemblyInstruction("634")
                    strSHmACm = GetCurrentAssemblyInstruction("635")
                Catch ex As Exception
                End Try


                If (strBottomOfLiteHorizon <> "" And strSHmACm <> "") Then
                    If ((Val(strSHmACm.Replace(",", ".")) >= 71.625) And (Val(strSHmACm.Replace(",", ".")) <= 73.625)) AndAlso (Val(strBottomOfLiteHorizon.Replace(",", ".")) <= 43.8125) Then
                        DoesPanelFitInRobot = True
                    End If
                End If
            Else
                DoesPanelFitInRobot = False
            End If
            Return DoesPanelFitInRobot
        ElseIf FunctionName.ToUpper.StartsWith("IsPartInTrackPoint(".ToUpper) Then 'check if a part is in derived from trackpoint. The part is specified from the current assembly instruction.
            Dim IsPartTrackpoint As Boolean = False
            If Params.SourceWindow IsNot Nothing Then
                Try
                    Dim assemblyInstructionKey As String = ""
                    ' The text between the parentheses is an assembly instruction number. For
                    ' example, IsPartInTrackPoint(754) reads instruction 754 of the current
                    ' assembly and checks that value.
                    assemblyInstructionKey = FunctionName.Replace("IsPartInTrackPoint(", "").Replace(")", "")
                    Dim isFrameSlab As Boolean = False
                    If assemblyInstructionKey = "777" Or assemblyInstructionKey = "754" Then 'special case to handle the door decorative bars. AI#777 for slider, 754 for others.
                        isFrameSlab = True
                    End If
                    Dim assemblyInstructionValue As String = ""
                    assemblyInstructionValue = GetCurrentAssemblyInstruction(assemblyInstructionKey)
                    ' Any exception from the instruction read or from the check leaves the result
                    ' False. A missing window also returns False without reading anything.
                    IsPartTrackpoint = CheckIfTrackpointPartExists(assemblyInstructionValue, False, True, isFrameSlab)
                Catch ex As Exception

                End Try
            End If
            Return IsPartTrackpoint

        ElseIf FunctionName.ToUpper.StartsWith("StockPartSartsWith".ToUpper) Or FunctionName.ToUpper.StartsWith("StockPartEndsWith".ToUpper) Then
            ' IsPartStartsWith(<Assembly SequenceNo>| string to found in start of the value)
            Dim isStart As Boolean = False
            Dim isEnd As Boolean = False
            Dim assemblyInstructionValue As String = ""
            ' The StockPartSartsWith prefix must be written as spelled here. The remainder is
            ' upper-cased, so StockPartEndsWith5|abc leaves 5|ABC.
            If FunctionName.ToUpper.StartsWith("StockPartSartsWith".ToUpper) Then
                isStart = True
                assemblyInstructionValue = (FunctionName.ToUpper.Replace("StockPartSartsWith".ToUpper, ""))

            End If
            If FunctionName.ToUpper.StartsWith("StockPartEndsWith".ToUpper) Then
                isEnd = True
                assemblyInstructionValue = (FunctionName.ToUpper.Replace("StockPartEndsWith".ToUpper, ""))
            End If
            If assemblyInstructionValue.Contains("|") Then
                Dim AINO As Integer
                Dim AISearchValue As String
                Dim partvalue As String
                AINO = 0
                AISearchValue = ""
                ' Splits at the first pipe: 5|ABC gives instruction number 5 and search text ABC.
                ' A non-numeric number gives 0 through Val, and that returns False below, as does
                ' empty search text or a remainder with no pipe.
                AINO = Val(assemblyInstructionValue.Substring(0, assemblyInstructionValue.IndexOf("|")))
                AISearchValue = assemblyInstructionValue.Substring(assemblyInstructionValue.IndexOf("|") + 1)
                If (Not AISearchValue = "") And (AINO > 0) Then
                    partvalue = ""
                    Try
                        ' The part value is looked up by the ID of the current assembly. A
                        ' negative ID or any exception leaves partvalue empty, so the start or end
                        ' test fails.
                        Dim intAssemblID As Integer = GetAssemblyIDByName(m_oCurrentAssembly.Name)
                        If intAssemblID >= 0 Then
                            partvalue = GetPartIDValue(Params.SourceWindow, intAssemblID, AINO)
                        End If
                    Catch ex As Exception
                    End Try
                    If isEnd Then
                        ' Both sides are upper-cased, so the suffix test ignores case.
                        If partvalue.ToUpper.EndsWith(AISearchValue.ToUpper) Then
                            Return True
                        Else
                            Return False
                        End If

                    ElseIf isStart Then
                        If partvalue.ToUpper.StartsWith(AISearchValue.ToUpper) Then
                            Return True
                        Else
                            Return False
                        End If

                    End If

                Else
                    Return False
                End If
            Else
                Return False
            End If

        ElseIf FunctionName.ToUpper.StartsWith("IsCallWidth".ToUpper) Then
            ' The upper-cased remainder after the prefix goes to IsCallWidth unparsed. Without a
            ' window, the name falls through to the later checks.
            Dim valueToEvaluate As String = FunctionName.ToUpper.Replace("IsCallWidth".ToUpper, "")
            If Params.SourceWindow IsNot Nothing Then
                Return IsCallWidth(Params.SourceWindow, valueToEvaluate)
            End If

        ElseIf FunctionName.ToUpper.StartsWith("IsCallHeight".ToUpper) Then
            ' Same handling as IsCallWidth, for the height.
            Dim valueToEvaluate As String = FunctionName.ToUpper.Replace("IsCallHeight".ToUpper, "")
            If Params.SourceWindow IsNot Nothing Then
                Return IsCallHeight(Params.SourceWindow, valueToEvaluate)
            End If

        ElseIf FunctionName.ToUpper.StartsWith("IsMainUnitSeriesID(".ToUpper) Then
            If Params.SourceWindow IsNot Nothing Then
                ' Only the parentheses are stripped, and the text inside is passed on as a string.
                Return IsMainUnitSeriesID(Params.SourceWindow, FunctionName.Replace("IsMainUnitSeriesID(", "").Replace(")", ""))
            End If


        ElseIf FunctionName.StartsWith("DoesAssemblyNameContain") Then
            Dim AssemblyName As String = m_oCurrentAssembly.Name
            ' Spaces are removed and case is ignored on both sides; for example,
            ' DoesAssemblyNameContainFrame Assy matches an assembly named frame assy 2. The prefix
            ' itself must match case exactly.
            Dim contains As String = FunctionName.Replace("DoesAssemblyNameContain", "").ToUpper.Replace(" ", "")
            If AssemblyName.Replace(" ", "").ToUpper.Contains(contains) Then
                Return True
            Else
                Return False
            End If

        ElseIf FunctionName.ToUpper.StartsWith("ISINSTVALUE") Then 'compares the instruction value of the current assembly with the values provided on the function
            'Supported comparisons: >, >=, =, <, <=, <>
            Dim evaluationResult As Boolean = False
            Try
                ' The remainder holds a number, an operator and a value. For example,
                ' IsInstValue12>=40 leaves 12>=40, so instruction 12 is read and compared as a
                ' number with 40. The two-character operators are tested before =, > and <, so
                ' 12>=40 is not split at its =.
                Dim tmpCondExpression = FunctionName.ToUpper.Replace("ISINSTVALUE", "")
                Dim assemblyInstNo As String = ""
                Dim instValue = ""

                'Compare the equality/inequality (">=" ,"<=") Expressions
                If tmpCondExpression.Contains(">=") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf(">="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    ' CDbl throws on an empty or non-numeric instruction value or limit, and the
                    ' Catch leaves the result False.
                    If CDbl(instValue) >= CDbl(tmpCondExpression.Replace(assemblyInstNo & ">=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                ElseIf tmpCondExpression.Contains("<=") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If CDbl(instValue) <= CDbl(tmpCondExpression.Replace(assemblyInstNo & "<=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If

                    'Compare Equality ("=")Expression
                ElseIf tmpCondExpression.Contains("=") Then
                    ' An expression such as 12<>5 contains no =, so it passes this test and
                    ' reaches the <> branch below.
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If CDbl(instValue) = CDbl(tmpCondExpression.Replace(assemblyInstNo & "=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If

                    'Compare inequality(<> ) Expression
                ElseIf tmpCondExpression.Contains("<>") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<>"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If CDbl(instValue) <> CDbl(tmpCondExpression.Replace(assemblyInstNo & "<>", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If


                    'Compare ('>')and ("<") Expressions
                ElseIf tmpCondExpression.Contains(">") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf(">"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If CDbl(instValue) > CDbl(tmpCondExpression.Replace(assemblyInstNo & ">", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                ElseIf tmpCondExpression.Contains("<") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If CDbl(instValue) < CDbl(tmpCondExpression.Replace(assemblyInstNo & "<", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                End If

            Catch ex As Exception
            End Try
            ' Exit Try only jumps to this line; a comparison that fails also arrives here with
            ' False.
            Return evaluationResult
        ElseIf FunctionName.ToUpper.StartsWith("ISINSTLENGTH") Then 'compares the instruction value length of the current assembly with the value provided on the function
            'Supported comparisons: >, >=, =, <, <=, <>
            Dim evaluationResult As Boolean = False
            Try
                ' Parses like ISINSTVALUE but compares the character count of the instruction
                ' value; for example, IsInstLength12<=3 is True when the value is AB. Val turns a
                ' bad limit into 0 instead of throwing, and an empty value has length 0.
                Dim tmpCondExpression = FunctionName.ToUpper.Replace("ISINSTLENGTH", "")
                Dim assemblyInstNo As String = ""
                Dim instValue = ""

                'Compare the equality/inequality (">=" ,"<=") Expressions
                If tmpCondExpression.Contains(">=") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf(">="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) >= Val(tmpCondExpression.Replace(assemblyInstNo & ">=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                ElseIf tmpCondExpression.Contains("<=") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) <= Val(tmpCondExpression.Replace(assemblyInstNo & "<=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If

                    'Compare Equality ("=")Expression
                ElseIf tmpCondExpression.Contains("=") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("="))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) = Val(tmpCondExpression.Replace(assemblyInstNo & "=", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If

                    'Compare inequality(<> ) Expression
                ElseIf tmpCondExpression.Contains("<>") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<>"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) <> Val(tmpCondExpression.Replace(assemblyInstNo & "<>", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If


                    'Compare ('>')and ("<") Expressions
                ElseIf tmpCondExpression.Contains(">") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf(">"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) > Val(tmpCondExpression.Replace(assemblyInstNo & ">", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                ElseIf tmpCondExpression.Contains("<") Then
                    assemblyInstNo = tmpCondExpression.Substring(0, tmpCondExpression.IndexOf("<"))
                    instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                    If Len(instValue) < Val(tmpCondExpression.Replace(assemblyInstNo & "<", "")) Then
                        evaluationResult = True
                        Exit Try ' Exit as the right evaluationResult was found
                    End If
                End If

            Catch ex As Exception
            End Try
            Return evaluationResult
        ElseIf FunctionName.ToUpper.StartsWith("ISINSTEND") Then 'Checks if the instruction ends with a certain word
            Dim evaluationResult As Boolean = False
            Dim tmpCondExpression = FunctionName.ToUpper.Replace("ISINSTEND", "")
            Dim assemblyInstNo As String = ""
            Dim instValue As String = ""
            Dim stringToCheck As String = ""
            ' The pipe must follow at least one character: ISINSTEND12|ABC gives instruction 12
            ' and suffix ABC, while a leading pipe or no pipe returns False.
            If tmpCondExpression.IndexOf("|") > 0 Then
                assemblyInstNo = Microsoft.VisualBasic.Left(tmpCondExpression, tmpCondExpression.IndexOf("|")).Replace("|", "")
                ' Right takes everything from the pipe onward, which is 6 minus 2, or 4 characters
                ' (|ABC). The Replace then drops that pipe and any later ones.
                stringToCheck = Microsoft.VisualBasic.Right(tmpCondExpression, Len(tmpCondExpression) - tmpCondExpression.IndexOf("|")).Replace("|", "")
                instValue = GetCurrentAssemblyInstruction(assemblyInstNo)
                ' The suffix is already upper-case from the name, so the match ignores case.
                If instValue.ToUpper.EndsWith(stringToCheck.ToUpper) Then
                    evaluationResult = True
                End If
            End If
            Return evaluationResult
        ElseIf FunctionName.ToUpper.StartsWith("ISINSTMID(") Then 'Checks if the instruction start/ends with a certain word following INSTMID(<1a>,<2a,3a>=|<>value)
            Dim evaluationResult As Boolean = False
            'Expected format= Isinstmid(12a,34a=SomeValue) or Isinstmid(12a,34a<>Somevalue)
            Dim tmpCondExpression = FunctionName.ToUpper.Replace("ISINSTMID(", "")
            Dim instNumberAndSrtPosLen As String = ""
            Dim stringToCheck As String
            Dim instValue As String
            Dim startPos As Integer = 0
            Dim Len As Integer = 0
            Dim loopCntr As Integer
            Dim arrayParams() As String
            ' The parameters run up to the first closing parenthesis and must number exactly
            ' three. IsInstMid(12,3,2)=AB gives instruction 12, start 3, length 2 and expected
            ' text AB. Any other count leaves the result False.
            loopCntr = tmpCondExpression.IndexOf(")")
            arrayParams = tmpCondExpression.Substring(0, loopCntr).Split(",")
            Dim paramIsValid As Boolean = True
            If (arrayParams.Length = 3) Then
                ' In this branch a local named Len holds the length, so later uses of Len here
                ' refer to that number and not to the string function.
                instNumberAndSrtPosLen = arrayParams(0).Replace(",", "")
                startPos = Val(arrayParams(1).Replace(",", ""))
                Len = Val(arrayParams(2).Replace(",", ""))
            Else
                paramIsValid = False
            End If

            If paramIsValid Then
                stringToCheck = ""

                instValue = ""
                instValue = GetCurrentAssemblyInstruction(instNumberAndSrtPosLen)

                If tmpCondExpression.Contains("=") Then
                    ' Everything after the closing parenthesis, minus the operator, is the
                    ' expected text. If that text is empty, the result stays False.
                    stringToCheck = tmpCondExpression.Substring(loopCntr + 1).Replace("=", "")
                    If stringToCheck <> "" Then
                        Try
                            ' The expected text is upper-cased with the whole name, and the
                            ' instruction value is upper-cased too, so the match ignores case.
                            ' Mid throws when the start is below 1, and the Catch
                            ' leaves the result False.
                            If Microsoft.VisualBasic.Mid(instValue.ToUpper, startPos, Len) = stringToCheck Then
                                evaluationResult = True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf tmpCondExpression.Contains("<>") Then
                    ' With <>, a mismatch gives True. For example, an instruction of XYABZ gives
                    ' Mid(3,2) = AB, so <>AB is False.
                    stringToCheck = tmpCondExpression.Substring(loopCntr + 1).Replace("<>", "")
                    If stringToCheck <> "" Then
                        Try
                            If Microsoft.VisualBasic.Mid(instValue.ToUpper, startPos, Len) <> stringToCheck Then
                                evaluationResult = True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If


            Return evaluationResult

        ElseIf FunctionName.ToUpper.Contains("IsClient".ToUpper) Then ' To validate current client
            Try
                ' Uses Contains rather than StartsWith. The text left after removing ISCLIENT is
                ' compared, ignoring case, with clientInfo.IntegrationID. With no clientInfo, or
                ' on an exception, the name falls through. IsClientFrench is answered by the
                ' Select above when a window is present, so it reaches here only when SourceWindow
                ' is Nothing.
                Dim strCurrentClient As String = FunctionName.ToUpper.Replace("IsClient".ToUpper, "")
                If clientInfo IsNot Nothing Then
                    Dim strSelectedClient As String = clientInfo.IntegrationID
                    If UCase(strSelectedClient) = UCase(strCurrentClient) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
        ElseIf FunctionName.ToUpper.StartsWith("IsGroupClient".ToUpper) Then ' To validate current client
            Try
                Dim strCurrentClientgroup As String = FunctionName.ToUpper.Replace("IsGroupClient".ToUpper, "")
                If clientInfo IsNot Nothing Then
                    ' The group is read from the window rather than from clientInfo, but
                    ' clientInfo must still be set for the comparison to run.
                    Dim strSelectedClientGroup As String = CSSharedFunctions.GetClientGroup(Params.SourceWindow)
                    If UCase(strCurrentClientgroup) = UCase(strSelectedClientGroup) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
        ElseIf FunctionName.ToUpper.StartsWith("ISCALLFRAMEWIDTH(") Then 'Validates the width of the unit
            Dim valIsCallFrameWidth As Boolean = False
            If Params.SourceWindow IsNot Nothing Then

                Try
                    ' The upper-cased text up to the first closing parenthesis is the value passed
                    ' on; for example, IsCallFrameWidth(36) passes 36. A missing parenthesis
                    ' throws inside the Try and gives False.
                    Dim tmpCondCFW = FunctionName.ToUpper.Replace("ISCALLFRAMEWIDTH(", "")
                    Dim parLen As Integer = tmpCondCFW.IndexOf(")")
                    Dim cfwVal As String = tmpCondCFW.Substring(0, parLen)
                    valIsCallFrameWidth = isCallFrameWidth(cfwVal, Params.SourceWindow)
                Catch ex As Exception
                End Try
            End If
            Return valIsCallFrameWidth

        ElseIf FunctionName.ToUpper.StartsWith("ISCALLFRAMEHEIGHT(") Then 'Validates the height of the unit
            Dim valIsCallFrameHeight As Boolean = False
            If Params.SourceWindow IsNot Nothing Then

                Try
                    ' Same parsing as the width case, for the height.
                    Dim tmpCondCFW = FunctionName.ToUpper.Replace("ISCALLFRAMEHEIGHT(", "")
                    Dim parLen As Integer = tmpCondCFW.IndexOf(")")
                    Dim cfwVal As String = tmpCondCFW.Substring(0, parLen)
                    valIsCallFrameHeight = isCallFrameHeight(cfwVal, Params.SourceWindow)

                Catch ex As Exception
                End Try
            End If
            Return valIsCallFrameHeight
        End If 'IsCallFrameHeight

        Dim InstrNumber As String
        Dim tmpString As String

        ' ICAP anywhere in the name, matched case-sensitively, is stripped to leave an instruction
        ' number; for example, ICAP12 tests for instruction 12. A Nothing window is passed on as
        ' it is.
        If FunctionName.Contains("ICAP") Then
            InstrNumber = FunctionName.Replace("ICAP", "")
            Return IsInstructionInCurrentAssembly(Params.SourceWindow, InstrNumber)


        End If
        ' These letter tests are case-sensitive and match anywhere in the name. P and C are turned
        ' into A and the text is split on A. So A12P3C45 becomes A12A3A45 and splits into an empty
        ' item followed by 12, 3 and 45. That gives instruction 12, part code segment 3 and
        ' contained text 45 with its spaces removed.
        If FunctionName.Contains("A") And FunctionName.Contains("P") And FunctionName.Contains("C") Then
            Dim AssemblyInstructionAValue = String.Empty
            Dim PartCodeSegmentValue = String.Empty
            Dim ContainsPartAValue = String.Empty
            tmpString = FunctionName.Replace("P", "A").Replace("C", "A")

            Dim arrString As Array = tmpString.Split("A")
            AssemblyInstructionAValue = arrString(1).ToString.Replace("A", "")
            PartCodeSegmentValue = arrString(2).ToString.Replace("A", "")
            ContainsPartAValue = arrString(3).ToString.Replace("A", "").Replace(" ", "")
            Return PartCodeContains(Params.SourceWindow, AssemblyInstructionAValue, PartCodeSegmentValue, ContainsPartAValue)
        End If
        If FunctionName.Contains("A") And FunctionName.Contains("I") And FunctionName.Contains("C") Then
            Dim AssemblyInstructionAValue = String.Empty
            Dim AssemblyInstructionCValue = String.Empty
            Dim ContainsAssemblyInstructionAValue = String.Empty
            tmpString = FunctionName.Replace("I", "A").Replace("C", "A")

            Dim arrString As Array = tmpString.Split("A")
            AssemblyInstructionAValue = arrString(1).ToString.Replace("A", "")
            AssemblyInstructionCValue = arrString(2).ToString.Replace("A", "")
            ContainsAssemblyInstructionAValue = arrString(3).ToString.Replace("A", "").Replace(" ", "")
            Return AssemblyInstructionContains(Params.SourceWindow, AssemblyInstructionAValue, AssemblyInstructionCValue, ContainsAssemblyInstructionAValue)
        End If
        If FunctionName.Contains("P") And FunctionName.Contains("IA") Then
            Dim PartCode = String.Empty
            Dim AssemblyInstructionAValue = String.Empty
            ' P becomes A first and then IA becomes A, so IA12P34 turns into A12A34, giving
            ' instruction 12 and part code 34. IsPartInAssembly takes the part code before the
            ' instruction.
            tmpString = FunctionName.Replace("P", "A").Replace("IA", "A")
            Dim arrString As Array = tmpString.Split("A")
            AssemblyInstructionAValue = arrString(1).ToString.Replace("A", "")
            PartCode = arrString(2).ToString.Replace("A", "")
            Return IsPartInAssembly(Params.SourceWindow, PartCode, AssemblyInstructionAValue)
        End If
        ' InStr with text comparison ignores case here, unlike the letter tests above, and passes
        ' the whole name and the parameters to PositionalOperation.
        If InStr(FunctionName, "IsPosition", CompareMethod.Text) <> 0 Then
            Return PositionalOperation(FunctionName, Params)

        End If
        ' None of the names in this Select contain the capital-letter combinations tested above,
        ' so they arrive here intact. Each one needs both a window and its parent common unit.
        If Params.SourceWindow IsNot Nothing AndAlso Params.SourceWindow.ParentCommon IsNot Nothing Then
            Select Case FunctionName
                Case "IsGlassMouldingShaped"
                    Return IsGlassMouldingShaped(Params.SourceWindow.ParentCommon)

                Case "IsToplitePresent"
                    ' For the FWD garden, patio and French product types the toplite is looked for
                    ' on the window itself; all other types look on the parent.
                    Select Case Params.SourceWindow.ProductType
                        Case ProductTypes.FWDGarden, ProductTypes.FWDPatio, ProductTypes.FWDFrench
                            Return CSSharedFunctions.IsToplitePresent(Params.SourceWindow)

                        Case Else
                            Return CSSharedFunctions.IsToplitePresent(Params.SourceWindow.ParentCommon)
                    End Select

                Case "IsXEemboss"
                    Return IsSlabXEemboss(Params.SourceWindow.ParentCommon)

                Case "IsAnyWindowPainted"
                    Return IsAnyWindowPainted(Params.SourceWindow.ParentCommon)

                Case "IsAnyWindowStained"
                    Return IsAnyWindowStained(Params.SourceWindow.ParentCommon)

                Case "HasWeldedPVCUnit"
                    Return HasWeldedPVCUnit(Params.SourceWindow.ParentCommon)
            End Select
        End If

        ' Names not answered above go to the base class. This includes names from branches that
        ' fell through without returning, such as a missing window, an unmatched ISDEV or an
        ' absent clientInfo.
        Return MyBase.CustomCondition(FunctionName, Params)

    End Function

#End Region

#End Region

End Class
