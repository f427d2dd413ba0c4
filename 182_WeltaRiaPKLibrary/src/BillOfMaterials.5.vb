' Computes values for bill-of-materials rules on door and window units: part group and material
' cost lookups against the item master database, overall unit extents, call, slab and sidelite
' sizes, grille bar spacing, security bar part codes, whether a unit qualifies for robot or UPAL
' processing, and short slider size codes. The rounded-up measurement functions wrap the raw ones.
' Slab and sidelite sizes build on the call-height and call-width lookups. The robot and UPAL
' checks share the same search over assembly instruction values. Each database lookup opens and
' closes its own connection, and many methods swallow exceptions and fall back to an empty string,
' zero or a default group.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Math

Imports WeltaRia
Imports WeltaRia.DataAccessInterface.ORM
Imports WeltaRia.BusinessServices

Partial Public Class BillOfMaterials
    Inherits GeneratedScript_BillOfMaterials

    ''' <summary>
    ''' Question group name that GetShopBotSecurityBarValue reads the Security Bar answer from.
    ''' </summary>
    Private Const qgHARDWARE As String = "Hardware"

#Region "Trackpoint BOM"
    ''' <summary>
    ''' Looks up the item group name for a part code in the item master tables and reduces it to
    ''' either "HINGE" or "SLIDER". Callers always get one of those two strings, even when the query
    ''' fails or finds nothing.
    ''' </summary>
    Private Function GetTrackpointPartGroup(ByVal PartNumber As String) As String
        Dim PartGroupName As String = ""
        Dim myData As DataSet
        Dim myTable As DataTable
        Dim DBConn As SqlClient.SqlConnection = Nothing

        Try
            Dim sql As String
            sql = "SELECT ItemGroups.Name FROM " & _
                    " ItemMasters INNER JOIN ItemGroups ON ItemMasters.GroupID = ItemGroups.GroupID" & _
                    " where code = @code and ISDeleted = 0"

            ' When the configured connection string contains the marker text, compared
            ' case-insensitively, a fixed connection string replaces it.
            Dim strDBConnection As String = Me.ParadigmPlusAppConfig.CenterpointConnectionString
            If strDBConnection.ToUpper.Contains("WTSTEST") Then
                strDBConnection = "server=10.12.23.22\fenmero;uid=<user id>;pwd=<password>;database=StandardFENMERO"
            End If
            DBConn = New SqlConnection(strDBConnection)
            DBConn.Open()

            Dim cmd As New SqlClient.SqlCommand(sql, DBConn)
            ' The code is passed as a parameter, so it is matched exactly by the equality in the
            ' WHERE clause.
            cmd.Parameters.AddWithValue("@code", PartNumber)
            myData = New DataSet
            myTable = Nothing
            Dim daSumm As New SqlClient.SqlDataAdapter(cmd)
            daSumm.Fill(myData)
            If Not myData Is Nothing AndAlso myData.Tables.Count > 0 Then 'version table is present
                myTable = myData.Tables(0)
            End If

            If Not myTable Is Nothing Then
                ' If several rows match, the last row read wins.
                For Each objRow As DataRow In myTable.Rows
                    PartGroupName = objRow(0).ToString()
                Next
                myTable.Dispose()
            End If

        Catch ex As Exception
        Finally
            ' The connection is closed and disposed only if it reached the Open state. A failure
            ' before Open leaves nothing to clean up.
            If Not DBConn Is Nothing AndAlso DBConn.State = ConnectionState.Open Then
                DBConn.Close()
                DBConn.Dispose()
                DBConn = Nothing
            End If
        End Try
        ' The checks run in order, so the first match decides. A name containing both "HINGE" and
        ' "SLIDER" becomes "HINGE". Because "ALL" is a plain substring test, a name such as "SMALL
        ' PARTS" maps to "SLIDER". An empty name, from no row or a swallowed error, falls to the
        ' final branch and becomes "HINGE".
        If PartGroupName.ToUpper.Contains("HINGE") Then
            PartGroupName = "HINGE"
        ElseIf PartGroupName.ToUpper.Contains("SLIDER") Then
            PartGroupName = "SLIDER"
        ElseIf PartGroupName.ToUpper.Contains("RONA") Then
            PartGroupName = "HINGE"
        ElseIf PartGroupName.ToUpper.Contains("ALL") Then
            PartGroupName = "SLIDER"
        ElseIf PartGroupName.ToUpper.Contains("BROCH") Then
            PartGroupName = "HINGE"
        Else
            PartGroupName = "HINGE"
        End If

        Return PartGroupName
    End Function

    ''' <summary>
    ''' Returns the material cost of a part from the item master table, or 0 when no row matches or
    ''' any error occurs.
    ''' </summary>
    Private Function GetTrackpointPartSTDCost(ByVal partNumber As String) As Double
        Dim partCost As Double = 0
        Dim myData As DataSet
        Dim myTable As DataTable
        Dim DBConn As SqlClient.SqlConnection = Nothing

        Try
            Dim sql As String
            ' LIKE is used instead of equality, so any % or _ characters in partNumber act as SQL
            ' wildcards and can match several items.
            sql = "Select MaterialCost from itemmasters where code like @code and ISDeleted = 0"
            Dim strDBConnection As String = Me.ParadigmPlusAppConfig.CenterpointConnectionString
            If strDBConnection.ToUpper.Contains("WTSTEST") Then
                strDBConnection = "server=10.12.23.22\fenmero;uid=<user id>;pwd=<password>;database=StandardFENMERO"
            End If
            DBConn = New SqlConnection(strDBConnection)
            DBConn.Open()

            Dim cmd As New SqlClient.SqlCommand(sql, DBConn)
            cmd.Parameters.AddWithValue("@code", partNumber)
            myData = New DataSet
            myTable = Nothing
            Dim daSumm As New SqlClient.SqlDataAdapter(cmd)
            daSumm.Fill(myData)
            If Not myData Is Nothing AndAlso myData.Tables.Count > 0 Then 'version table is present
                myTable = myData.Tables(0)
            End If

            If Not myTable Is Nothing Then
                For Each objRow As DataRow In myTable.Rows
                    ' Val only recognises "." as the decimal separator, so a culture-formatted
                    ' value such as "12,5" is rewritten to "12.5" first. Otherwise Val would stop
                    ' at the comma and return 12. With several matching rows, the last one's cost
                    ' is returned.
                    partCost = Val(objRow(0).ToString.Replace(",", "."))
                Next
            End If
            myTable = Nothing

        Catch ex As Exception
        Finally
            If Not DBConn Is Nothing AndAlso DBConn.State = ConnectionState.Open Then
                DBConn.Close()
                DBConn.Dispose()
                DBConn = Nothing
            End If
        End Try
        Return partCost
    End Function

    Private Function EfficientPartUse(ByVal Assembly As NonCS_BillOfMaterials.BOMAssembly, ByVal SizeToUse As Double, ByVal partCode As String, ByVal myCol As Collection, Optional ByVal Wildcard As Char = "_"c) As Boolean
        If Not Assembly Is Nothing Then
            If myCol.Count > 1 Then
            End If
        End If

        Return True
    End Function
#End Region

#Region "Trackpoint functions"
    ''' <summary>
    ''' Splits a pipe-delimited string and returns the field at a zero-based index. For example,
    ''' "a|b|c" with index 1 gives "b". Index 3 is past the end and gives "". A negative index
    ''' throws inside the Try and also yields "".
    ''' </summary>
    Private Function DecodeGlassPricing(ByVal sourcestring As String, ByVal index As Integer) As String
        Dim returnstring As String = ""
        Dim sourceArray() As String = sourcestring.Split("|"c)
        Try
            If index < sourceArray.Length Then returnstring = sourceArray(index)
        Catch ex As Exception
            returnstring = ""
        End Try

        Return returnstring
    End Function

    ''' <summary>
    ''' Reads the "Brickmould Height (tip to tip)" answer from the Frame group of each non-null
    ''' window in every window set. The value from the last window visited is returned. If any
    ''' lookup throws, the loop stops and the value read so far is returned, or 0 if none was read.
    ''' </summary>
    Public Function GetBrickmouldHeightTipToTip(ByVal SourceCommon As MIREVELCommon) As Single
        Dim BMHT2T As Double = 0
        Try
            If Not SourceCommon Is Nothing Then 'the unit or shape exists
                For Each oWS As WindowSet In SourceCommon.WindowSets
                    If Not oWS Is Nothing Then
                        For Each oW As Window In oWS.Windows
                            If Not oW Is Nothing Then
                                'Try to find the window that can set our overall main bucket.
                                BMHT2T = oW.QuestionGroups("Frame").Questions("Brickmould Height (tip to tip)").CurrentFloatValue
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return CSng(BMHT2T)
    End Function

    ''' <summary>
    ''' Rounds the tip-to-tip brickmould height up to the next whole unit. For example, 41.2 becomes
    ''' 42.
    ''' </summary>
    Public Function GetBrickmouldHeightTipToTipRoundedUp(ByVal oCommon As MIREVELCommon) As Single
        Return CSng(System.Math.Ceiling(GetBrickmouldHeightTipToTip(oCommon)))
    End Function

    ''' <summary>
    ''' Chooses a security bar part code from the size found in instruction 632 of the given
    ''' assembly, the window's series and whether the Hardware answer is adjustable. Series not
    ''' listed in the Select Case get an empty string. No return type is declared, so the result is
    ''' typed Object.
    ''' </summary>
    Public Function GetShopBotSecurityBarValue(ByVal ow As Window, ByVal AssemblyID As Integer)
        Dim partCode As String = ""
        Dim tmpSecurityBar As Single = 0
        Dim adjustableSecurityBar As Boolean = False
        ' Val returns 0 for an empty or non-numeric instruction value, which puts a listed series
        ' into the smallest size bracket.
        tmpSecurityBar = Val(GetInstructionValue(ow, AssemblyID, 632))

        Try
            Dim sbar As String = ""
            sbar = GetAnswerBackendName(ow, qgHARDWARE, "Security Bar")
            ' The test is case-sensitive and looks for "ADJUST" anywhere in the backend name. If
            ' the lookup throws, the bar is treated as non-adjustable.
            If sbar.Contains("ADJUST") Then
                adjustableSecurityBar = True
            End If
        Catch ex As Exception

        End Try

        Select Case ow.SeriesID
            ' Each bracket has a fixed and an adjustable part code. For example, series 2 with a
            ' value of 45 falls in [41.8125, 47.125) and gives "[SBH2]", or "[SBH6]" if
            ' adjustable. Values of 47.125 and above give "[SBH4]" or "[SBH8]".
            Case 2, 6, 19, 23, 24
                If tmpSecurityBar < 41.8125 Then
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH1]"
                    Else
                        partCode = "[SBH5]"
                    End If
                ElseIf tmpSecurityBar >= 41.8125 And tmpSecurityBar < 47.125 Then
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH2]"
                    Else
                        partCode = "[SBH6]"
                    End If
                Else
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH4]"
                    Else
                        partCode = "[SBH8]"
                    End If
                End If
            ' These series use slightly lower bracket limits. For example, a value of 41 is
            ' "[SBH2]" here but "[SBH1]" in the series above.
            Case 4, 5, 21, 22
                If tmpSecurityBar < 40.625 Then
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH1]"
                    Else
                        partCode = "[SBH5]"
                    End If
                ElseIf tmpSecurityBar >= 40.625 And tmpSecurityBar < 46.0625 Then
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH2]"
                    Else
                        partCode = "[SBH6]"
                    End If
                Else
                    If Not adjustableSecurityBar Then
                        partCode = "[SBH4]"
                    Else
                        partCode = "[SBH8]"
                    End If
                End If
        End Select

        Return partCode
    End Function

    ''' <summary>
    ''' Returns the vertical extent of the bounding box around all windows of the unit: the highest
    ''' top edge (StartY + Height) minus the lowest StartY. For example, windows spanning 0–40 and
    ''' 40–60 give 60.
    ''' </summary>
    Public Function GetOverallHeight(ByVal oCommon As MIREVELCommon) As Single
        Dim Result As Single
        Dim LowY As Single = System.Single.MaxValue
        Dim HighY As Single = System.Single.MinValue

        If Not oCommon Is Nothing Then
            Dim oWindow As Window
            For Each oWindow In oCommon.Windows
                If oWindow.StartY < LowY Then LowY = oWindow.StartY
                If oWindow.StartY + oWindow.Height > HighY Then HighY = oWindow.StartY + oWindow.Height
            Next
        End If

        ' With no windows, or a Nothing oCommon, the sentinels are never replaced, and
        ' Single.MinValue - Single.MaxValue overflows to negative infinity.
        Result = HighY - LowY

        Return Result
    End Function

    ''' <summary>
    ''' Rounds the overall height up to the next whole unit. The negative-infinity result for an
    ''' empty unit passes through unchanged.
    ''' </summary>
    Public Function GetOverallHeightRoundedUp(ByVal oCommon As MIREVELCommon) As Single
        Return CSng(System.Math.Ceiling(GetOverallHeight(oCommon)))
    End Function

    ''' <summary>
    ''' Horizontal counterpart of GetOverallHeight: the right-most StartX + Width minus the
    ''' left-most StartX, with the same empty-input behaviour.
    ''' </summary>
    Public Function GetOverallwidth(ByVal oCommon As MIREVELCommon) As Single
        Dim Result As Single
        Dim LowX As Single = System.Single.MaxValue
        Dim HighX As Single = System.Single.MinValue

        If Not oCommon Is Nothing Then
            Dim oWindow As Window
            For Each oWindow In oCommon.Windows
                If oWindow.StartX < LowX Then LowX = oWindow.StartX
                If oWindow.StartX + oWindow.Width > HighX Then HighX = oWindow.StartX + oWindow.Width
            Next oWindow
        End If

        Result = HighX - LowX

        Return Result
    End Function

    ''' <summary>
    ''' The Double result of the subtraction is converted to the declared String return type. For
    ''' example, a call height of "80" returns "79.75". A non-numeric call height returns an empty
    ''' string.
    ''' </summary>
    Private Function GetSlabHeight(ByVal Window As AWindow) As String
        ' Try to convert the call height to a double, and subtract 1/4"
        Dim CallHeightWoQuote As String = GetCallHeight(Window)
        Dim CallHeightAsDouble As Double

        ' Double.TryParse uses the current culture, so the accepted decimal separator depends on
        ' the machine's settings.
        If Double.TryParse(CallHeightWoQuote, CallHeightAsDouble) Then
            ' Conversion was successful, return new height
            Return CallHeightAsDouble - 0.25
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same 1/4-inch reduction as GetSlabHeight, but the width comes from GetSlabCallWidth.
    ''' </summary>
    Private Function GetSlabWidth(ByVal Window As AWindow) As String
        ' Try to convert the call width to a double, and subtract 1/4"
        Dim CallWidthWoQuote As String = GetSlabCallWidth(Window)
        Dim CallWidthAsDouble As Double

        If Double.TryParse(CallWidthWoQuote, CallWidthAsDouble) Then
            ' Conversion was successful, return new width
            Return CallWidthAsDouble - 0.25
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Sidelite height follows the same call-height lookup as the slab, including its Custom
    ''' fallback, less 1/4 inch.
    ''' </summary>
    Private Function GetSideliteHeight(ByVal Window As AWindow) As String
        ' Try to convert the call height to a double, and subtract 1/4"
        Dim CallHeightWoQuote As String = GetSideliteCallHeight(Window)
        Dim CallHeightAsDouble As Double

        If Double.TryParse(CallHeightWoQuote, CallHeightAsDouble) Then
            ' Conversion was successful, return new height
            Return CallHeightAsDouble - 0.25
        Else
            Return String.Empty
        End If
    End Function

    Private Function GetSideliteWidth(ByVal Window As AWindow) As String
        ' Try to convert the call width to a double, and subtract 1/4"
        Dim CallWidthWoQuote As String = GetSideliteCallWidth(Window)
        Dim CallWidthAsDouble As Double

        ' A call width mentioning "Decorative" has no numeric value, so a width of 16.75 is
        ' assumed, which yields "16.5".
        If CallWidthWoQuote.Contains("Decorative") Then
            CallWidthWoQuote = "16.75"
        End If

        If Double.TryParse(CallWidthWoQuote, CallWidthAsDouble) Then

            ' Conversion was successful, return new width
            Return CallWidthAsDouble - 0.25
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Delegates to GetCallHeight, so sidelite heights share its Custom and Frame Height fallback.
    ''' </summary>
    Private Function GetSideliteCallHeight(ByVal Window As AWindow) As String
        Return GetCallHeight(Window)
    End Function

    ''' <summary>
    ''' Returns the raw value of the Call Height dimension, without the display-name fallback that
    ''' GetCallHeight applies.
    ''' </summary>
    Public Function GetCallHeightValue(ByVal Window As AWindow) As String
        Return GetWindowDimensionValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Call Height")
    End Function
    ''' <summary>
    ''' Returns the Call Height display text with surrounding double quotes trimmed. Only quotes at
    ''' the ends are removed.
    ''' </summary>
    Public Function GetCallHeight(ByVal Window As AWindow) As String
        ' Retrieve the height answer from the OpeningSize group
        Dim Height As String = String.Empty
        Height = GetWindowDimensionDisplayValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Call Height").Trim(""""c)


        ' If the height is specified as custom, look further
        If Height.Contains("Custom") Then
            Height = GetWindowDimensionDisplayValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Frame Height").Trim(""""c)

            ' If frame height still contains no data, we're in a world of hurt
            If Height.Trim = String.Empty Then
                ' The last fallback uses the raw Frame Height value, which is not quote-trimmed.
                Height = GetWindowDimensionValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Frame Height")
            End If
        End If

        Return Height
    End Function

    ''' <summary>
    ''' Finds the Grille Bar Spacing question and returns its value with an allowance added by door
    ''' type. A grille-pattern subunit reads the question from its pattern. Any other window takes
    ''' the first glass that has the question. An empty string is returned if the question is absent
    ''' or hidden.
    ''' </summary>
    Private Function GetGrilleBarSpacing(ByVal Window As AWindow) As String
        Dim Question As Question = Nothing
        If Window.IsSubUnit = True AndAlso Window.SubUnitType = SubUnitTypes.GRILLEPATTERN Then
            If Not Window.Grillepattern Is Nothing AndAlso Window.Grillepattern.Questions.Count <> 0 Then
                Question = Window.Grillepattern.Questions("Grille Bar Spacing")
            End If
        Else
            For Each GL As Glass In Window.Glass
                Question = GL.Questions("Grille Bar Spacing")
                If Not Question Is Nothing Then Exit For
            Next
        End If

        If Not Question Is Nothing AndAlso Question.Visible Then
            ' Hinge doors are checked before slider doors, so a unit reporting both gets the hinge
            ' allowance. For example, a spacing of 10 becomes 10.5 for a hinge door and 10.625 for
            ' a slider before it is passed to dec2frac with 1/16.
            If IsThisAHingeDoor(Window.ParentCommon) = True Then
                Return dec2frac(Question.CurrentFloatValue + 0.5, 1 / 16).ToString
            ElseIf IsThisASliderDoor(Window.ParentCommon) = True Then
                Return dec2frac(Question.CurrentFloatValue + 0.625, 1 / 16).ToString
            Else
                Return dec2frac(Question.CurrentFloatValue, 1 / 16)
            End If
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Width counterpart of GetCallHeight. InStr with CompareMethod.Text finds "Custom" in any
    ''' letter case before it falls back to Frame Width, and then to its raw value if the display
    ''' text is blank.
    ''' </summary>
    Public Function GetCallWidth(ByVal Window As AWindow) As String
        ' Retrieve the width answer from the OpeningSize group
        Dim Width As String = String.Empty
        Width = GetWindowDimensionDisplayValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Call Width").Trim(""""c)
        ' If the width is specified as custom, look further
        If InStr(Width, "Custom", CompareMethod.Text) > 0 Then
            Width = GetWindowDimensionDisplayValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Frame Width").Trim(""""c)

            ' If frame width still contains no data, we're in a world of hurt
            If Width.Trim = String.Empty Then
                Width = GetWindowDimensionValue(New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(Window), "Frame Width")
            End If
        End If

        Return Width
    End Function

#End Region

#Region "Robot/UPAL Consideration Functions"

    ''' <summary>
    ''' Decides whether a window qualifies for the robot from its call width and height, which are
    ''' read as instructions 635 and 634 of an assembly. Returns False for a Nothing window or when
    ''' either value is missing.
    ''' </summary>
    Private Function GetCanGoOnRobot(ByVal ow As Window) As Boolean
        Dim canGoOnRobot As Boolean = False
        If Not ow Is Nothing Then
            Dim CallHeight As String, CallWidth As String
            Dim invalidState As Boolean = False
            ' When the unit type's backend name equals "Complete Unit", ignoring case, only
            ' assembly 130 is consulted, even if it has no values.
            If Not ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing AndAlso _
               Not ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswer Is Nothing AndAlso _
               ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName.ToUpper = "Complete Unit".ToUpper Then
                invalidState = True
            End If
            CallHeight = ""
            CallWidth = ""
            ' Retrieve the height answer from the OpeningSize group
            Try
                If invalidState Then
                    CallWidth = GetInstructionValue(ow, 130, 635)
                    CallHeight = GetInstructionValue(ow, 130, 634)
                Else
                    ' Otherwise the assemblies are tried in this fixed order. The first one with a
                    ' non-empty width supplies both width and height, so a height is never paired
                    ' with another assembly's width.
                    If GetInstructionValue(ow, 130, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 130, 635)
                        CallHeight = GetInstructionValue(ow, 130, 634)
                    ElseIf GetInstructionValue(ow, 131, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 131, 635)
                        CallHeight = GetInstructionValue(ow, 131, 634)
                    ElseIf GetInstructionValue(ow, 132, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 132, 635)
                        CallHeight = GetInstructionValue(ow, 132, 634)
                    ElseIf GetInstructionValue(ow, 172, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 172, 635)
                        CallHeight = GetInstructionValue(ow, 172, 634)
                    ElseIf GetInstructionValue(ow, 173, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 173, 635)
                        CallHeight = GetInstructionValue(ow, 173, 634)
                    ElseIf GetInstructionValue(ow, 174, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 174, 635)
                        CallHeight = GetInstructionValue(ow, 174, 634)
                    ElseIf GetInstructionValue(ow, 171, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 171, 635)
                        CallHeight = GetInstructionValue(ow, 171, 634)
                    ElseIf GetInstructionValue(ow, 175, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 175, 635)
                        CallHeight = GetInstructionValue(ow, 175, 634)
                    ElseIf GetInstructionValue(ow, 169, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 169, 635)
                        CallHeight = GetInstructionValue(ow, 169, 634)
                    ElseIf GetInstructionValue(ow, 170, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 170, 635)
                        CallHeight = GetInstructionValue(ow, 170, 634)
                    End If
                End If
            Catch ex As Exception

            End Try

            If Not CallWidth = "" And Not CallHeight = "" Then
                ' The robot accepts widths from 71.625 to 73.625 inclusive and heights up to
                ' 43.8125. Commas are turned into dots so Val reads decimals. For example, width
                ' 72 and height 40 qualify.
                If Val(CallWidth.Replace(",", ".")) >= 71.625 And Val(CallWidth.Replace(",", ".")) <= 73.625 And Val(CallHeight.Replace(",", ".")) <= 43.8125 Then
                    canGoOnRobot = True
                End If
            End If

            Select Case ow.SeriesID
                Case 4, 5, 21, 22 'singleswing, singleswing child, stackswing child, stack swing parent
                    ' These series have a lower height limit of 38.375. The same 72 × 40 unit
                    ' qualifies in series 2 but not in series 4.
                    If Val(CallHeight.Replace(",", ".")) > 38.375 Then
                        If canGoOnRobot Then canGoOnRobot = False
                    End If
            End Select
        End If

        Return canGoOnRobot
    End Function

    ''' <summary>
    ''' Decides whether a window goes to UPAL. It uses the same Complete Unit check and assembly
    ''' search as GetCanGoOnRobot, then applies series overrides.
    ''' </summary>
    Private Function GetCanGoOnUPAL(ByVal ow As Window) As Boolean
        Dim canGoOnUPAL As Boolean = False
        If Not ow Is Nothing Then
            Dim CallHeight As String, CallWidth As String
            Dim invalidState As Boolean = False
            If Not ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE) Is Nothing AndAlso _
               Not ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswer Is Nothing AndAlso _
               ow.QuestionGroups(qgUNITTYPE).Questions(qgUNITTYPE).CurrentAnswerBackendName.ToUpper = "Complete Unit".ToUpper Then
                invalidState = True
            End If
            CallHeight = ""
            CallWidth = ""
            ' Retrieve the height answer from the OpeningSize group
            Try
                If invalidState Then
                    CallWidth = GetInstructionValue(ow, 130, 635)
                    CallHeight = GetInstructionValue(ow, 130, 634)
                Else
                    If GetInstructionValue(ow, 130, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 130, 635)
                        CallHeight = GetInstructionValue(ow, 130, 634)
                    ElseIf GetInstructionValue(ow, 131, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 131, 635)
                        CallHeight = GetInstructionValue(ow, 131, 634)
                    ElseIf GetInstructionValue(ow, 132, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 132, 635)
                        CallHeight = GetInstructionValue(ow, 132, 634)
                    ElseIf GetInstructionValue(ow, 172, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 172, 635)
                        CallHeight = GetInstructionValue(ow, 172, 634)
                    ElseIf GetInstructionValue(ow, 173, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 173, 635)
                        CallHeight = GetInstructionValue(ow, 173, 634)
                    ElseIf GetInstructionValue(ow, 174, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 174, 635)
                        CallHeight = GetInstructionValue(ow, 174, 634)
                    ElseIf GetInstructionValue(ow, 171, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 171, 635)
                        CallHeight = GetInstructionValue(ow, 171, 634)
                    ElseIf GetInstructionValue(ow, 175, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 175, 635)
                        CallHeight = GetInstructionValue(ow, 175, 634)
                    ElseIf GetInstructionValue(ow, 169, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 169, 635)
                        CallHeight = GetInstructionValue(ow, 169, 634)
                    ElseIf GetInstructionValue(ow, 170, 635) <> "" Then
                        CallWidth = GetInstructionValue(ow, 170, 635)
                        CallHeight = GetInstructionValue(ow, 170, 634)
                    End If
                End If
            Catch ex As Exception

            End Try

            If Not CallWidth = "" And Not CallHeight = "" Then
                ' A unit qualifies when either dimension lies outside the window the robot size
                ' range covers. That means a width outside 71.625–73.625 or a height outside
                ' 25.9375–38.375. For example, 72 × 30 gives False, while 72 × 40 or 60 × 30 gives
                ' True. The two checks are not exclusive: 72 × 40 in series 2 passes both.
                If Val(CallWidth.Replace(",", ".")) < 71.625 Or _
                        Val(CallWidth.Replace(",", ".")) > 73.625 Or _
                        Val(CallHeight.Replace(",", ".")) < 25.9375 Or _
                        Val(CallHeight.Replace(",", ".")) > 38.375 Then
                    canGoOnUPAL = True
                End If
            End If
        End If

        If Not ow Is Nothing Then
            ' Series overrides are applied last, so they win over the size test in both
            ' directions.
            Select Case ow.SeriesID
                Case 2, 19, 23, 24   ' quad doors
                    canGoOnUPAL = True
                Case 1, 18  ' trimline
                    canGoOnUPAL = False
            End Select
        End If

        Return canGoOnUPAL
    End Function

    ''' <summary>
    ''' Builds a short width code from the Call Width display name after removing apostrophes,
    ''' double quotes and spaces. If a "(" remains, the text before it is kept. Otherwise only the
    ''' first character is kept. For example, a stripped "6(71.5)" gives "6". Returns "" when the
    ''' dimension or its answer is missing.
    ''' </summary>
    Private Function SliderGetCallWidthCode(ByVal oW As Window) As String
        Dim widthcode As String = ""
        If Not oW Is Nothing AndAlso Not oW.Dimensions("Call Width") Is Nothing AndAlso Not oW.Dimensions("Call Width").CurrentAnswer Is Nothing Then
            widthcode = oW.Dimensions("Call Width").CurrentAnswer.DisplayName.Replace("'", "").Replace("""", "").Replace(" ", "")
            If widthcode.Contains("(") Then
                widthcode = Left(widthcode, widthcode.IndexOf("("))
            Else
                widthcode = Left(widthcode, 1)
            End If

        End If
        Return widthcode
    End Function

    ''' <summary>
    ''' Uses the unstripped display name. If a comma appears after the first character, the text
    ''' before it is kept and ")" is appended, so "AB(12,5" becomes "AB(12)". Otherwise the first
    ''' two characters are kept. A one-character result is padded with "0", so "5" becomes "50".
    ''' </summary>
    Private Function SliderGetCallWidthShort(ByVal oW As Window) As String
        Dim widthcode As String = ""
        If Not oW Is Nothing AndAlso Not oW.Dimensions("Call Width") Is Nothing AndAlso Not oW.Dimensions("Call Width").CurrentAnswer Is Nothing Then
            widthcode = oW.Dimensions("Call Width").CurrentAnswer.DisplayName
            Dim commaPosition As Integer = 0

            commaPosition = widthcode.IndexOf(",")
            If commaPosition > 0 Then

                widthcode = widthcode.Substring(0, commaPosition) + ")"
            Else
                widthcode = Left(widthcode, 2)
            End If
            If widthcode.Length = 1 Then
                widthcode = widthcode & "0"
            End If
        End If

        Return widthcode
    End Function

    ''' <summary>
    ''' Builds a two-character height code from the stripped Call Height display name, taking the
    ''' text before any "(". For example, a stripped "68" gives "68", and a single character is
    ''' padded with "0".
    ''' </summary>
    Private Function SliderGetCallHeightCode(ByVal oW As Window) As String
        Dim heightcode As String = ""
        If Not oW Is Nothing AndAlso Not oW.Dimensions("Call Height") Is Nothing AndAlso Not oW.Dimensions("Call Height").CurrentAnswer Is Nothing Then
            heightcode = oW.Dimensions("Call Height").CurrentAnswer.DisplayName.Replace("'", "").Replace("""", "").Replace(" ", "")
            Dim bracketPosition As Integer = 0

            bracketPosition = heightcode.IndexOf("(")
            If bracketPosition > 0 Then

                heightcode = Left(heightcode.Substring(0, bracketPosition).Replace("(", "0"), 2)
            Else
                heightcode = Left(heightcode, 2)
            End If
            If heightcode.Length = 1 Then
                heightcode = heightcode & "0"
            End If
            ' For these series, a call height whose float value is exactly 81.5 always maps to
            ' "61", overriding the code derived from the display name.
            Select Case oW.SeriesID
                Case 21, 22, 23, 24  'stackswing
                    If oW.Dimensions("Call Height").CurrentAnswer.FloatValue = 81.5 Then
                        heightcode = "61"
                    End If
            End Select

        End If

        Return heightcode
    End Function


#End Region


End Class
