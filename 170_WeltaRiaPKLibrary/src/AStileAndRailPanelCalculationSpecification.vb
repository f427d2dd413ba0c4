' Extends the calculation settings with a prefit offset for the panel and a numbered series of
' beading-detail offsets. The constructor seeds two levels and registers the instance in this
' type's list on top of the base list, and Dispose undoes both. GetHighestBeadingDetailOffset
' turns the series into one OffsetSettings: it sums all levels when the offsetting type is
' sequential and otherwise takes the level with the largest key.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLogic

Public MustInherit Class AStileAndRailPanelCalculationSpecification
    Inherits ACalculationSpecification

    ''' <summary>
    ''' Taken from DefaultPanelPrefitOffsets.Clone as each instance is built; reassigning the shared
    ''' default later reaches only instances built after that.
    ''' </summary>
    Private oPanelPrefitOffsets As OffsetSettings = DefaultPanelPrefitOffsets.Clone
    Private oBeadingDetailOffsets As Dictionary(Of Integer, OffsetSettings)
    Private oBeadingDetailOffsettingType As BeadingDetailOffsettingTypes = BeadingDetailOffsettingTypes.SequentiallyFromPanel

    Public Enum BeadingDetailOffsettingTypes
        FromPanel
        FromGlass
        SequentiallyFromPanel
        SequentiallyFromGlass
    End Enum

    Public Shared RegisteredInstances As New List(Of AStileAndRailPanelCalculationSpecification)
    ''' <summary>
    ''' VB's / divides in floating point, so each side is 0.125.
    ''' </summary>
    Public Shared DefaultPanelPrefitOffsets As New OffsetSettings(1 / 8, 1 / 8, 1 / 8, 1 / 8)
    Public Shared DefaultBeadingDetailOffsets As New Dictionary(Of Integer, OffsetSettings)

    Public Sub New(ByVal NewAssignedADP As AAdvacnedDrawingParametric)
        MyBase.New(NewAssignedADP)
        ' Set through the property, so PropertyChanged already fires once here.
        BeadingDetailOffsets = New Dictionary(Of Integer, OffsetSettings)
        ' Level 1 is 0.25 and level 2 is 0.5 on every side.
        BeadingDetailOffsets.Add(1, New OffsetSettings(2 / 8, 2 / 8, 2 / 8, 2 / 8))
        BeadingDetailOffsets.Add(2, New OffsetSettings(4 / 8, 4 / 8, 4 / 8, 4 / 8))
        RegisteredInstances.Add(Me)
    End Sub
    Public Overrides Sub Dispose()
        MyBase.Dispose()
        RegisteredInstances.Remove(Me)
    End Sub

    ''' <summary>How the beading detail draws; Nothing draws it as the panel.</summary>
    Public Property BeadingDetailDrawingSettings As ADPDrawingSettings

    Public Property PanelPrefitOffsets() As OffsetSettings
        Get
            Return oPanelPrefitOffsets
        End Get
        Set(ByVal value As OffsetSettings)
            oPanelPrefitOffsets = value
            OnPropertyChanged("PanelPrefitOffsets")
        End Set
    End Property
    Public Property BeadingDetailOffsets() As Dictionary(Of Integer, OffsetSettings)
        Get
            Return oBeadingDetailOffsets
        End Get
        Set(ByVal value As Dictionary(Of Integer, OffsetSettings))
            oBeadingDetailOffsets = value
            OnPropertyChanged("BeadingDetailOffsets")
        End Set
    End Property
    Public Property BeadingDetailOffsettingType() As BeadingDetailOffsettingTypes
        Get
            Return oBeadingDetailOffsettingType
        End Get
        Set(ByVal value As BeadingDetailOffsettingTypes)
            oBeadingDetailOffsettingType = value
            OnPropertyChanged("BeadingDetailOffsettingType")
        End Set
    End Property

    ''' <summary>
    ''' Sequential types add all levels side by side, so the seeded 0.25 and 0.5 give 0.75 per side.
    ''' Other types return the level with the largest key, 0.5 here. An empty dictionary yields all
    ''' zeros when sequential, but otherwise indexes position -1 and throws.
    ''' </summary>
    Public Function GetHighestBeadingDetailOffset() As OffsetSettings
        Select Case BeadingDetailOffsettingType
            Case BeadingDetailOffsettingTypes.SequentiallyFromPanel, BeadingDetailOffsettingTypes.SequentiallyFromGlass
                Dim oSebsequentlyAddedRabbet As New OffsetSettings(0, 0, 0, 0)
                For Each oBeaddingDetailSetting As KeyValuePair(Of Integer, OffsetSettings) In BeadingDetailOffsets
                    With oSebsequentlyAddedRabbet
                        .LeftSideOffset += oBeaddingDetailSetting.Value.LeftSideOffset
                        .RightSideOffset += oBeaddingDetailSetting.Value.RightSideOffset
                        .TopOffset += oBeaddingDetailSetting.Value.TopOffset
                        .BottomOffset += oBeaddingDetailSetting.Value.BottomOffset
                    End With
                Next
                Return oSebsequentlyAddedRabbet
            Case Else
                Dim oIndex As New List(Of Integer)
                For Each oBeaddingDetailSetting As KeyValuePair(Of Integer, OffsetSettings) In BeadingDetailOffsets
                    oIndex.Add(oBeaddingDetailSetting.Key)
                Next
                ' Sorting the keys makes the last one the largest regardless of insertion order;
                ' the stored object itself is returned, not a sum.
                oIndex.Sort()
                Return BeadingDetailOffsets.Item(oIndex.Item(oIndex.Count - 1))
        End Select
    End Function

End Class
