' Decides, by name, whether a bill-of-materials condition holds for the window or order being
' processed. It does so by overriding the generated script's condition hook. Exact names are tried
' first against the reference window. Names with arguments written into them come next, and their
' numbers, operators and texts are parsed out of the name. After that come positional names,
' order-level names and letter-coded instruction patterns, and anything left unmatched goes to the
' base class. Several branches read shared state (the current part and assembly fields, the client
' info and the application config), so those must already be set for the BOM line being evaluated.
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Returns the truth of the condition named by FunctionName. A branch that matches but does not
    ''' reach a Return falls through to the later checks and can end at MyBase.CustomCondition, so
    ''' falling through is not the same as returning False.
    ''' </summary>
    Protected Overrides Function CustomCondition(ByVal FunctionName As System.String, ByVal Params As CustomBOMValueConditionParam) As Boolean
        Dim retval As Boolean
        ' Every exact-name case in this Select needs the reference window. When the window is
        ' Nothing, names such as IsClientFrench skip this block and are handled only by the
        ' pattern checks further down.
        If Not Params.Attributes.ReferenceWindow Is Nothing Then
            Select Case FunctionName
                Case "IsClientFrench"
                    Return IsClientFrench(Params.Attributes.ReferenceWindow)
                Case "IsSillExtended"
                    Return IsSillExtended(Params.Attributes.ReferenceWindow)
                Case "IsSillWithHorn"
                    Return IsSillWithHorn(Params.Attributes.ReferenceWindow)
                Case "IsThisWindowTheMainUnit"
                    Return IsThisWindowTheMainUnit(Params.Attributes.ReferenceWindow)
                Case "IsHingedOnLeftSL"
                    Return IsHingedOnSL(Params.Attributes.ReferenceWindow, "LEFT")
                Case "IsHingedOnRightSL"
                    Return IsHingedOnSL(Params.Attributes.ReferenceWindow, "RIGHT")
                Case "IsMultiWide"
                    ' True only for a windowset more than one unit wide; for example, NumberWide 2
                    ' gives True and NumberWide 1 gives False.
                    If Params.Attributes.ReferenceWindow.ParentWindowset.NumberWide > 1 Then
                        Return True
                    Else
                        Return False
                    End If
                Case "IsFullSideliteWithFixedSizeDecorativeGlass"
                    Return IsFullSideliteWithFixedSizeDecorativeGlass(Params.Attributes.ReferenceWindow)
                Case "IsSlabInTrackPoint"
                    retval = False
                    Dim SlabID As String
                    ' The ID lookup sits outside the Try, so an exception from GetSlabID reaches
                    ' the caller. Only a failure inside the TrackPoint existence check becomes
                    ' False. The same pattern is used by the sframe, dec-lite, thermo, noble and
                    ' moulding cases below.
                    SlabID = GetSlabID(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(SlabID, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsSFrameInTrackpoint"
                    retval = False
                    Dim SFrameCode As String
                    SFrameCode = GetSframeCode(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(SFrameCode, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsDecLiteInTrackPoint"
                    retval = False
                    Dim DecliteId As String
                    DecliteId = GetDecLiteId(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(DecliteId, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsWindowFacingVisible"
                    Return IsWindowFacingVisible(Params.Attributes.ReferenceWindow)
                Case "IsThermoInTrackPoint"
                    retval = False
                    Dim ThermoId As String
                    ThermoId = GetThermoId(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(ThermoId, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsNobleInTrackpoint"
                    retval = False
                    Dim Noblid As String
                    Noblid = GetNobleId(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(Noblid, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsGlassMouldingInTrackpoint"
                    retval = False
                    Dim GMNo As String
                    GMNo = GetMouldingID(Params.Attributes.ReferenceWindow)
                    Try
                        retval = CheckIfTrackpointPartExists(GMNo, False, True, False)
                    Catch ex As Exception
                    End Try
                    Return retval
                Case "IsCurrentCodeInTP"
                    retval = False
                    ' Reads the m_oCurrentPart and m_oCurrentAssembly fields, so this case works
                    ' only while a part of a known assembly is being evaluated.
                    Dim oCurrentPart As BOMPart = m_oCurrentPart
                    Dim oCurrentAsm As BOMAssembly = m_oCurrentAssembly
                    Dim PartID As String = ""
                    Dim MLBs As MultilevelBomList = CreateMLBList(Params.Attributes.ReferenceWindow)
                    Dim MLBomAssembly As MultilevelBom
                    Dim MLBomPart As MultilevelBomPart
                    Dim MLBomInstruction As MultilevelBomInstruction
                    ' Scans the multilevel BOM for assemblies named like the current one, then for
                    ' parts whose "Part Name" instruction equals the current part's name. Matches
                    ' do not stop the loops, so the last match wins. With no match PartID stays
                    ' empty and that empty ID is what gets checked.
                    For Each MLBomAssembly In MLBs
                        If m_oCurrentAssembly.Name = MLBomAssembly.Name Then
                            For Each MLBomPart In MLBomAssembly.Parts
                                For Each MLBomInstruction In MLBomPart.Instructions
                                    If MLBomInstruction.Name = "Part Name" Then
                                        If MLBomInstruction.Value = oCurrentPart.Name Then
                                            PartID = MLBomPart.ID
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    Next

                    Try
                        retval = CheckIfTrackpointPartExists(PartID, False, True, False)
                    Catch ex As Exception
                    End Try

                    Return retval
                Case "GetCanGoOnRobot"
                    Return GetCanGoOnRobot(Params.Attributes.ReferenceWindow)
                Case "GetCanGoOnUPAL"
                    Try
                        ' Unlike the robot case just above, a failure here is turned into False
                        ' instead of reaching the caller.
                        Return GetCanGoOnUPAL(Params.Attributes.ReferenceWindow)
                    Catch ex As Exception
                        Return False
                    End Try
                Case "IsSlabPainted"
                    Return PAINT_IsSlabPainted(Params.Attributes.ReferenceWindow)
                Case "IsFramePainted"
                    Return PAINT_IsFramePainted(Params.Attributes.ReferenceWindow)
                Case "IsGlassMouldingPainted"
                    Return PAINT_IsGlassMouldingPainted(Params.Attributes.ReferenceWindow)
                Case "HasCustomLeftSidelite"
                    Dim retValue As Boolean = False
                    Try
                        ' The Boolean selects the side: True checks the left sidelite, False the
                        ' right one, as in the next case.
                        retValue = HasCustomSideliteWidth(Params.Attributes.ReferenceWindow, True)
                    Catch ex As Exception

                    End Try
                    Return retValue
                Case "HasCustomRightSidelite"
                    Dim retValue As Boolean = False
                    Try
                        retValue = HasCustomSideliteWidth(Params.Attributes.ReferenceWindow, False)
                    Catch ex As Exception

                    End Try
                    Return retValue
                Case "HasOutswingMainWindow"
                    Return HasOutswingMainWindow(Params.Attributes.ReferenceWindow)
                Case "IsParentModularLeftSidelite"
                    Dim retValue As Boolean = False
                    Try
                        ' The sidelite location code is compared exactly with "LT" here and "RT"
                        ' in the next case. Any other code, or an exception, gives False.
                        retValue = GetSideliteLocation(Params.Attributes.ReferenceWindow) = "LT"
                    Catch ex As Exception
                    End Try

                    Return retValue
                Case "IsParentModularRightSidelite"
                    Dim retValue As Boolean = False
                    Try
                        retValue = GetSideliteLocation(Params.Attributes.ReferenceWindow) = "RT"
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "HasLeftSidelite"
                    Dim retValue As Boolean = False
                    Try
                        ' As with the custom width cases, True asks about the left sidelite and
                        ' False about the right one.
                        retValue = HasSidelite(Params.Attributes.ReferenceWindow, True)
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "HasRightSidelite"
                    Dim retValue As Boolean = False
                    Try
                        retValue = HasSidelite(Params.Attributes.ReferenceWindow, False)
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "IsMainProductInteriorCapped"
                    Dim retValue As Boolean = False
                    Try
                        ' True checks interior capping; the exterior case below passes False to
                        ' the same helper.
                        retValue = IsMainProductCapped(Params.Attributes.ReferenceWindow, True)
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "HasPaintedOverride"
                    ' Keyed on the parent assembly's part ID instead of the window, and not
                    ' wrapped in a Try.
                    Return HasPaintedOverride(Params.Attributes.ParentAssemblyPartID)
                Case "IsMainProductExteriorCapped"
                    Dim retValue As Boolean = False
                    Try
                        retValue = IsMainProductCapped(Params.Attributes.ReferenceWindow, False)
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "IsSideliteCutSlab"
                    Dim retValue As Boolean = False
                    Try
                        retValue = IsSideliteCutSlab(Params.Attributes.ReferenceWindow)
                    Catch ex As Exception
                    End Try
                    Return retValue
                Case "IsSlabPainted"
                    Dim retValue As Boolean = False
                    Try
                        retValue = PAINT_IsSlabPainted(Params.Attributes.ReferenceWindow)
                    Catch ex As Exception

                    End Try
                    Return retValue
                Case "IsHingeThermoStock"
                    Dim ret As Boolean = False
                    Try
                        Dim red As String = ""
                        ' The value of instruction 587 on the current assembly is looked up in
                        ' table 510 by attribute value. An empty instruction value skips the
                        ' lookup and returns False.
                        red = CStr(GetCurrentAssemblyInstruction("587"))
                        If red <> "" Then
                            ret = DoesTableContainValue(Params.Attributes.ReferenceWindow, 510, CStr(red), FieldToFilterOn.AttrValue)
                        End If
                        Return ret
                    Catch ex As Exception
                        Return False
                    End Try
                Case "IsGroundLevelDirectSetSeparateSidelite"
                    Try
                        Dim ret As Boolean = False
                        ' The helper's result goes through CBool, so any value it returns that
                        ' cannot convert lands in the catch and gives False.
                        ret = CBool(IsGroundLevelDirectSetSeparateSidelite(Params.Attributes.ReferenceWindow))
                        Return ret
                    Catch ex As Exception
                        Return False
                    End Try
                Case "ValidateExtGlassThicknessIsAtMinimum"
                    Try
                        Dim ret As Boolean = False
                        ' On exception this case returns True, where most neighbouring cases
                        ' return False. Callers relying on a failed check to block a part should
                        ' note this.
                        ret = isThermoThicknessatMinimum(Params.Attributes.ReferenceWindow, "Exterior Panel Glass Thickness")
                        Return ret
                    Catch ex As Exception
                        Return True
                    End Try
                Case "IsToplitePresent"
                    Try
                        ' Returns only when the order-level object exists and the call succeeds.
                        ' Otherwise control leaves the Select and can reach the second
                        ' IsToplitePresent case, which chooses between window and order by product
                        ' type.
                        If Params.Attributes.ReferenceCommon IsNot Nothing Then
                            Return CSSharedFunctions.IsToplitePresent(Params.Attributes.ReferenceCommon)
                        End If
                    Catch ex As Exception

                    End Try
                Case "HasMultipointHandle"
                    ' With no order-level object there is no Return here, so the name falls
                    ' through to the later checks.
                    If Params.Attributes.ReferenceCommon IsNot Nothing Then
                        Return HasMultipointHandle(Params.Attributes.ReferenceCommon)
                    End If
                Case "IsAnyWindowWithCutSlab"
                    If Params.Attributes.ReferenceCommon IsNot Nothing Then
                        Return IsAnyWindowWithCutSlab(Params.Attributes.ReferenceCommon)
                    End If
                Case "IsThisAHingeDoor"
                    Try
                        ' A window without a parent order gives False, and so does any exception.
                        If Params.Attributes.ReferenceWindow.ParentCommon IsNot Nothing Then
                            Return CSSharedFunctions.IsThisAHingeDoor(Params.Attributes.ReferenceWindow.ParentCommon)
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        Return False
                    End Try
                Case "IsGlassMouldingIncluded"
                    Return IsGlassMouldingIncluded(Params.Attributes.ReferenceWindow)
            End Select
        End If

        ' Reads the width from the middle of the name; for example, "IsSlab32CustomCutWidth"
        ' strips to "32" and checks a custom cut width of 32. Text that Int32.Parse rejects, or a
        ' failing helper, leaves the result False.
        If FunctionName.StartsWith("IsSlab") AndAlso FunctionName.EndsWith("CustomCutWidth") Then
            Dim returnValue As Boolean = False
            Try
                Dim intWidth As Integer = Int32.Parse(FunctionName.Replace("IsSlab", "").Replace("CustomCutWidth", ""))
                returnValue = IsSlabCustomCutWidth(Params.Attributes.ReferenceWindow, intWidth)
            Catch ex As Exception

            End Try
            Return returnValue
        ElseIf FunctionName.Contains("IsSlabCallWidth") Then
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                ' Door elevations are excluded. For them, and when there is no window, no Return
                ' is reached and the name continues to the later checks.
                If Params.Attributes.ReferenceWindow.ProductType <> ProductTypes.DoorElevation Then
                    ' The rest of the name is passed through as text; for example,
                    ' "IsSlabCallWidth36" passes "36".
                    Dim width As String = Replace(FunctionName, "IsSlabCallWidth", "")
                    Return IsSlabCallWidth(Params.Attributes.ReferenceWindow, width)
                End If
            End If
        ElseIf FunctionName.Contains("IsExtJamb") Then
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Dim result As Boolean = False
                ' The text after "IsExtJamb" holds one comparison letter and a number in which "P"
                ' stands for the decimal point. For example, "IsExtJambG4P5" becomes "G4.5", so
                ' the result is True when the exterior jamb is wider than 4.5. With "S" the jamb
                ' must be narrower, and with "E" it must be equal.
                Dim width As String = FunctionName.Replace("IsExtJamb", "").Replace("P", ".")
                Dim curWidth As Single
                If width.Contains("G") Then
                    curWidth = GetExtJambWidth(Params.Attributes.ReferenceWindow)
                    ' The text after the letter is read as a number, so the ordering is
                    ' numeric ordering of the jamb width.
                    If curWidth > CSng(Val(width.Replace("G", ""))) Then
                        result = True
                    End If
                ElseIf width.Contains("E") Then
                    curWidth = GetExtJambWidth(Params.Attributes.ReferenceWindow)
                    ' The equal case compares text, not numbers. The jamb width's ToString form
                    ' must match the digits exactly, so "E4P50" would not match a width of 4.5.
                    If curWidth.ToString() = width.Replace("E", "") Then
                        result = True
                    End If
                ElseIf width.Contains("S") Then
                    curWidth = GetExtJambWidth(Params.Attributes.ReferenceWindow)
                    If curWidth < CSng(Val(width.Replace("S", ""))) Then
                        result = True
                    End If
                End If
                ' A suffix with none of the letters G, E or S leaves the result False.
                Return result
            End If
        ElseIf FunctionName.ToUpper() = "ISDEV" Then
            Try
                ' True only when the app config exists and its connection string, upper-cased,
                ' contains the marker text. Otherwise control falls through to the later checks.
                If ParadigmPlusAppConfig IsNot Nothing _
                AndAlso ParadigmPlusAppConfig.CenterpointConnectionString.ToUpper().Contains("WTSTEST") Then
                    Return True
                End If

            Catch ex As Exception

            End Try
        ElseIf FunctionName.ToUpper().StartsWith("IsCallHeight".ToUpper()) Then
            ' The suffix is upper-cased before it is passed on; for example, "IsCallHeight80"
            ' passes "80". Without a window nothing is returned here.
            Dim strHeight As String = FunctionName.ToUpper().Replace("IsCallHeight".ToUpper(), "")

            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Return IsCallHeight(Params.Attributes.ReferenceWindow, strHeight)
            End If
        ElseIf FunctionName.ToUpper().StartsWith("IsCallWidth".ToUpper()) Then
            Dim strWidth As String = FunctionName.ToUpper().Replace("IsCallWidth".ToUpper(), "")
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Return IsCallWidth(Params.Attributes.ReferenceWindow, strWidth)
            End If
        ElseIf FunctionName.ToUpper().StartsWith("IsMainUnitSeriesID(".ToUpper()) Then
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                ' The text inside the parentheses is passed as the series ID; for example,
                ' "IsMainUnitSeriesID(ABC)" passes "ABC".
                Return IsMainUnitSeriesID(Params.Attributes.ReferenceWindow, FunctionName.Replace("IsMainUnitSeriesID(", "").Replace(")", ""))
            End If

        ElseIf FunctionName.StartsWith("DoesAssemblyNameContain") Then
            ' The match ignores case and spaces. For example, "DoesAssemblyNameContainSide Lite"
            ' looks for "SIDELITE", and this matches an assembly named "Side lite frame".
            Dim strAsmName As String = GetAssemblyName(Params.Attributes.ParentAssemblyID)
            Dim strLookup As String = FunctionName.Replace("DoesAssemblyNameContain", "").ToUpper().Replace(" ", "")
            If strAsmName.Replace(" ", "").ToUpper.Contains(strLookup) Then
                Return True
            Else
                Return False
            End If
        ElseIf FunctionName.ToUpper.StartsWith("StockPartSartsWith".ToUpper) Or FunctionName.ToUpper().StartsWith("StockPartEndsWith".ToUpper()) Then
            'find the part ID of the part specified ... then will check to see if part number ends with the string
            Dim blnStartWith As Boolean = False
            Dim blnEndWith As Boolean = False

            Dim strPartDesc As String = ""
            ' The prefix must be spelled as written here, "StockPartSartsWith", for the
            ' starts-with form to be recognised. The whole name is upper-cased first, so the
            ' expected text ends up upper-case too.
            If FunctionName.ToUpper.StartsWith("StockPartSartsWith".ToUpper) Then
                blnStartWith = True
                strPartDesc = FunctionName.ToUpper().Replace("StockPartSartsWith".ToUpper(), "")
            End If
            If FunctionName.ToUpper.StartsWith("StockPartEndsWith".ToUpper) Then
                blnEndWith = True
                strPartDesc = FunctionName.ToUpper().Replace("StockPartEndsWith".ToUpper(), "")
            End If

            If strPartDesc.Contains("|") Then
                Dim intInstructionSequence As Integer = 0
                Dim strExpectedDesc As String = ""

                ' The text before "|" is the instruction sequence and the text after it is the
                ' expected start or end of the part ID. For example, "StockPartEndsWith3|ABC"
                ' gives sequence 3 and expects the part ID to end with "ABC". Both must be
                ' present, and the sequence must be above zero, or the result is False.
                intInstructionSequence = Val(strPartDesc.Substring(0, strPartDesc.IndexOf("|")))
                strExpectedDesc = strPartDesc.Substring(strPartDesc.IndexOf("|") + 1)

                If strExpectedDesc <> "" And intInstructionSequence > 0 Then
                    Dim strPartID As String = ""

                    Try
                        ' If the lookup throws, strPartID stays empty. An empty ID never starts or
                        ' ends with a non-empty expected text, so the result is False.
                        strPartID = GetPartIDValue(Params.Attributes.ReferenceWindow, Params.Attributes.ParentAssemblyID, intInstructionSequence)
                    Catch ex As Exception

                    End Try

                    If blnEndWith Then
                        If strPartID.ToUpper.EndsWith(strExpectedDesc.ToUpper) Then
                            Return True
                        Else
                            Return False
                        End If
                    ElseIf blnStartWith Then
                        If strPartID.ToUpper.StartsWith(strExpectedDesc.ToUpper) Then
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
        ElseIf FunctionName.ToUpper().StartsWith("INSTTABLELOOKUP") Then
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                ' The name carries a lookup name and three arguments, all upper-cased. For
                ' example, "InstTableLookupFoo(1,2,3)" gives the name "FOO" and the arguments "1",
                ' "2" and "3".
                Dim strFunctions As String = FunctionName.ToUpper().Replace("INSTTABLELOOKUP", "")
                Dim strFunctionName As String = strFunctions.Substring(0, strFunctions.IndexOf("("))
                Dim strParams As String = strFunctions.Substring(Len(strFunctionName)).Replace("(", "").Replace(")", "")
                Dim strArr() As String = strParams.Split(",")
                ' Exactly three comma-separated arguments are required. The condition holds when
                ' the lookup returns a non-empty instruction number.
                If strArr.Length = 3 Then
                    Dim strInstructionNo As String = ""
                    strInstructionNo = GetInstructionTableLookup(Params.Attributes.ReferenceWindow, strArr(0).Replace(",", ""), strArr(1).Replace(",", ""), strArr(2).Replace(",", ""), strFunctionName)
                    If strInstructionNo.Length > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        ElseIf FunctionName.ToUpper().StartsWith("IsPartInTrackPoint(".ToUpper()) Then
            Dim returnValue As Boolean = False
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Try
                    Dim PartNumberCode As String = ""
                    ' The text in the parentheses is an instruction number on the current
                    ' assembly. Its value, not the number itself, is the part ID checked in
                    ' TrackPoint. A number that Val reads as zero or less skips the check and
                    ' gives False.
                    PartNumberCode = FunctionName.Replace("IsPartInTrackPoint(", "").Replace(")", "")
                    If Val(PartNumberCode) > 0 Then

                        Dim SearchComboParts As Boolean = False
                        ' Only instruction numbers 777 and 754 also search combination parts.
                        If PartNumberCode = "777" Or PartNumberCode = "754" Then
                            SearchComboParts = True
                        End If

                        Dim strPartID As String = ""
                        strPartID = GetCurrentAssemblyInstruction(PartNumberCode)

                        returnValue = CheckIfTrackpointPartExists(strPartID, False, True, SearchComboParts)
                    End If
                Catch ex As Exception

                End Try
            End If
            Return returnValue
        ElseIf FunctionName.ToUpper().StartsWith("ISINSTVALUE") Then
            Dim returnValue As Boolean = False
            Try
                ' The suffix is an instruction number, an operator and a number. For example,
                ' "IsInstValue587>=2" is True when instruction 587's value is at least 2. Each
                ' operator also has a letter form: F for >=, D for <=, E for =, X for <>, G for >
                ' and C for <. So "IsInstValue587F2" means the same.
                Dim strNumber As String = FunctionName.ToUpper().Replace("ISINSTVALUE", "")
                Dim strInstructionNumber As String = ""
                Dim strInstructionNumberValue As String = ""
                ' Two-character operators are tested before their one-character parts, so ">=" is
                ' never read as ">" or "=" and "<=" is never read as "<".
                If strNumber.Contains(">=") OrElse strNumber.ToUpper().Contains("F") Then
                    If strNumber.Contains(">=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf(">="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("F"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    ' Both spellings of the instruction-and-operator prefix are removed, which
                    ' leaves the number to compare with. A value that CDbl cannot convert throws,
                    ' and the catch returns False.
                    If CDbl(strInstructionNumberValue) >= CDbl(strNumber.Replace(strInstructionNumber & ">=", "").ToUpper.Replace(strInstructionNumber & "F", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<=") OrElse strNumber.ToUpper().Contains("D") Then
                    If strNumber.Contains("<=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("D"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If CDbl(strInstructionNumberValue) <= CDbl(strNumber.Replace(strInstructionNumber & "<=", "").ToUpper.Replace(strInstructionNumber & "D", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("=") OrElse strNumber.ToUpper().Contains("E") Then
                    If strNumber.Contains("=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("E"))
                    End If

                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If CDbl(strInstructionNumberValue) = CDbl(strNumber.Replace(strInstructionNumber & "=", "").ToUpper.Replace(strInstructionNumber & "E", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<>") OrElse strNumber.ToUpper().Contains("X") Then
                    If strNumber.Contains("<>") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<>"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("X"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If CDbl(strInstructionNumberValue) <> CDbl(strNumber.Replace(strInstructionNumber & "<>", "").ToUpper.Replace(strInstructionNumber & "X", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains(">") OrElse strNumber.ToUpper().Contains("G") Then
                    If strNumber.Contains(">") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf(">"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("G"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If CDbl(strInstructionNumberValue) > CDbl(strNumber.Replace(strInstructionNumber & ">", "").ToUpper.Replace(strInstructionNumber & "G", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<") OrElse strNumber.ToUpper().Contains("C") Then
                    If strNumber.Contains("<") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("C"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If CDbl(strInstructionNumberValue) < CDbl(strNumber.Replace(strInstructionNumber & "<", "").ToUpper.Replace(strInstructionNumber & "C", "")) Then
                        Return True
                    End If
                End If
            Catch ex As Exception

            End Try
            Return returnValue
        ElseIf FunctionName.ToUpper().StartsWith("ISINSTLENGTH") Then '##### .ToUpper is for user input only
            Dim returnValue As Boolean = False
            Try
                ' Same name grammar as the value comparison above, but it compares the length of
                ' the instruction's text. For example, "IsInstLength587<3" is True when
                ' instruction 587 has fewer than 3 characters. Val reads a non-numeric limit as 0.
                Dim strNumber As String = FunctionName.ToUpper().Replace("ISINSTLENGTH", "")
                Dim strInstructionNumber As String = ""
                Dim strInstructionNumberValue As String = ""
                If strNumber.Contains(">=") OrElse strNumber.ToUpper().Contains("F") Then
                    If strNumber.Contains(">=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf(">="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("F"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    ' Len of an empty instruction value is 0, so an absent instruction passes "<",
                    ' "<=" and "=" checks against small limits.
                    If Len(strInstructionNumberValue) >= Val(strNumber.Replace(strInstructionNumber & ">=", "").ToUpper.Replace(strInstructionNumber & "F", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<=") OrElse strNumber.ToUpper().Contains("D") Then
                    If strNumber.Contains("<=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("D"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If Len(strInstructionNumberValue) <= Val(strNumber.Replace(strInstructionNumber & "<=", "").ToUpper.Replace(strInstructionNumber & "D", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("=") OrElse strNumber.ToUpper().Contains("E") Then
                    If strNumber.Contains("=") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("="))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("E"))
                    End If

                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If Len(strInstructionNumberValue) = Val(strNumber.Replace(strInstructionNumber & "=", "").ToUpper.Replace(strInstructionNumber & "E", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<>") OrElse strNumber.ToUpper().Contains("X") Then
                    If strNumber.Contains("<>") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<>"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("X"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If Len(strInstructionNumberValue) <> Val(strNumber.Replace(strInstructionNumber & "<>", "").ToUpper.Replace(strInstructionNumber & "X", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains(">") OrElse strNumber.ToUpper().Contains("G") Then
                    If strNumber.Contains(">") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf(">"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("G"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If Len(strInstructionNumberValue) > Val(strNumber.Replace(strInstructionNumber & ">", "").ToUpper.Replace(strInstructionNumber & "G", "")) Then
                        Return True
                    End If
                ElseIf strNumber.Contains("<") OrElse strNumber.ToUpper().Contains("C") Then
                    If strNumber.Contains("<") Then
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("<"))
                    Else
                        strInstructionNumber = strNumber.Substring(0, strNumber.IndexOf("C"))
                    End If
                    strInstructionNumberValue = GetCurrentAssemblyInstruction(strInstructionNumber)
                    If Len(strInstructionNumberValue) < Val(strNumber.Replace(strInstructionNumber & "<", "").ToUpper.Replace(strInstructionNumber & "C", "")) Then
                        Return True
                    End If
                End If
            Catch ex As Exception

            End Try
            Return returnValue
        ElseIf FunctionName.ToUpper().StartsWith("ISINSTEND") Then '##### .ToUpper is for user input only
            Dim returnValue As Boolean = False
            ' The suffix is an instruction number, "|", then the expected ending. For example,
            ' "IsInstEnd587|XL" is True when instruction 587's value ends with "XL", ignoring
            ' case.
            Dim strFxName As String = FunctionName.ToUpper().Replace("ISINSTEND", "")
            Dim strIns As String = ""
            Dim strInsValue As String = ""
            Dim strEnds As String = ""

            ' The bar must come after at least one character; a name with no instruction number
            ' before "|", or with no bar at all, returns False.
            If strFxName.IndexOf("|") > 0 Then
                strIns = Strings.Left(strFxName, strFxName.IndexOf("|")).Replace("|", "")
                strEnds = Strings.Right(strFxName, Len(strFxName) - strFxName.IndexOf("|")).Replace("|", "")
                strInsValue = GetCurrentAssemblyInstruction(strIns)
                If strInsValue.ToUpper.EndsWith(strEnds.ToUpper) Then
                    returnValue = True
                End If
            End If

            Return returnValue
        ElseIf FunctionName.ToUpper().StartsWith("ISINSTMID(") Then
            Dim returnValue As Boolean = False

            ' The name holds an instruction, a start and a length, then an operator and a text.
            ' For example, "IsInstMid(587,2,3)=ABC" is True when characters 2 to 4 of instruction
            ' 587's value are "ABC".
            Dim strFxName As String = FunctionName.ToUpper().Replace("ISINSTMID(", "")
            Dim strIns As String = ""
            Dim intSubStringIndex As Integer = 0
            Dim intSubLength As Integer = 0
            Dim indexOfClosingBracket As Integer = strFxName.IndexOf(")")

            Dim functionParams() As String = strFxName.Substring(0, indexOfClosingBracket).Split(",")
            Dim paramsOk As Boolean = True
            ' Any argument count other than three leaves paramsOk False, so the result is False.
            If functionParams.Length = 3 Then
                strIns = functionParams(0).Replace(",", "")
                intSubStringIndex = Val(functionParams(1).Replace(",", ""))
                intSubLength = Val(functionParams(2).Replace(",", ""))
            Else
                paramsOk = False
            End If

            If paramsOk Then
                Dim strInsValue As String = ""
                Dim strComparisonString As String = ""
                strInsValue = UCase(GetCurrentAssemblyInstruction(strIns))

                ' Only "=" and "<>" are recognised after the parentheses, and an empty comparison
                ' text leaves the result False.
                If strFxName.Contains("=") Then
                    strComparisonString = strFxName.Substring(indexOfClosingBracket + 1).Replace("=", "")
                    If strComparisonString <> "" Then
                        Try
                            ' The comparison text comes from the upper-cased name, and the
                            ' instruction value is upper-cased too. A start below 1 makes Mid
                            ' throw, and the catch leaves the result False.
                            If Mid(strInsValue, intSubStringIndex, intSubLength) = strComparisonString Then
                                returnValue = True
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                ElseIf strFxName.Contains("<>") Then
                    strComparisonString = strFxName.Substring(indexOfClosingBracket + 1).Replace("<>", "")
                    If strComparisonString <> "" Then
                        Try
                            If Mid(strInsValue, intSubStringIndex, intSubLength) <> strComparisonString Then
                                returnValue = True
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

            Return returnValue
        ElseIf FunctionName.ToUpper().StartsWith("ISQUESTVISIBLE") Then
            ' The identifier is passed upper-cased; for example, "IsQuestVisibleQ12" passes "Q12".
            Dim strQuestionIdentifier As String = FunctionName.ToUpper().Replace("ISQUESTVISIBLE", "")
            Return IsQuestionVisible(strQuestionIdentifier, Params.Attributes.ReferenceWindow)
        ElseIf FunctionName.ToUpper().Contains("IsClient".ToUpper) Then
            Try
                ' Matches "IsClient" anywhere in the name, not only at the start. The rest is
                ' compared with the client's integration ID, ignoring case, so "IsClientFrench"
                ' without a window compares "FRENCH". With no client info nothing is returned
                ' here.
                Dim strClient As String = FunctionName.ToUpper().Replace("IsClient".ToUpper, "")
                If clientInfo IsNot Nothing Then
                    Dim strClientCode As String = clientInfo.IntegrationID
                    If UCase(strClientCode) = UCase(strClient) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
        ElseIf FunctionName.ToUpper().StartsWith("IsGroupClient".ToUpper) Then
            Try
                Dim strClientGroup As String = FunctionName.ToUpper().Replace("IsGroupClient".ToUpper, "")
                If clientInfo IsNot Nothing Then
                    ' The client info must exist even though the group is read from the window.
                    ' The group comparison ignores case, as in the client case above.
                    Dim strClientCode As String = CSSharedFunctions.GetClientGroup(Params.Attributes.ReferenceWindow)
                    If UCase(strClientGroup) = UCase(strClientCode) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception

            End Try
        ElseIf FunctionName.ToUpper.StartsWith("ISCALLFRAMEWIDTH(") Then
            'e.g. FunctionName 'IsCallFrameWidth(32.5)', Condition = "Between 32.21-32.74"
            'e.g. FunctionName 'IsCallFrameWidth()', Condition = "Between 2.21-2.74"
            Dim returnValue As Boolean = False
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Try
                    ' The text before the first ")" is handed to the helper as the call size. A
                    ' name without ")" makes Substring throw, and the catch leaves the result
                    ' False.
                    Dim methodName As String = FunctionName.ToUpper.Replace("ISCALLFRAMEWIDTH(", "")
                    Dim closeBracketIndex As Integer = methodName.IndexOf(")")
                    Dim callFrameVal As String = methodName.Substring(0, closeBracketIndex)
                    returnValue = isCallFrameWidth(callFrameVal, Params.Attributes.ReferenceWindow)
                Catch ex As Exception

                End Try
            End If
            Return returnValue
        ElseIf FunctionName.ToUpper.StartsWith("ISCALLFRAMEHEIGHT(") Then
            'e.g. FunctionName 'IsCallFrameHeight(43.5)', Condition = "Between 43.21-43.74"
            'e.g. FunctionName 'IsCallFrameHeight()', Condition = "Between 2.21-2.74"
            Dim returnValue As Boolean = False
            If Params.Attributes.ReferenceWindow IsNot Nothing Then
                Try
                    ' Same parsing as the frame width case; for example, "IsCallFrameHeight(43.5)"
                    ' passes "43.5".
                    Dim methodName As String = FunctionName.ToUpper.Replace("ISCALLFRAMEHEIGHT(", "")
                    Dim closeBracketIndex As Integer = methodName.IndexOf(")")
                    Dim callFrameVal As String = methodName.Substring(0, closeBracketIndex)
                    returnValue = isCallFrameHeight(callFrameVal, Params.Attributes.ReferenceWindow)
                Catch ex As Exception

                End Try
            End If
            Return returnValue
        End If

        ' Any name containing "IsPosition", in any case and anywhere in it, goes to the positional
        ' handler.
        If InStr(FunctionName, "IsPosition", vbTextCompare) Then
            Return PositionalOperation(FunctionName, Params)
        End If

        ' Order-level names, reached when the window block above did not return. That includes the
        ' case where there was no window at all.
        If Params.Attributes.ReferenceCommon IsNot Nothing Then
            Select Case FunctionName
                Case "IsGlassMouldingShaped"
                    Return IsGlassMouldingShaped(Params.Attributes.ReferenceCommon)
                Case "IsToplitePresent"
                    ' Side panels, lite-cut doors and fixed singles are checked on their own
                    ' window. Every other product type, or no window, is checked on the common.
                    If Params.Attributes.ReferenceWindow Is Nothing Then
                        Return CSSharedFunctions.IsToplitePresent(Params.Attributes.ReferenceCommon)
                    End If
                    Select Case Params.Attributes.ReferenceWindow.ProductType
                        Case ProductTypes.SteelEntryDoorSidePanel, ProductTypes.SteelEntryDoorLiteCut, ProductTypes.SteelEntryDoorPermanentlyFixedSingle
                            Return CSSharedFunctions.IsToplitePresent(Params.Attributes.ReferenceWindow)
                        Case Else
                            Return CSSharedFunctions.IsToplitePresent(Params.Attributes.ReferenceCommon)
                    End Select
                Case "IsXEemboss"
                    Return IsSlabXEemboss(Params.Attributes.ReferenceCommon)
                Case "HasNovatechDesignColl"
                    Return HasNovatechDesignCollectionSlab(Params.Attributes.ReferenceCommon)
                Case "IsAnyWindowPainted"
                    Return IsAnyWindowPainted(Params.Attributes.ReferenceCommon)
                Case "IsAnyWindowStained"
                    Return IsAnyWindowStained(Params.Attributes.ReferenceCommon)
                Case "HasWeldedPVCUnit"
                    Return HasWeldedPVCUnit(Params.Attributes.ReferenceCommon)
            End Select
        End If

        ' Case-sensitive: "ICAP" must appear in capitals. The rest of the name, with "ICAP"
        ' removed, is passed as the instruction condition, for example "ICAP587" passes "587".
        If FunctionName.Contains("ICAP") Then
            Dim strInstructionNumberCondition As String = FunctionName.Replace("ICAP", "")
            Return IsInstructionInCurrentAssembly(Params.Attributes.ReferenceWindow, strInstructionNumberCondition)
        End If

        'examples : A27A32PC=1 or A27A32AC=1
        'meaning : if Attributes 27 or 32 = 1 get part code  
        '          if accessory code with instruction=1 exist if assembly 27 and 32
        If FunctionName.Contains("A") And FunctionName.Contains("P") And FunctionName.Contains("C") Then
            Dim instNum1 As String = String.Empty
            Dim instNum3 As String = String.Empty
            Dim instNum2 As String = String.Empty
            Dim temp As String = FunctionName.Replace("P", "A").Replace("C", "A")
            Dim spliters() As String = temp.Split(New Char() {"A"})
            instNum1 = spliters(1).ToString.Replace("A", "")
            instNum2 = spliters(2).ToString.Replace("A", "")
            instNum3 = spliters(3).ToString.Replace("A", "")
            Return PartCodeContains(Params.Attributes.ReferenceWindow, instNum1, instNum2, instNum3)
        End If

        If FunctionName.Contains("A") And FunctionName.Contains("I") And FunctionName.Contains("C") Then
            Dim instNum1 As String = String.Empty
            Dim instNum3 As String = String.Empty
            Dim instNum2 As String = String.Empty
            Dim temp As String = FunctionName.Replace("I", "A").Replace("C", "A")
            Dim spliters() As String = temp.Split(New Char() {"A"})
            instNum1 = spliters(1).ToString.Replace("A", "")
            instNum2 = spliters(2).ToString.Replace("A", "")
            instNum3 = spliters(3).ToString.Replace("A", "")
            Return AssemblyInstructionContains(Params.Attributes.ReferenceWindow, instNum1, instNum2, instNum3)
        End If

        If FunctionName.Contains("P") And FunctionName.Contains("IA") Then
            Dim instNum1 As String = String.Empty
            Dim instNum2 As String = String.Empty
            ' For "P12IA27", P becomes A and then "IA" becomes A, giving "A12A27". The split
            ' yields "12" and "27". The number after IA is passed first and the number after P
            ' second.
            Dim temp As String = FunctionName.Replace("P", "A").Replace("IA", "A")
            Dim spliters() As String = temp.Split(New Char() {"A"})
            instNum2 = spliters(1).ToString.Replace("A", "")
            instNum1 = spliters(2).ToString.Replace("A", "")
            Return IsPartInAssembly(Params.Attributes.ReferenceWindow, instNum1, instNum2)
        End If

        ' Names no branch returned for are left to the generated base script.
        Return MyBase.CustomCondition(FunctionName, Params)
    End Function
End Class
