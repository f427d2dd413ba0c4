' Builds the initial tree of subunit windows for a windowset, a single window or a window group,
' and decides how many subunits of each type there are and what each one is called. Each
' CreateInitialSubUnits overload first checks a legacy gate and then gets the subunit types to
' create. For each type it asks a GetSubUnitNames variant for a list of names, fetches one
' template window from DataAccess, and turns that window into one subunit per name. It then
' recurses into each new subunit through the window overload. The naming functions read question
' answers on the window (intermediate rail and stile counts, panel type, panel configuration,
' crossbuck split and rail configuration) to choose the names. They also report through the ByRef
' ShownSeparate flag whether the subunit is drawn separately.
Partial Public Class NonCS_WindowsetInitialSetup
    Inherits VSAPKLibrary
#Region "Initial Setup"
#Region "GetSubUnitNames Step"

    ''' <summary>
    ''' Returns Nothing, not an empty array, when SUType is anything but Panel, when the main window
    ''' has no glass definition, when that definition is not a glass object, or when there is no
    ''' slab glass offset group. CreateInitialSubUnits treats Nothing and an empty array the same
    ''' way.
    ''' </summary>
    Private Function GetSubunitNamesED(ByRef windowset As AWindowset, ByRef window As AWindow, ByRef SUType As SubUnitTypes, ByRef ShownSeparate As Boolean) As String()
        ' This variant never clears the flag, so every glass subunit it names is shown separately.
        ShownSeparate = True
        Dim strNames() As String = Nothing

        Select Case SUType
            Case SubUnitTypes.Panel
                'get all info from the entry door glass definition
                Dim defEntryDoorGlassDefinition As EntryDoorGlassDefinition
                ' The glass definition and the offset group are both looked up from the main
                ' window found from this window, not from the window itself.
                Dim wndEntryDoorMainWindow As AWindow

                Dim iNumberOfSlabs As Integer
                Dim iTotalNumberOfSlabs As Integer

                'get all objects
                wndEntryDoorMainWindow = SharedLibrary.GetMainWindow(window)
                defEntryDoorGlassDefinition = window.DataAccess.GetEntryDoorGlassDefinition(wndEntryDoorMainWindow)
                If Not defEntryDoorGlassDefinition Is Nothing Then
                    If defEntryDoorGlassDefinition.GlassObject = True Then

                        'Get the Glass Top and bottom offset
                        Dim groupEntryDoorGlassOffset As EntryDoorSlabGlassOffsetGroup
                        groupEntryDoorGlassOffset = window.DataAccess.GetEntryDoorSlabGlassOffsetGroup(wndEntryDoorMainWindow)
                        If Not groupEntryDoorGlassOffset Is Nothing Then

                            'determine the total number of slabs
                            iNumberOfSlabs = 1
                            ' One slab is assumed unless the window's own subunit type is
                            ' NotSpecified. Only in that case is the slab count asked from the
                            ' drawing library through SetEntryDoorSlabCount.
                            Select Case window.SubUnitType
                                Case SubUnitTypes.NotSpecified
                                    iNumberOfSlabs = SetEntryDoorSlabCount(wndEntryDoorMainWindow)
                            End Select

                            'get the total number of offset objects
                            iTotalNumberOfSlabs = groupEntryDoorGlassOffset.Offsets.Count * iNumberOfSlabs

                            ' If the offset group is empty, the total is 0 and ReDim strNames(-1)
                            ' makes a zero-length array, so the loop below never runs and an empty
                            ' array is returned.
                            ReDim strNames(iTotalNumberOfSlabs - 1)
                            For iCount As Integer = 1 To iTotalNumberOfSlabs
                                ' Names are numbered from 1, so the example above gives "Glass 1"
                                ' through "Glass 6" across all slabs with no per-slab grouping.
                                strNames(iCount - 1) = "Glass " & iCount.ToString
                            Next
                        End If

                    End If
                End If

        End Select

        Return strNames
    End Function
    ''' <summary>
    ''' Gets the slab count by running the SetEntryDoorSlabCount function of the WindowDrawing class
    ''' through the window's library object. The window and a fresh DrawingInformation carrying only
    ''' the window's product type are passed as the two arguments.
    ''' </summary>
    Private Function SetEntryDoorSlabCount(ByVal window As AWindow) As Integer
        Dim args(1) As Object
        Dim wdDrawingInfo As DrawingInformation
        wdDrawingInfo = New DrawingInformation
        wdDrawingInfo.ProductType = window.ProductType
        args(0) = window
        args(1) = wdDrawingInfo
        ' The Object result is converted with CInt, so a Nothing result gives 0, and a non-numeric
        ' result raises an exception here.
        Return CInt(window.LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", _
                                                              "SetEntryDoorSlabCount", args))

    End Function

    ''' <summary>
    ''' Windowset-level naming used by the windowset overload of CreateInitialSubUnits. Only the
    ''' four rack door products and Garden can produce names. Every other product returns an empty
    ''' array, so no windowset subunits are made for it.
    ''' </summary>
    Overridable Function GetSubUnitNames(ByRef windowset As AWindowset, ByRef SUType As SubUnitTypes, ByRef ShownSeparate As Boolean) As String()
        ' The flag is set to True before any branch, so every caller that uses this overload sees
        ' True.
        ShownSeparate = True
        Select Case windowset.ProductType
            Case ProductTypes.SingleRackDoor, ProductTypes.DoubleRackDoor, ProductTypes.TripleRackDoor, _
                  ProductTypes.QuadrupleRackDoor, ProductTypes.Garden
                Return StileRailGetSubUnitNames(windowset, SUType, ShownSeparate)
            Case Else
                Return New String() {}  'not a breakout product

        End Select
    End Function
    ''' <summary>
    ''' Only the DoorSystem type gives a name, so a rack door or garden windowset gets exactly one
    ''' "Door System" subunit and nothing else at this level. ShownSeparate is left as the caller
    ''' set it.
    ''' </summary>
    Protected Function StileRailGetSubUnitNames(ByRef windowset As AWindowset, ByRef SUType As SubUnitTypes, ByRef ShownSeparate As Boolean) As String()
        Select Case SUType
            Case SubUnitTypes.DoorSystem
                Dim strNames(0) As String
                strNames(0) = "Door System"
                Return strNames
            Case Else
                Dim strNames() As String = {}
                Return strNames

        End Select
    End Function

    ''' <summary>
    ''' Window-group naming always returns an empty array and leaves ShownSeparate untouched, so the
    ''' window-group overload of CreateInitialSubUnits creates nothing unless a derived class
    ''' overrides this.
    ''' </summary>
    Overridable Function GetSubUnitNames(ByRef SourceWindowGroup As AWindowGroup, _
                                      ByRef SUType As SubUnitTypes, _
                                      ByRef ShownSeparate As Boolean) As String()
        'this function will return all names for the subunits
        Return New String() {}  'not a breakout product

    End Function
    ''' <summary>
    ''' Stile-and-rail naming. The result depends on the requested SUType together with the
    ''' SubUnitType of the window that will own the new subunits. Any pair not matched below falls
    ''' through to the empty array at the end. ShownSeparate starts True and only the panel and wood
    ''' panel branches clear it.
    ''' </summary>
    Protected Overridable Function GetSubUnitNamesSR(ByRef windowset As AWindowset, ByRef window As AWindow, ByRef SUType As SubUnitTypes, ByRef ShownSeparate As Boolean) As String()
        ShownSeparate = True
        Select Case SUType
            Case SubUnitTypes.Slab
                '***************************************************
                'this looks upwards at the window group level to get the product type to determine
                'the number of sliding panels. The reason why it looks in the window group is
                'because one instances of a single rack door may only contain a opening_ed subunit.
                'However some units can have multiple instances such as double rack doors. this
                'forces the other opening_ed subunit to look upwards to the group to get its 
                'product type to determine the number of sliding panels
                Select Case window.ProductType
                    ' The slab count follows the window's product type: one slab for single rack
                    ' and garden, two for double, three for triple and four for quadruple. Names
                    ' run left to right.
                    Case ProductTypes.SingleRackDoor, ProductTypes.Garden
                        Dim strNames(0) As String
                        strNames(0) = "Slab"
                        Return strNames
                    Case ProductTypes.DoubleRackDoor
                        Dim strNames(1) As String
                        strNames(0) = "Left Slab"
                        strNames(1) = "Right Slab"
                        Return strNames
                    Case ProductTypes.TripleRackDoor
                        Dim strNames(2) As String
                        strNames(0) = "Left Slab"
                        strNames(1) = "Center Slab"
                        strNames(2) = "Right Slab"
                        Return strNames
                    Case ProductTypes.QuadrupleRackDoor
                        Dim strNames(3) As String
                        strNames(0) = "Left Slab"
                        strNames(1) = "Left Center Slab"
                        strNames(2) = "Right Center Slab"
                        strNames(3) = "Right Slab"
                        Return strNames
                    ' Any other product type drops out of this Select and reaches the final empty
                    ' array.
                    Case Else
                        'non breakout product
                End Select
            ' Side stiles are only named when the owning window is a Slab, which gives a left and
            ' a right stile. Under any other owner nothing is returned.
            Case SubUnitTypes.SideStile
                Select Case window.SubUnitType
                    Case SubUnitTypes.Slab
                        Dim strNames(1) As String
                        strNames(0) = "Left Stile"
                        strNames(1) = "Right Stile"
                        Return strNames
                End Select

                'create any intermediate vertical stiles
            Case SubUnitTypes.IntermediateVerticalStile
                ' Intermediate stile subunits are listed only under a Frame that has no
                ' intermediate rails. For example, 2 stiles and 0 rails give "Intermediate Stile
                ' 1" and "Intermediate Stile 2", while 2 stiles and 1 rail give an empty result.
                Select Case window.SubUnitType
                    Case SubUnitTypes.Frame
                        Dim iNumberIntermediateStiles As Integer
                        Dim iNumberIntermediateRails As Integer

                        iNumberIntermediateStiles = GetNumberIntermediateStiles(window)
                        'actual number only exists if there are no intermediate rails
                        If iNumberIntermediateStiles > 0 Then
                            iNumberIntermediateRails = GetNumberIntermediateRails(window)
                            If iNumberIntermediateRails = 0 Then

                                Dim strNames(iNumberIntermediateStiles - 1) As String
                                For iCount As Integer = 0 To iNumberIntermediateStiles - 1
                                    strNames(iCount) = "Intermediate Stile " & (iCount + 1).ToString
                                Next
                                Return strNames
                            End If
                        End If
                End Select

            ' A Slab owner always gets exactly two rail units, sill first and head second.
            Case SubUnitTypes.RailUnit
                Select Case window.SubUnitType
                    Case SubUnitTypes.Slab
                        Dim strNames(1) As String
                        strNames(0) = "Sill Rail"
                        strNames(1) = "Head Rail"
                        Return strNames
                End Select
            ' Unlike stiles, intermediate rails are not gated by the stile count. For example, 3
            ' rails give "Intermediate Rail 1" through "Intermediate Rail 3" under a Frame.
            Case SubUnitTypes.IntermediateHorizontalRail
                Select Case window.SubUnitType
                    Case SubUnitTypes.Frame
                        Dim iNumberIntermediateRails As Integer
                        iNumberIntermediateRails = GetNumberIntermediateRails(window)
                        If iNumberIntermediateRails > 0 Then
                            Dim strNames(iNumberIntermediateRails - 1) As String
                            For iCount As Integer = 0 To iNumberIntermediateRails - 1
                                strNames(iCount) = "Intermediate Rail " & (iCount + 1).ToString
                            Next
                            Return strNames
                        End If

                End Select
            ' Continuous rails are named only under a DoorSystem owner. The count comes solely
            ' from the custom count question.
            Case SubUnitTypes.ContinuousRails
                Select Case window.SubUnitType
                    Case SubUnitTypes.DoorSystem
                        'Gets the number of Continuous rails and creates the number of subunits for storing values
                        ' and graphic information
                        Dim iNumberContinuousRails As Integer = 0
                        Dim qCeilingQuestion = window.QuestionGroups.FindQuestion("Custom Continuous Rail Count")
                        If Not IsNothing(qCeilingQuestion) Then
                            ' CInt rounds half to even, so an answer of 2.5 gives 2 rails. A
                            ' missing question leaves the count at 0, and 0 or a negative value
                            ' gives the empty result.
                            iNumberContinuousRails = CInt(qCeilingQuestion.CurrentFloatValue)
                        End If
                        If iNumberContinuousRails > 0 Then
                            Dim lstStrNames As New List(Of String)
                            For iCount As Integer = 0 To iNumberContinuousRails - 1
                                lstStrNames.Add("Continuous Rail " & (iCount + 1).ToString())
                            Next
                            Return lstStrNames.ToArray()
                        End If
                End Select

            ' The Frame type names the openings inside the owner. A Slab owner gets a single
            ' "Opening". A Frame owner is split into rows or columns by its intermediate members.
            Case SubUnitTypes.Frame
                Select Case window.SubUnitType
                    Case SubUnitTypes.Slab
                        Dim strNames(0) As String
                        strNames(0) = "Opening"
                        Return strNames
                    ' Rails take precedence over stiles. For example, 0 rails and 2 stiles give
                    ' Column 1 to Column 3, while 2 rails give Row 1 to Row 3 whatever the stile
                    ' count is.
                    Case SubUnitTypes.Frame
                        Dim iNumberIntermediateRails As Integer
                        Dim iNumberIntermediateStiles As Integer
                        Dim iNumberOfRows As Integer
                        Dim iNumberOfColumns As Integer
                        'do rows. rows occur top to bottom. therefore start at the top of the window

                        'this is used to determine the rows and columns for a Multicell product. This is done
                        'by selecting the number of rows and/or columns and creating the total number of cells
                        'based on the number of rows and columns selected.

                        iNumberIntermediateRails = GetNumberIntermediateRails(window)
                        'there can only be either rails or stiles. if there are intermediate
                        'rails exit
                        If iNumberIntermediateRails = 0 Then
                            iNumberIntermediateStiles = GetNumberIntermediateStiles(window)
                            If iNumberIntermediateStiles = 0 Then
                                ' With no rails and no stiles the frame is not split. Exit Select
                                ' leaves the inner Select, and the method then returns the empty
                                ' array at the end.
                                Exit Select
                            End If

                            'this will automatically create the required number of columns
                            iNumberOfColumns = iNumberIntermediateStiles + 1

                            Dim strNames(iNumberOfColumns - 1) As String
                            For iCount As Integer = 0 To iNumberOfColumns - 1
                                strNames(iCount) = "Column " & (iCount + 1).ToString
                            Next
                            Return strNames
                        Else
                            'auto increment number of rows
                            iNumberOfRows = iNumberIntermediateRails + 1

                            'create the new rows subunit space
                            Dim strNames(iNumberOfRows - 1) As String
                            For iCount As Integer = 0 To iNumberOfRows - 1
                                strNames(iCount) = "Row " & (iCount + 1).ToString
                            Next
                            Return strNames
                        End If
                End Select

            ' The Panel type names glass infills. Which infill applies depends on whether the
            ' owner is a plain Frame, a special-configuration WoodPanel or a bullet-style
            ' intermediate rail.
            Case SubUnitTypes.Panel
                Select Case window.SubUnitType
                    Case SubUnitTypes.Frame
                        'get the current drawn answer: glass, wood, etc.
                        'if panel is glass, lock down the answer.
                        ShownSeparate = False
                        ' Glass is named only when the frame has no intermediate rails or stiles
                        ' and its Panel Type answer is exactly "Glass".
                        If StileRailPanelIsGlass(window) Then
                            'valid to lock down glass
                            Dim strNames(0) As String
                            strNames(0) = "Glass"
                            Return strNames
                        End If
                    Case SubUnitTypes.WoodPanel
                        'Stile and Rail definitions have many times, a middle panel that is surrounded by rails and stiles
                        ' That panel would be the parent of this subunit
                        Select Case GetSRSpecialPanelType(window)
                            Case SpecialConfigurationParametric.StandardSpecialTypes.CircleInset
                                ShownSeparate = False
                                Dim strNames(0) As String
                                strNames(0) = "Glass"
                                Return strNames
                            ' For Cross Buck, glass is the default. The pieces count as glass when
                            ' the Sub Panel Type question is missing, unanswered or answered
                            ' "Glass". This is the exact complement of the wood test in the
                            ' WoodPanel branch, so only one of the two types gets names.
                            Case SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
                                Dim qSubPanelQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                If IsNothing(qSubPanelQuestion) OrElse IsNothing(qSubPanelQuestion.CurrentAnswer) OrElse qSubPanelQuestion.CurrentAnswer.BackendName = "Glass" Then
                                    ShownSeparate = True
                                    Dim qSplitStyle As Question = window.QuestionGroups.FindQuestion("Crossbuck Split")
                                    ' The two single-rail splits each give two triangular pieces.
                                    ' Any other split answer gives four pieces. If the split
                                    ' question is missing or unanswered, control skips to the same
                                    ' four names below.
                                    If Not IsNothing(qSplitStyle) AndAlso Not IsNothing(qSplitStyle.CurrentAnswerBackendName) Then
                                        If qSplitStyle.CurrentAnswerBackendName = "Bottom Left to Top Right Rail Only" Then
                                            Dim strPieceNames(1) As String
                                            strPieceNames(0) = "Bottom Right Glass"
                                            strPieceNames(1) = "Top Left Glass"
                                            Return strPieceNames
                                        ElseIf qSplitStyle.CurrentAnswerBackendName = "Top Left to Bottom Right Rail Only" Then
                                            Dim strPieceNames(1) As String
                                            strPieceNames(0) = "Bottom Left Glass"
                                            strPieceNames(1) = "Top Right Glass"
                                            Return strPieceNames
                                        Else
                                            Dim strPieceNames(3) As String
                                            strPieceNames(0) = "Lower Glass"
                                            strPieceNames(1) = "Left Glass"
                                            strPieceNames(2) = "Right Glass"
                                            strPieceNames(3) = "Upper Glass"
                                            Return strPieceNames
                                        End If
                                    End If
                                    Dim strNames(3) As String
                                    strNames(0) = "Lower Glass"
                                    strNames(1) = "Left Glass"
                                    strNames(2) = "Right Glass"
                                    strNames(3) = "Upper Glass"
                                    Return strNames
                                End If
                            ' Three Bottom Two Top uses the same glass-by-default test as Cross
                            ' Buck and gives eight pieces, listed bottom row first and top row
                            ' last.
                            Case SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop
                                Dim qSubPanelQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                If IsNothing(qSubPanelQuestion) OrElse IsNothing(qSubPanelQuestion.CurrentAnswer) OrElse qSubPanelQuestion.CurrentAnswer.BackendName = "Glass" Then
                                    ShownSeparate = True
                                    Dim strNames(7) As String
                                    strNames(0) = "Bottom Left Glass"
                                    strNames(1) = "Bottom Center Glass"
                                    strNames(2) = "Bottom Right Glass"
                                    strNames(3) = "Center Left Glass"
                                    strNames(4) = "Center Glass"
                                    strNames(5) = "Center Right Glass"
                                    strNames(6) = "Top Left Glass"
                                    strNames(7) = "Top Right Glass"
                                    Return strNames
                                End If
                            ' Clipped Corners needs an explicit "Glass" answer, unlike the two
                            ' cases above, so a missing or unanswered Sub Panel Type gives no
                            ' glass here. The single inside panel is not shown separately.
                            Case SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners
                                Dim qSubPanelQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                If Not IsNothing(qSubPanelQuestion) AndAlso Not IsNothing(qSubPanelQuestion.CurrentAnswer) AndAlso qSubPanelQuestion.CurrentAnswer.BackendName = "Glass" Then
                                    ShownSeparate = False
                                    Dim strNames(0) As String
                                    strNames(0) = "Inside Glass Panel"
                                    Return strNames
                                End If
                        End Select
                    ' Under an intermediate rail, glass is named only for a Bullet or Diamond
                    ' Bullet rail configuration whose panel type counts as glass. That test
                    ' defaults to glass when no panel type is answered.
                    Case SubUnitTypes.IntermediateHorizontalRail
                        If IntermediateRailHasRailConfiguration(window) AndAlso IntermediateRailConfigurationIsGlass(window) Then
                            ShownSeparate = False
                            Dim strNames(0) As String
                            strNames(0) = "Glass"
                            Return strNames
                        End If

                End Select
            ' The WoodPanel type mirrors the Panel branch. Each owner case uses the opposite test,
            ' so a given panel gets either glass or wood names.
            Case SubUnitTypes.WoodPanel
                Select Case window.SubUnitType
                    Case SubUnitTypes.Frame
                        ShownSeparate = False
                        ' A plain Frame with no intermediate members counts as wood unless Panel
                        ' Type is answered "Glass". An unanswered or missing question therefore
                        ' gives a wood panel.
                        If StileRailPanelIsWood(window) Then
                            Dim strNames(0) As String
                            strNames(0) = "Wood Panel"
                            Return strNames
                        End If
                    Case SubUnitTypes.WoodPanel
                        Select Case GetSRSpecialPanelType(window)
                            Case SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
                                Dim qSubPanelQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                ' Wood pieces need an explicit answer other than "Glass", which is
                                ' the complement of the glass Cross Buck test above.
                                If Not IsNothing(qSubPanelQuestion) AndAlso Not IsNothing(qSubPanelQuestion.CurrentAnswer) AndAlso qSubPanelQuestion.CurrentAnswer.BackendName <> "Glass" Then
                                    ShownSeparate = True
                                    Dim qSplitStyle As Question = window.QuestionGroups.FindQuestion("Crossbuck Split")
                                    If Not IsNothing(qSplitStyle) AndAlso Not IsNothing(qSplitStyle.CurrentAnswerBackendName) Then
                                        If qSplitStyle.CurrentAnswer.BackendName = "Bottom Left to Top Right Rail Only" Then
                                            Dim strPieceNames(1) As String
                                            strPieceNames(0) = "Bottom Right Wood Panel"
                                            strPieceNames(1) = "Top Left Wood Panel"
                                            Return strPieceNames
                                        ElseIf qSplitStyle.CurrentAnswer.BackendName = "Top Left to Bottom Right Rail Only" Then
                                            Dim strPieceNames(1) As String
                                            strPieceNames(0) = "Bottom Left Wood Panel"
                                            strPieceNames(1) = "Top Right Wood Panel"
                                            Return strPieceNames
                                        Else
                                            Dim strPieceNames(3) As String
                                            strPieceNames(0) = "Bottom Wood Panel"
                                            strPieceNames(1) = "Left Wood Panel"
                                            strPieceNames(2) = "Right Wood Panel"
                                            strPieceNames(3) = "Top Wood Panel"
                                            Return strPieceNames
                                        End If
                                    End If
                                    Dim strNames(3) As String
                                    strNames(0) = "Bottom Wood Panel"
                                    strNames(1) = "Left Wood Panel"
                                    strNames(2) = "Right Wood Panel"
                                    strNames(3) = "Top Wood Panel"
                                    Return strNames
                                End If
                            Case SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop
                                Dim qSubPanelQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                ' This condition parses as (BackendName = "Glass") = False, so it
                                ' is the same explicit non-glass test used for Cross Buck.
                                If Not IsNothing(qSubPanelQuestion) AndAlso Not IsNothing(qSubPanelQuestion.CurrentAnswer) AndAlso qSubPanelQuestion.CurrentAnswer.BackendName = "Glass" = False Then
                                    ShownSeparate = True
                                    Dim strNames(7) As String
                                    strNames(0) = "Bottom Left Wood Panel"
                                    strNames(1) = "Bottom Center Wood Panel"
                                    strNames(2) = "Bottom Right Wood Panel"
                                    strNames(3) = "Center Left Wood Panel"
                                    strNames(4) = "Center Wood Panel"
                                    strNames(5) = "Center Right Wood Panel"
                                    strNames(6) = "Top Left Wood Panel"
                                    strNames(7) = "Top Right Wood Panel"
                                    Return strNames
                                End If
                            Case SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners
                                ' Clipped Corners returns through the list, so the result is an
                                ' empty array, not the final fall-through, when the answer is
                                ' missing or "Glass". A missing answer therefore gives neither
                                ' glass nor wood.
                                Dim lstWindows As New List(Of String)
                                Dim qPanelTypeQuestion As Question = window.QuestionGroups.FindQuestion("Sub Panel Type")
                                If Not IsNothing(qPanelTypeQuestion) AndAlso Not IsNothing(qPanelTypeQuestion.CurrentAnswer) AndAlso qPanelTypeQuestion.CurrentAnswer.BackendName <> "Glass" Then
                                    ShownSeparate = False
                                    lstWindows.Add("Inside Wood Panel")
                                End If
                                Return lstWindows.ToArray()
                            ' Circle Inset has no wood subunit; its only infill is the glass named
                            ' in the Panel branch.
                            Case SpecialConfigurationParametric.StandardSpecialTypes.CircleInset
                                'Use Previously defined nothing case
                        End Select
                    Case SubUnitTypes.IntermediateHorizontalRail
                        ' Wood is named for a Bullet or Diamond Bullet rail only when the rail
                        ' panel type is answered with something other than "Glass" that is not a
                        ' blank answer.
                        If IntermediateRailHasRailConfiguration(window) AndAlso Not IntermediateRailConfigurationIsGlass(window) Then
                            ShownSeparate = False
                            Dim strNames(0) As String
                            strNames(0) = "Wood Panel"
                            Return strNames
                        End If
                End Select
        End Select

        ' Reached by every type and owner pair that did not return above, including the Exit
        ' Select case for an unsplit frame.
        Return New String() {}  'not a breakout product

    End Function
    ''' <summary>
    ''' Returns True only when the Rail Configuration Type answer is "Bullet" or "Diamond Bullet". A
    ''' Nothing window, a missing question or no answer gives False.
    ''' </summary>
    Protected Overridable Function IntermediateRailHasRailConfiguration(ByVal window As AWindow) As Boolean
        'Determines if there is a rail configuration selection.  If there is, then the panel subunit could be created
        If Not IsNothing(window) Then
            Dim qRailType As Question = window.QuestionGroups.FindQuestion("Rail Configuration Type")
            If Not IsNothing(qRailType) AndAlso Not IsNothing(qRailType.CurrentAnswer) Then
                Select Case qRailType.CurrentAnswerBackendName
                    Case "Bullet", "Diamond Bullet"
                        Return True
                End Select
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Glass is the default here: True for a Nothing window, a missing question, no current answer,
    ''' a blank answer or a "Glass" answer. False is returned only for a non-blank answer other than
    ''' "Glass".
    ''' </summary>
    Protected Overridable Function IntermediateRailConfigurationIsGlass(ByVal window As AWindow) As Boolean
        If Not IsNothing(window) Then
            Dim qPanelType As Question = window.QuestionGroups.FindQuestion("Rail Configuration Panel Type")
            If Not IsNothing(qPanelType) AndAlso Not IsNothing(qPanelType.CurrentAnswer) Then
                If qPanelType.CurrentAnswerBackendName <> "Glass" AndAlso qPanelType.CurrentAnswer.IsBlankAnswer() = False Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The function name is used as its result variable, starting at False. It becomes True only
    ''' for a frame with zero intermediate rails and zero stiles whose Panel Type answer is "Glass".
    ''' Both counts are always read, because And does not short-circuit.
    ''' </summary>
    Protected Overridable Function StileRailPanelIsGlass(ByVal window As AWindow) As Boolean
        Dim iNumberIntermediateRails As Integer
        Dim iNumberIntermediateStiles As Integer

        StileRailPanelIsGlass = False
        iNumberIntermediateRails = GetNumberIntermediateRails(window)
        iNumberIntermediateStiles = GetNumberIntermediateStiles(window)
        If iNumberIntermediateRails = 0 And iNumberIntermediateStiles = 0 Then
            'see if a "Panel Type" is defined
            Dim qPanelTypeQuestion As Question = window.QuestionGroups.FindQuestion("Panel Type")
            If Not IsNothing(qPanelTypeQuestion) Then
                If Not IsNothing(qPanelTypeQuestion.CurrentAnswer) Then
                    StileRailPanelIsGlass = (qPanelTypeQuestion.CurrentAnswer.BackendName = "Glass")
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' The result starts at False, is set to True once the frame has no intermediate members, and
    ''' is then narrowed by the Panel Type answer. As a result, a missing question or answer leaves
    ''' the panel counted as wood.
    ''' </summary>
    Protected Overridable Function StileRailPanelIsWood(ByVal window As AWindow) As Boolean
        Dim iNumberIntermediateRails As Integer
        Dim iNumberIntermediateStiles As Integer

        StileRailPanelIsWood = False
        iNumberIntermediateRails = GetNumberIntermediateRails(window)
        iNumberIntermediateStiles = GetNumberIntermediateStiles(window)
        If iNumberIntermediateRails = 0 And iNumberIntermediateStiles = 0 Then
            StileRailPanelIsWood = True
            'see if a "Panel Type" is defined
            Dim qPanelTypeQuestion As Question = window.QuestionGroups.FindQuestion("Panel Type")
            If Not IsNothing(qPanelTypeQuestion) Then
                If Not IsNothing(qPanelTypeQuestion.CurrentAnswer) Then
                    StileRailPanelIsWood = (qPanelTypeQuestion.CurrentAnswer.BackendName <> "Glass")
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Returns NotSet unless the window has a parent whose type is Frame and the window's own Panel
    ''' Configuration answer matches one of four names. The window itself must not be Nothing,
    ''' because its ParentWindow is read without a check.
    ''' </summary>
    Overridable Function GetSRSpecialPanelType(ByVal window As AWindow) As SpecialConfigurationParametric.StandardSpecialTypes
        'This function determines which special panel configuration the opening has.
        GetSRSpecialPanelType = SpecialConfigurationParametric.StandardSpecialTypes.NotSet
        If Not window.ParentWindow Is Nothing Then
            If window.ParentWindow.SubUnitType = SubUnitTypes.Frame Then
                Dim qCurrentPanelConfig As Question = window.QuestionGroups.FindQuestion("Panel Configuration")
                If Not IsNothing(qCurrentPanelConfig) Then
                    If Not IsNothing(qCurrentPanelConfig.CurrentAnswer) Then
                        Select Case qCurrentPanelConfig.CurrentAnswer.BackendName
                            Case "Circle Inset"
                                GetSRSpecialPanelType = SpecialConfigurationParametric.StandardSpecialTypes.CircleInset
                            Case "Cross Buck"
                                GetSRSpecialPanelType = SpecialConfigurationParametric.StandardSpecialTypes.CrossBuck
                            Case "3 Bottom 2 Top"
                                GetSRSpecialPanelType = SpecialConfigurationParametric.StandardSpecialTypes.ThreeBottomTwoTop
                            Case "Clipped Corners"
                                GetSRSpecialPanelType = SpecialConfigurationParametric.StandardSpecialTypes.ClippedCorners
                        End Select
                    End If
                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' The custom rail count is read first, and the standard count overwrites it whenever the
    ''' standard value is 0 or more. For example, custom 3 and standard -1 give 3, while custom 3
    ''' and standard 2 give 2. A negative final result is clamped to 0.
    ''' </summary>
    Protected Overridable Function GetNumberIntermediateRails(ByVal window As AWindow) As Integer
        Dim iNumberIntermediateRails As Integer
        Dim qIntermediateRails As Question
        Dim qCustomRails As Question

        iNumberIntermediateRails = 0
        qIntermediateRails = window.QuestionGroups.FindQuestion("Number of Intermediate Rails")
        qCustomRails = window.QuestionGroups.FindQuestion("Custom Number of Intermediate Rails")
        If Not qCustomRails Is Nothing Then
            iNumberIntermediateRails = CInt(qCustomRails.CurrentFloatValue)
        End If

        If Not qIntermediateRails Is Nothing Then
            'see if a value has been selected
            If qIntermediateRails.CurrentFloatValue >= 0 Then
                ' CInt rounds half to even, so a stored 1.5 gives 2 and 2.5 gives 2.
                iNumberIntermediateRails = CInt(qIntermediateRails.CurrentFloatValue)
            End If
        End If

        If iNumberIntermediateRails < 0 Then
            iNumberIntermediateRails = 0
        End If
        Return iNumberIntermediateRails

    End Function
    ''' <summary>
    ''' Same rule as the rail count: the standard stile count wins whenever it is 0 or more, the
    ''' custom count is used otherwise, and negatives become 0.
    ''' </summary>
    Protected Overridable Function GetNumberIntermediateStiles(ByVal window As AWindow) As Integer
        Dim iNumberIntermediateStiles As Integer
        Dim qIntermediateStiles As Question
        Dim qCustomStiles As Question

        iNumberIntermediateStiles = 0
        qIntermediateStiles = window.QuestionGroups.FindQuestion("Number of Intermediate Stiles")
        qCustomStiles = window.QuestionGroups.FindQuestion("Custom Number of Intermediate Stiles")
        If Not qCustomStiles Is Nothing Then
            iNumberIntermediateStiles = CInt(qCustomStiles.CurrentFloatValue)
        End If

        If Not qIntermediateStiles Is Nothing Then
            'see if a value has been selected
            If qIntermediateStiles.CurrentFloatValue >= 0 Then
                iNumberIntermediateStiles = CInt(qIntermediateStiles.CurrentFloatValue)
            End If
        End If

        If iNumberIntermediateStiles < 0 Then
            iNumberIntermediateStiles = 0
        End If
        Return iNumberIntermediateStiles

    End Function

    ''' <summary>
    ''' Some products have alternate initial setup for legacy windowsets and windows
    ''' </summary>
    ''' <param name="windowset"></param>
    ''' <param name="window"></param>
    ''' <remarks>Best practice to use legacy subunit types in all initial setup functions and use new named subunits in rules</remarks>
    Protected Overridable Sub CreateInitialSubUnits(ByVal windowset As AWindowset, ByVal window As AWindow)
        'creates subunits at the window level.  This does not include children of subunits.  
        If CreateLegacyWindowSubUnits(windowset, window) Then
            'legacy
            Dim listSubUnits As New List(Of SubUnitTypes)
            ' The order of this list sets the order in which subunit types are appended to
            ' window.SubUnits.
            listSubUnits = GetSubUnitTypesToCreate(window)

            For Each subunit As SubUnitTypes In listSubUnits
                Dim isSubUnitShownSeparate As Boolean = True
                ' The flag starts True for each type and is changed only by the naming function.
                Dim names() As String = GetSubUnitNames(windowset, window, subunit, isSubUnitShownSeparate)
                ' A Nothing or empty name list means this window gets no subunit of that type, and
                ' nothing is fetched from data access.
                If Not names Is Nothing AndAlso names.Length > 0 Then
                    'valid sub units
                    Dim comboGroup As New WindowTemplateCombo(window.CurrentTemplates, subunit)
                    'W11 BA-21
                    Dim listBreakoutSubUnits As New List(Of SubUnitTypes)
                    ' The template combo starts from the window's current templates and the
                    ' requested type, and is then rebuilt to carry the list of types to break out.
                    listBreakoutSubUnits = GetSubUnitTypesToBreakout(windowset, comboGroup)
                    comboGroup = New WindowTemplateCombo(comboGroup, listBreakoutSubUnits)
                    'W11 BA-21
                    Dim wndNewSubUnit As AWindow
                    ' One template window is fetched per subunit type, however many names that
                    ' type has. The shown-separate flag is set on it once, before the names are
                    ' applied.
                    wndNewSubUnit = DataAccess.GetWindow(eDataSource.Default, windowset, comboGroup)
                    wndNewSubUnit.SubUnitShownSeparate = isSubUnitShownSeparate

                    'see if there any additional subwindows need to be created.
                    For iCount As Integer = 0 To names.Length - 1
                        Dim wndSubWindow As AWindow
                        'the initial is to be used so no clone....
                        If iCount <> names.Length - 1 Then
                            ' Every name except the last gets a clone. The last name reuses the
                            ' fetched window itself, so N names give N-1 clones plus the original.
                            ' Each clone is therefore taken before the original is named or given
                            ' children.
                            wndSubWindow = wndNewSubUnit.Clone
                        Else
                            wndSubWindow = wndNewSubUnit
                        End If
                        wndSubWindow.SubUnitName = names(iCount)
                        ' Subunits are appended in name order. For example, a double rack door
                        ' gives "Left Slab" before "Right Slab".
                        window.SubUnits.Add(wndSubWindow)
                        ' Each new subunit is expanded depth-first through this same overload. The
                        ' recursion stops when every requested type returns no names for that
                        ' subunit.
                        CreateInitialSubUnits(windowset, wndSubWindow)
                    Next

                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Windowset-level setup follows the same pattern as the window overload, but it is gated by
    ''' CreateLegacyWindowsetSubUnits, names come from the windowset GetSubUnitNames, and new
    ''' subunits are added to windowset.SubUnits.
    ''' </summary>
    Protected Overridable Sub CreateInitialSubUnits(ByVal windowset As AWindowset)
        'creates subunits at the window level.  This does not include children of subunits.  
        If CreateLegacyWindowsetSubUnits(windowset) Then
            'legacy sub units
            Dim listSubunits As New List(Of SubUnitTypes)
            listSubunits = GetSubUnitTypesToCreate(windowset)
            For Each subUnit As SubUnitTypes In listSubunits
                Dim isSubUnitShownSeparate As Boolean = True
                Dim names() As String = GetSubUnitNames(windowset, subUnit, isSubUnitShownSeparate)
                If names IsNot Nothing AndAlso names.Length > 0 Then
                    'valid sub units
                    Dim comboGroup As New WindowTemplateCombo(windowset.SeriesID, windowset.ProductType, windowset.Shape, windowset.BaseProductType, windowset.ProductConfiguration, subUnit)
                    'W11 BA-21
                    Dim listBreakoutSubUnits As New List(Of SubUnitTypes)
                    listBreakoutSubUnits = GetSubUnitTypesToBreakout(windowset, comboGroup)
                    comboGroup = New WindowTemplateCombo(comboGroup, listBreakoutSubUnits)
                    'W11 BA-21
                    Dim wndNewSubUnit As AWindow
                    wndNewSubUnit = DataAccess.GetWindow(eDataSource.Default, windowset, comboGroup)
                    wndNewSubUnit.SubUnitShownSeparate = isSubUnitShownSeparate

                    'see if there any additional subwindows need to be created.
                    For iCount As Integer = 0 To names.Length - 1
                        Dim wndSubWindow As AWindow
                        'the initial is to be used so no clone....
                        If iCount <> names.Length - 1 Then
                            ' As in the window overload, the last name takes the fetched window
                            ' itself and earlier names take clones, so no clone carries a name or
                            ' children from the original.
                            wndSubWindow = wndNewSubUnit.Clone()
                        Else
                            wndSubWindow = wndNewSubUnit
                        End If
                        wndSubWindow.SubUnitName = names(iCount)
                        windowset.SubUnits.Add(wndSubWindow)
                        ' Children of each windowset subunit are built through the window
                        ' overload, using this windowset as their windowset.
                        CreateInitialSubUnits(windowset, wndSubWindow)
                    Next

                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Window-group setup takes its template values from the first windowset in the group, so the
    ''' group must hold at least one windowset. Because the base GetSubUnitNames for groups returns
    ''' an empty array, this loop creates nothing unless that function is overridden.
    ''' </summary>
    Protected Overridable Sub CreateInitialSubUnits(ByVal SourceWindowGroup As AWindowGroup)
        'creates subunits at the window level.  This does not include children of subunits.  
        If CreateLegacyWindowGroupSubUnits(SourceWindowGroup) Then
            'legacy sub units
            Dim listSubunits As New List(Of SubUnitTypes)
            listSubunits = GetSubUnitTypesToCreate(SourceWindowGroup)
            For Each subUnit As SubUnitTypes In listSubunits
                Dim isSubUnitShownSeparate As Boolean = True
                Dim names() As String = GetSubUnitNames(SourceWindowGroup, subUnit, isSubUnitShownSeparate)
                If names IsNot Nothing AndAlso names.Length > 0 Then
                    'valid sub units
                    Dim comboGroup As New WindowTemplateCombo(SourceWindowGroup.WindowSets(0).SeriesID, _
                                                              SourceWindowGroup.WindowSets(0).ProductType, _
                                                              SourceWindowGroup.WindowSets(0).Shape, _
                                                              SourceWindowGroup.WindowSets(0).BaseProductType, _
                                                              SourceWindowGroup.WindowSets(0).ProductConfiguration, _
                                                              subUnit)
                    'W11 BA-21
                    Dim listBreakoutSubUnits As New List(Of SubUnitTypes)
                    ' No windowset is passed either for the breakout lookup or for fetching the
                    ' template window, so both work from the combo alone.
                    listBreakoutSubUnits = GetSubUnitTypesToBreakout(Nothing, comboGroup)
                    comboGroup = New WindowTemplateCombo(comboGroup, listBreakoutSubUnits)
                    'W11 BA-21
                    Dim wndNewSubUnit As AWindow
                    wndNewSubUnit = DataAccess.GetWindow(eDataSource.Default, Nothing, comboGroup)
                    wndNewSubUnit.SubUnitShownSeparate = isSubUnitShownSeparate

                    'see if there any additional subwindows need to be created.
                    For iCount As Integer = 0 To names.Length - 1
                        Dim wndSubWindow As AWindow
                        'the initial is to be used so no clone....
                        If iCount <> names.Length - 1 Then
                            wndSubWindow = wndNewSubUnit.Clone()
                        Else
                            wndSubWindow = wndNewSubUnit
                        End If
                        wndSubWindow.SubUnitName = names(iCount)
                        SourceWindowGroup.SubUnits.Add(wndSubWindow)
                        ' Group subunits are added to the group. Their children are built with the
                        ' group's first windowset as context.
                        CreateInitialSubUnits(SourceWindowGroup.WindowSets(0), wndSubWindow)
                    Next

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Decides breakout from the template combo alone. The windowset argument is accepted but not
    ''' read.
    ''' </summary>
    Overridable Function BreakoutLegacySubUnitTypes(ByRef windowset As AWindowset, _
                                                    ByRef wtc As WindowTemplateCombo) As Boolean
        'This function will determine if a subunit should be broken out of this window type
        'and into its own subunit
        Return CreateLegacyWindowSubUnits(wtc)

    End Function
    ''' <summary>
    ''' Most products do not override this but use legacy initial setup
    ''' </summary>
    ''' <param name="windowset"></param>
    ''' <param name="window"></param>
    ''' <returns></returns>
    ''' <remarks>Best practice to use legacy subunit types in all initial setup functions and use new named subunits in rules</remarks>
    Protected Overridable Function CreateLegacyWindowSubUnits(ByVal windowset As AWindowset, ByVal window As AWindow) As Boolean
        ' The windowset argument is not used; whether legacy window subunits are created depends
        ' only on the window's current templates.
        Return CreateLegacyWindowSubUnits(window.CurrentTemplates)
    End Function

#End Region
#End Region


End Class
