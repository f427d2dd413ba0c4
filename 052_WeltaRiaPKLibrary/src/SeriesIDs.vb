''' <summary>
''' The series whose descriptions Description words apart (Window.SeriesID). The series table gives their IDs and none is
''' named here, so each stands at -1, which no window's series carries: their own wording stays off until the IDs are
''' filled in.
''' </summary>
Friend NotInheritable Class SeriesIDs
    Public Const InnovaLowHCorrectSeriesID1 As Integer = -1
    Public Const InnovaLowHCorrectSeriesID2 As Integer = -1
    Public Const InnovaLowHCorrectSeriesID3 As Integer = -1
    Public Const InnovaLowHCorrectSeriesID4 As Integer = -1
    Public Const SliderPW As Integer = -1
    Public Const SliderVW As Integer = -1
End Class

''' <summary>The series of the hinged and sliding doors and awnings that Description words apart; as SeriesIDs above.</summary>
Friend NotInheritable Class SeriesLookup
    Public Const AWN250 As Integer = -1
    Public Const MTD_350 As Integer = -1
    Public Const Gliding_Door As Integer = -1
    Public Const Hinged_Stacking_Door As Integer = -1
End Class
