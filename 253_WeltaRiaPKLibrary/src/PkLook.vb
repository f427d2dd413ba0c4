Option Explicit On
Option Strict On
Option Infer On

Imports System.Linq

''' <summary>
''' Look that sizes the windows of a row or column layout from ratio settings and entered sizes.
''' </summary>
Public Class PkLook
    Inherits Look

    Public Sub New(ByVal params As ConstructLookParameters)
        MyBase.New(params)
    End Sub

    Public Overrides Sub FillWindowset(ByVal sourceWindowset As AWindowset, ByVal setWindowsToIdealSize As Boolean)
        ' Sizing runs only when the flag is FILLWINDOWSET. Whether or not it runs, the flag
        ' goes back to NONE and the base look fill flags are cleared, so a second call does
        ' nothing until the flag is set again.
        If Me.LookAction = LookStatusFlag.FILLWINDOWSET Then
            ValidRatioSelected()
            ' Rebuilt on every fill, so sizes from an earlier fill never remain. The key is
            ' the base look index.
            m_baseLookWindowSizes = New Dictionary(Of Integer, List(Of Single))(Me.BaseLooks.Count)
            Dim overallHeight As Single
            Dim overallWidth As Single = GetWidth()
            overallHeight = GetHeight()
            '        Set dimensions up to override whatever the windowset did crazy.
            '        The xmls may have done something crazy.
            sourceWindowset.Dimensions.SetDimensionValue("Overall Frame Width", overallWidth)
            ' The overall frame dimensions are overwritten with the look's own width and
            ' height before any sizing.
            sourceWindowset.Dimensions.SetDimensionValue("Overall Frame Height", overallHeight)

            ' Only a Rows look with a positive width resizes windows. Any other configuration
            ' leaves window sizes unchanged.
            If Me.LookConfiguration = LookConfigurations.Rows AndAlso overallWidth > 0 Then
                'UI has single dimension for look height, stored on altSpecifySize
                Dim totalHeight As Single = (overallHeight - LookGetMullGap(sourceWindowset))

                ' Each base look is one row. Row heights share the overall height minus the
                ' horizontal mull gaps. Example: height 100, one mull of 2 and two EQUAL rows
                ' give 49 each.
                m_baseLookSizes = RatioCalculation(Me.SelectedRatio, totalHeight, Me.BaseLooks.Count, Me.SpecifySize)

                'Base look level
                'Loop through each base look variation and set the window sizes
                Dim baseLookWidth As Single
                Dim currentBaseLook As ABaseLook
                For i As Integer = 0 To Me.BaseLooks.Count - 1
                    currentBaseLook = Me.BaseLooks(i)
                    DirectCast(currentBaseLook, BaseLook).ValidRatioSelected()
                    ' Row width is the overall width minus the vertical mull gaps between this
                    ' row's windows.
                    baseLookWidth = overallWidth - (LookGetMullGap(sourceWindowset, i))

                    Me.m_baseLookWindowSizes(i) = Me.RatioCalculation(currentBaseLook.SelectedRatio, baseLookWidth,
                                                                      currentBaseLook.WindowsCount, currentBaseLook.SpecifySize)

                    Dim windows As List(Of AWindow) = GetWindows(sourceWindowset, i)
                    ' For CUSTOM ratios the size count equals the number of ratio entries, not
                    ' WindowsCount, so a mismatch throws here.
                    If windows.Count <> m_baseLookWindowSizes(i).Count Then
                        'Error: number of windows captured in this base look variation does not match the number of sizes returned from the calculation 
                        Throw PKLibrary.SharedLibrary.GenerateStandardPKError("Error: The number of windows in the BaseLook is different than the number of ideal sizes for this BaseLook")
                    End If
                    If setWindowsToIdealSize Then
                        For j As Integer = 0 To m_baseLookWindowSizes(i).Count - 1
                            ' Window j gets size j in order. Every window in a row shares the
                            ' row height.
                            windows(j).Width = m_baseLookWindowSizes(i)(j)
                            windows(j).Height = m_baseLookSizes(i)
                        Next
                    End If
                Next
            End If
        End If
        m_lookAction = LookStatusFlag.NONE
        ResetBaseLookFillFlags()
    End Sub

    ''' <summary>
    ''' Returns sizes in window order. An entered center or flanker size of none counts as 0.
    ''' </summary>
    Protected Overridable Function RatioCalculation(ByVal currentRatio As Ratio, ByVal totalSize As Single, ByVal count As Integer, _
                                                    ByVal specifySize As Nullable(Of Single)) As List(Of Single)
        Dim index As Integer
        Dim ret As New List(Of Single)(count)

        'Get the user entered center or flanker dimension, if there is one
        Dim flag As Single = 0
        If specifySize.HasValue Then flag = specifySize.Value

        ' Any ratio type not listed returns an empty list.
        Select Case currentRatio.Type
            ' Example: 90 over 3 windows gives 30 each. A count of 0 gives an empty list.
            Case RatioTypes.EQUAL
                For index = 0 To count - 1
                    ret.Add(totalSize / count)
                Next

            Case RatioTypes.CUSTOM
                ' Each ratio entry is a fraction of totalSize, and count is not used.
                ' Fractions that add up to 1 fill the whole size.
                For Each oSingle As Single In currentRatio
                    ret.Add(totalSize * oSingle)
                Next

            ' Index 1 gets the entered size, and the others share the rest. Example: 100,
            ' count 3, size 40 gives 30, 40, 30. Expects count of at least 2.
            Case RatioTypes.CENTERED
                'Leave room for the minimum center flanker width
                totalSize -= flag
                For index = 0 To count - 1
                    If index = 1 Then
                        ret.Add(flag)
                    Else
                        ret.Add(totalSize / (count - 1))
                    End If
                Next

            ' The first and last windows get the entered size, and the middle ones share the
            ' rest. Example: 100, count 4, size 20 gives 20, 30, 30, 20. With count 2 both get
            ' the entered size.
            Case RatioTypes.FLANKER
                'Leave room for the minimum flanker width
                totalSize -= (flag * 2)
                For index = 0 To count - 1
                    If index = 0 OrElse index = count - 1 Then
                        ret.Add(flag)
                    Else
                        ret.Add(totalSize / (count - 2))
                    End If
                Next

            ' Example: 100, count 3, size 20 gives 20, 40, 40.
            Case RatioTypes.FIRST
                'Leave room for the minimum first width
                totalSize -= flag
                For index = 0 To count - 1
                    If index = 0 Then
                        ret.Add(flag)
                    Else
                        ret.Add(totalSize / (count - 1))
                    End If
                Next

            ' The entered size goes to the last window, not to index 1. Example: 100, count 3,
            ' size 20 gives 40, 40, 20.
            Case RatioTypes.SECOND
                'Leave room for the minimum second width
                totalSize -= flag
                For index = 0 To count - 1
                    If index = count - 1 Then
                        ret.Add(flag)
                    Else
                        ret.Add(totalSize / (count - 1))
                    End If
                Next
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' OVERALL value setting - either height or width, depending on look configuration
    ''' </summary>
    Protected Function LookGetMullGap(ByVal sourceWindowset As AWindowset) As Single
        ' A Rows look is split by horizontal mulls and a Columns look by vertical ones. Mulls
        ' at the same position count once, at their widest.
        Dim myTotalMullGap As Single = 0
        Dim orientation As MullOrientations = MullOrientations.HORIZONTAL
        'Subtract the dividing mulls space from the total width for a row (height for column)
        'Add in the mulls that seperate the outside mulls to the base look level spacers 
        If Me.LookConfiguration = LookConfigurations.Columns Then
            orientation = MullOrientations.VERTICAL
        End If
        Dim mullsByOrientation As MullList = sourceWindowset.mulls.FilterByOrientation(orientation)
        myTotalMullGap = LookGetMullGaps(mullsByOrientation).Sum()
        Return myTotalMullGap
    End Function

    ''' <summary>
    ''' The axis is the reverse of the overall split: windows inside a row are separated by
    ''' vertical mulls, and inside a column by horizontal ones.
    ''' </summary>
    Protected Function LookGetMullGap(ByVal sourceWindowset As AWindowset, ByVal baseLookIndex As Integer) As Single
        Dim myTotalMullGap As Single = 0
        Dim orientation As MullOrientations = MullOrientations.VERTICAL
        'Subtract the dividing mulls space from the total width for a row (height for column)
        'Add in the mulls that seperate the outside mulls to the base look level spacers 
        If Me.BaseLooks(baseLookIndex).LookConfiguration = LookConfigurations.Columns Then
            orientation = MullOrientations.HORIZONTAL
        End If
        Dim mullsByOrientation As MullList = LookGetMulls(sourceWindowset, baseLookIndex).FilterByOrientation(orientation)
        myTotalMullGap = LookGetMullGaps(mullsByOrientation).Sum()
        Return myTotalMullGap
    End Function

    Protected Function LookGetMullGaps(ByVal mulls As MullList) As IList(Of Single)
        ' Keyed by position, so mulls on the same line count once with their largest value.
        ' Example: vertical mulls at x=50 with 2 and 3 plus one at x=80 with 2 give gaps 3 and
        ' 2, sum 5. Positions must match exactly.
        Dim oDict As New Dictionary(Of Single, Single)(mulls.Count)
        For Each oMull As Mull In mulls
            Dim position As Single = oMull.StartY
            ' Horizontal mulls are keyed by StartY and vertical mulls by StartX.
            If oMull.MullOrientation = MullOrientations.VERTICAL Then position = oMull.StartX
            If Not oDict.ContainsKey(position) Then
                oDict(position) = oMull.Value
            Else
                oDict(position) = Math.Max(oDict(position), oMull.Value)
            End If
        Next
        Return oDict.Values.ToList
    End Function

    Protected Function LookGetMulls(ByVal sourceWindowset As AWindowset, ByVal baseLookIndex As Integer) As MullList
        Dim oRet As New MullList(sourceWindowset.mulls.Count)
        Dim oWindows As List(Of AWindow) = GetWindows(sourceWindowset, baseLookIndex)
        For i As Integer = 0 To oWindows.Count - 1
            Dim oMulls As MullList
            Select Case Me.BaseLooks(baseLookIndex).LookConfiguration
                Case LookConfigurations.Rows
                    oMulls = oWindows(i).RightMulls
                Case LookConfigurations.Columns
                    oMulls = oWindows(i).TopMulls
                Case Else
                    oMulls = New MullList
            End Select
            ' The last window's mulls are left out, so only mulls between windows of this base
            ' look are collected.
            If i <> oWindows.Count - 1 Then oRet.AddRange(oMulls)
        Next
        Return oRet
    End Function

#Region " FillLook "

    ''' <summary>
    ''' Fills the Look with information from the window set.  Sets window sizes to the ideal sizes
    ''' </summary>
    Public Sub FillLookFromWindowset(ByVal sourceWindowset As AWindowset)
        ' This overload always replaces current window sizes with the ideal ones.
        FillLookFromWindowset(sourceWindowset, True)
    End Sub

    ''' <summary>
    ''' Fills the Look with information from the window set
    ''' </summary>
    ''' <param name="sourceWindowset">The Window Set to modify (getLook will be called on this object)</param>
    ''' <param name="setWindowSizes">Whether to override any current window sizes with the ideal ones based on the ratios and sizes (width/height) for the Look</param>
    Public Sub FillLookFromWindowset(ByVal sourceWindowset As AWindowset, ByVal setWindowSizes As Boolean)
        ' Every early exit skips FillWindowset, so the look action flag stays as it was.
        If sourceWindowset Is Nothing Then
            Exit Sub
        End If

        Dim lookDimensions As Dictionary(Of Integer, Dictionary(Of String, Dimension))
        Dim oDimension As Dimension = Nothing
        Dim ratioDimName As String = String.Empty

        'The look width and height should set the Look width and height
        oDimension = sourceWindowset.Dimensions("Look Width")
        If oDimension Is Nothing Then
            Exit Sub
        Else
            ' Width is applied before height is checked, so a missing Look Height leaves the
            ' new width in place.
            Me.SetWidth(oDimension.Value)
        End If

        oDimension = sourceWindowset.Dimensions("Look Height")
        If oDimension Is Nothing Then
            Exit Sub
        Else
            Me.SetHeight(oDimension.Value)
        End If

        'based on the look configuration, the look should take the width/height ratio
        Select Case Me.LookConfiguration
            Case LookConfigurations.Rows 'load height
                ratioDimName = "Look Height Ratio"
            Case LookConfigurations.Columns 'load width
                ratioDimName = "Look Width Ratio"
        End Select
        ' Rows take their ratio from height and Columns from width. A missing ratio dimension
        ' leaves the current ratio.
        oDimension = sourceWindowset.Dimensions(ratioDimName)
        If (oDimension IsNot Nothing) Then
            Me.SetRatio(oDimension)
        End If

        'Now we load the size variables for the Look depending on the selected ratio
        If Not Me.SelectedRatio Is Nothing Then
            ' If the size dimension for the selected ratio is missing, the fill stops here,
            ' before base looks are loaded and windows are sized.
            Select Case Me.SelectedRatio.Type
                Case RatioTypes.CENTERED
                    oDimension = sourceWindowset.Dimensions("Look Center Size")
                    If oDimension Is Nothing Then
                        Exit Sub
                    Else
                        Me.SetCenterSize(oDimension.Value)
                    End If
                Case RatioTypes.FLANKER
                    oDimension = sourceWindowset.Dimensions("Look Flanker Size")
                    If oDimension Is Nothing Then
                        Exit Sub
                    Else
                        Me.SetFlankerSize(oDimension.Value)
                    End If
                Case RatioTypes.FIRST
                    oDimension = sourceWindowset.Dimensions("Look First Size")
                    If oDimension Is Nothing Then
                        Exit Sub
                    Else
                        Me.SetFirstSize(oDimension.Value)
                    End If
                Case RatioTypes.SECOND
                    oDimension = sourceWindowset.Dimensions("Look Second Size")
                    If oDimension Is Nothing Then
                        Exit Sub
                    Else
                        Me.SetSecondSize(oDimension.Value)
                    End If
            End Select
        End If


        'Get the information from the base looks
        lookDimensions = GetBaseLookDimensions(sourceWindowset)
        For i As Integer = 0 To Me.BaseLooks.Count - 1
            ' A base look with no dimensions keeps its current settings.
            If lookDimensions.ContainsKey(i) Then
                Dim baseLook As ABaseLook = Me.BaseLooks(i)
                For Each sName As String In lookDimensions(i).Keys
                    oDimension = lookDimensions(i)(sName)
                    Select Case sName
                        Case "Height Ratio"
                            ' The base look ratio runs on the other axis: in a Columns look
                            ' each base look takes its Height Ratio, and in a Rows look its
                            ' Width Ratio.
                            If Me.LookConfiguration = LookConfigurations.Columns Then
                                baseLook.SetRatio(oDimension)
                            End If
                        Case "Width Ratio"
                            If Me.LookConfiguration = LookConfigurations.Rows Then
                                baseLook.SetRatio(oDimension)
                            End If
                        Case "Center Size"
                            ' Zero or negative entered sizes are ignored and the previous
                            ' value is kept.
                            If oDimension.Value > 0 Then
                                baseLook.SetCenterSize(oDimension.Value)
                            End If
                        Case "Flanker Size"
                            If oDimension.Value > 0 Then
                                baseLook.SetFlankerSize(oDimension.Value)
                            End If
                        Case "First Size"
                            If oDimension.Value > 0 Then
                                baseLook.SetFirstSize(oDimension.Value)
                            End If
                        Case "Second Size"
                            If oDimension.Value > 0 Then
                                baseLook.SetSecondSize(oDimension.Value)
                            End If
                    End Select
                Next
            End If
        Next

        ' Runs only after the look and base look values are loaded, since the sizing reads
        ' them.
        FillWindowset(sourceWindowset, setWindowSizes)
    End Sub

#End Region

    Public Shared Function LookWorkflowEnabled(ByVal sourceWindowset As AWindowset) As Boolean
        If sourceWindowset Is Nothing Then Return False
        ' True only when the answer's backend name is exactly "Yes", with matching case.
        Dim enterBySize As Dimension = sourceWindowset.Dimensions("Enter By Overall Size")
        Return (((enterBySize IsNot Nothing) AndAlso (enterBySize.CurrentAnswer IsNot Nothing) _
                 AndAlso (enterBySize.CurrentAnswer.BackendName.Equals("Yes"))))
    End Function

    ''' <summary>
    ''' Takes a sourceWindowset, gets all the Base Look Dimensions, and returns them as a dictionary
    ''' </summary>
    ''' <param name="sourceWindowset">The WindowSet to look in for the Base Look Dimensions</param>
    ''' <returns>A dictionary thats key is the index of the base look, and is a dictionary of the base look dimensions
    ''' with key = baselook variable name (string), value = dimension</returns>
    Public Shared Function GetBaseLookDimensions(ByVal sourceWindowset As AWindowset) As Dictionary(Of Integer, Dictionary(Of String, Dimension))
        Dim myDictionary As New Dictionary(Of Integer, Dictionary(Of String, Dimension))
        ' Names follow "Base Look <n> <variable>" with n starting at 1. Example: "Base Look 2
        ' Width Ratio" gives index 1 and key "Width Ratio".
        Dim BaseLookDims As IEnumerable(Of Dimension) = From oDim In sourceWindowset.Dimensions.OfType(Of Dimension)()
                                                        Where oDim.BackendName.StartsWith("Base Look")
        For Each oDimension As Dimension In BaseLookDims
            Dim variableName As String = String.Empty
            Select Case True
                Case oDimension.BackendName.EndsWith("Center Size")
                    variableName = "Center Size"
                Case oDimension.BackendName.EndsWith("Flanker Size")
                    variableName = "Flanker Size"
                Case oDimension.BackendName.EndsWith("First Size")
                    variableName = "First Size"
                Case oDimension.BackendName.EndsWith("Second Size")
                    variableName = "Second Size"
                Case oDimension.BackendName.EndsWith("Width Ratio")
                    variableName = "Width Ratio"
                Case oDimension.BackendName.EndsWith("Height Ratio")
                    variableName = "Height Ratio"
            End Select
            If Not String.IsNullOrEmpty(variableName) Then
                Dim sSBuilder As New System.Text.StringBuilder(oDimension.BackendName)
                sSBuilder.Replace("Base Look", String.Empty)
                sSBuilder.Replace(variableName, String.Empty)
                sSBuilder.Replace(" ", String.Empty)
                Dim baseLookIndex As Integer
                ' Names whose remaining text is not an integer are skipped. If two dimensions
                ' give the same index and key, the later one wins.
                If Integer.TryParse(sSBuilder.ToString, baseLookIndex) Then
                    baseLookIndex -= 1
                    If Not myDictionary.ContainsKey(baseLookIndex) Then
                        myDictionary.Add(baseLookIndex, New Dictionary(Of String, Dimension))
                    End If
                    myDictionary(baseLookIndex)(variableName) = oDimension
                End If
            End If
        Next
        Return myDictionary
    End Function
End Class
