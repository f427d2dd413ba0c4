' Reconciles the frame dimensions of clipped-corner and elliptical window sets after one dimension
' changes, either by adjusting the related dimensions or by putting the changed value back. Each
' routine receives the new Dimension, the old Dimension and the owning windowset. The corner
' routines read width, height, short side and head length from windowset.Dimensions and write
' corrections through SetValueAndAnsweredBy with AnsweredBy.Insert or through
' windowset.TrackDimensionChange. They hold the edge slope fixed when Roof Pitch Entry is answered
' Yes and a positive rise exists; otherwise they only validate. Both corner routines end with the
' same height-versus-short-side check. Three of the four routines finish by setting
' ForceCalculateStartYs on the parent group of a custom-mulled set.
Option Strict On
Option Explicit On
Imports System
Imports System.Math
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.Interface
Imports WeltaRia.Interface.DrawingObjects.Visio
Imports WeltaRia.Interface.DrawingObjects.ActiveX
Imports WeltaRia.Interface.DrawingObjects.Common
Imports WeltaRia.RenderControl.RenderControl
Imports WeltaRia.RenderControl.RenderControl.DrawingObjects
Imports WeltaRia.RenderControl.RenderControl.ModelObjects
Imports WeltaRia.CommonLibrary.EventLogging.EventLogging

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary
    ''' <summary>
    ''' Adjusts a frame with one clipped corner. dimRun holds Overall Frame Width, dimRise holds
    ''' Overall Frame Head Length, dimHeadHeight holds Overall Frame Height and dimShortSide holds
    ''' Overall Frame Short Side. The clipped edge therefore spans SidesRun (width minus head
    ''' length) across and SidesRise (height minus short side) down, and the pitch ratio is Roof
    ''' Pitch Rise over Roof Pitch Run. The slope-driven corrections run only when DimCount reaches
    ''' exactly 4.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicClipCorner(ByVal NewDimension As Dimension, _
                                                          ByVal OldDimension As Dimension, _
                                                          ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[ClipCorner]>")
        'Geometric dimension change logic procedure (SR 27095)

        Dim iNumofWindows As Integer
        Dim bConstantRoofRunWithHeightChange As Boolean
        Dim bConstantRoofRise As Boolean
        Dim dimRoofPitchEntrydimension As Dimension
        Dim dimRise As Dimension = Nothing
        Dim dimRun As Dimension = Nothing
        Dim dimShortSide As Dimension = Nothing
        Dim dimHeadHeight As Dimension = Nothing
        Dim dimTemp As Dimension
        Dim SidesRun, SidesRise As Single
        Dim strRiseDimName, strRunDimName As String
        Dim newRoofPitchRun, newHeadLength, newRoofPitchRatio, newShortSide, newRoofPitchRise As Single
        Dim DimString As String = Nothing
        Dim DimCount As Single
        strRiseDimName = "Roof Pitch Rise"
        strRunDimName = "Roof Pitch Run"
        ' A zero or negative entry is replaced by the old value before anything else reads it, so
        ' the rest of the routine works with the previous value.
        If NewDimension.Value <= 0 Then NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
        ' Each frame dimension is looked up by name; a name missing from the collection leaves its
        ' variable Nothing.
        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then dimShortSide = windowset.Dimensions("Overall Frame Short Side")
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then dimHeadHeight = windowset.Dimensions("Overall Frame Height")
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then dimRun = windowset.Dimensions("Overall Frame Width")
        If Not IsNothing(windowset.Dimensions("Overall Frame Head Length")) Then dimRise = windowset.Dimensions("Overall Frame Head Length")

        ' When the roof pitch entry itself changed, it is the answer being reconciled. Answering
        ' Yes first sets Roof Pitch Run to 12, so the ratio below and the Roof Pitch Entry case
        ' both use that run.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            dimRoofPitchEntrydimension = NewDimension
            If NewDimension.CurrentAnswer.BackendName = "Yes" Then windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.Insert)
        Else
            dimRoofPitchEntrydimension = windowset.Dimensions("Roof Pitch Entry")
        End If

        bConstantRoofRise = False
        ' The pitch is held constant only when Roof Pitch Entry is Yes and the rise is positive.
        ' newRoofPitchRatio is then rise over run: rise 6 over run 12 gives 0.5, the height lost
        ' per unit of width along the clipped edge.
        If dimRoofPitchEntrydimension.CurrentAnswer Is dimRoofPitchEntrydimension.Answers("Yes") Then
            If windowset.Dimensions(strRiseDimName).Value > 0 Then
                bConstantRoofRise = True
                newRoofPitchRatio = windowset.Dimensions(strRiseDimName).Value / windowset.Dimensions(strRunDimName).Value
            End If
        End If

        'Determine when opening dimensions are entered
        bConstantRoofRunWithHeightChange = False
        ' Counts positive dimensions whose BackendName contains Width, Height, Short or Head,
        ' adding one per matching dimension per substring. The flag below turns on only when there
        ' are exactly four matches in total, so extra names containing these words move the count
        ' away from 4. The ElseIf lets the changed dimension count by its new value when its
        ' collection entry is not positive.
        DimCount = 0
        For iNumofWindows = 1 To 4
            ' For each dimension with a value > 0 increment DimCount
            If iNumofWindows = 1 Then DimString = "Width"
            If iNumofWindows = 2 Then DimString = "Height"
            If iNumofWindows = 3 Then DimString = "Short"
            If iNumofWindows = 4 Then DimString = "Head"
            For Each dimTemp In windowset.Dimensions
                If InStr(dimTemp.BackendName, DimString) > 0 And dimTemp.Value > 0 Then
                    DimCount = DimCount + 1
                ElseIf dimTemp.BackendName = NewDimension.BackendName AndAlso (InStr(NewDimension.BackendName, DimString) > 0 And NewDimension.Value > 0) Then
                    DimCount = DimCount + 1
                End If
            Next
        Next

        'Set flag to true if each dimension set is entered
        If DimCount = 4 Then bConstantRoofRunWithHeightChange = True

        'Dimension under consideration
        SidesRise = dimHeadHeight.Value - dimShortSide.Value
        ' SidesRise and SidesRun use the values before any case below edits them: height 60, short
        ' side 40, width 48 and head length 20 give SidesRise 20 and SidesRun 28.
        SidesRun = dimRun.Value - dimRise.Value

        ' Without four positive frame dimensions the Select is skipped, and only the
        ' height/short-side check further down runs.
        If bConstantRoofRunWithHeightChange = True Then
            'Compare new and old dimensions
            Select Case NewDimension.BackendName
                ' With a fixed pitch, a width change keeps the old clipped run (old width minus
                ' head length) by moving the head length with the width: old width 48, head 20 and
                ' new width 60 give head 32. If the old run no longer fits but the head is still
                ' shorter than the new width, the slope is reapplied over the new run. Otherwise
                ' the width reverts.
                Case "Overall Frame Width"
                    dimRun = NewDimension
                    'Only change Head Length
                    If bConstantRoofRise = True Then
                        'Check to see if the new value for the head length will be > 0 and < head length
                        If OldDimension.Value - dimRise.Value < dimRun.Value Then
                            'Adjust Head Base
                            dimRise.SetValueAndAnsweredBy((dimRun.Value - (OldDimension.Value - dimRise.Value)), AnsweredBy.Insert)
                        ElseIf dimRise.Value < dimRun.Value Then
                            ' SidesRun is recomputed from the new width. With head 20, new width
                            ' 25, ratio 0.5 and height 60, the run is 5 and the short side becomes
                            ' 57.5; a result at or below zero raises the height instead.
                            SidesRun = dimRun.Value - dimRise.Value
                            newHeadLength = dimHeadHeight.Value - SidesRun * newRoofPitchRatio  'the run should be greater than the rise
                            If newHeadLength <= 0 Then
                                dimHeadHeight.SetValueAndAnsweredBy(dimShortSide.Value + SidesRun * newRoofPitchRatio, AnsweredBy.Insert) 'set Opening Height to its new value
                            Else
                                dimShortSide.SetValueAndAnsweredBy(newHeadLength, AnsweredBy.Insert)     ' Adjust Short Side
                            End If
                        Else
                            'attempt to set width less than the length of the head -- reject & return
                            dimRun.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                        End If
                    Else 'change width with the roof rise unchanged
                        ' Without a pitch, a head length already shorter than the new width needs
                        ' nothing. Otherwise the head length moves by the width change when the
                        ' old run fits, and the width reverts when it does not.
                        If dimRise.Value < dimRun.Value Then
                            'head length already shorter than the width -- nothing to adjust
                        ElseIf OldDimension.Value - dimRise.Value < dimRun.Value Then
                            'Set the rise to its new value
                            dimRise.SetValueAndAnsweredBy(dimRun.Value - (OldDimension.Value - dimRise.Value), AnsweredBy.Insert)
                        Else
                            'reject new width value
                            dimRun.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                        End If
                    End If
                ' For a height change with a fixed pitch, the short side follows the height minus
                ' SidesRun times the ratio: height 70, run 28 and ratio 0.5 give short side 56.
                Case "Overall Frame Height"
                    dimHeadHeight = NewDimension
                    ' Change in Height
                    If bConstantRoofRise = True Then
                        newShortSide = dimHeadHeight.Value - SidesRun * newRoofPitchRatio
                        If newShortSide <= 0 Then
                            'Check to see if the new value for the head length will be > 0 and < Width
                            newRoofPitchRun = dimRun.Value - (dimHeadHeight.Value - dimShortSide.Value) * (windowset.Dimensions(strRunDimName).Value / windowset.Dimensions(strRiseDimName).Value)
                            If newRoofPitchRun > 0 And newRoofPitchRun < dimRun.Value Then
                                'Adjust head length
                                dimRise.SetValueAndAnsweredBy(newRoofPitchRun, AnsweredBy.Insert)
                            Else
                                'reject new value
                                dimHeadHeight.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                            End If
                        Else
                            dimShortSide.SetValueAndAnsweredBy(newShortSide, AnsweredBy.Insert)
                        End If
                    Else 'Roof Rise dimension not entered
                        'check to see if new dimension (opening height) is less or equal to shortside dimension
                        If dimHeadHeight.Value <= dimShortSide.Value Then
                            ' Without a pitch, a height at or below the short side keeps the old
                            ' drop. The slope is (old height − short side) / SidesRun, and the
                            ' short side becomes the new height minus that drop: old height 60,
                            ' short 40 and new height 35 give 15. A result at or below zero
                            ' reverts the height.
                            newRoofPitchRise = (OldDimension.Value - dimShortSide.Value) / SidesRun
                            newShortSide = dimHeadHeight.Value - (dimRun.Value - dimRise.Value) * newRoofPitchRise
                            If newShortSide <= 0 Then
                                'attempt to set height less than the length of the short side -- reject & return
                                dimHeadHeight.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                            Else
                                'Set the short side to its new value
                                dimShortSide.SetValueAndAnsweredBy(newShortSide, AnsweredBy.Insert)
                            End If
                        End If
                    End If
                ' For a short side change with a pitch, the height is sent through
                ' TrackDimensionChange as short side plus SidesRun times the ratio: 46 + 28 × 0.5
                ' = 60. The call is skipped when the Abs expression is at or below 0.0078125.
                Case "Overall Frame Short Side"
                    dimShortSide = NewDimension
                    'only change height
                    If bConstantRoofRunWithHeightChange = True Then
                        If bConstantRoofRise = True Then
                            ' Check to see if constant rise cannot be maintained due to height change
                            If Math.Abs(dimHeadHeight.Value - dimShortSide.Value + SidesRun * newRoofPitchRatio) > 0.0078125 Then
                                windowset.TrackDimensionChange(dimHeadHeight, dimShortSide.Value + SidesRun * newRoofPitchRatio, AnsweredBy.Insert)
                            End If
                        Else ' Roof rise dimension not entered
                            ' Without a pitch, only a short side that reaches the height is
                            ' adjusted. The old drop (height minus old short side) is kept and the
                            ' height moves up with it: height 60, old short 40 and new short 65
                            ' give height 85. When the old short side was not positive, the new
                            ' value reverts.
                            If dimShortSide.Value >= dimHeadHeight.Value Then
                                newRoofPitchRise = (dimHeadHeight.Value - OldDimension.Value) / SidesRun
                                If OldDimension.Value > 0 Then
                                    'change the head height
                                    If Math.Abs(dimHeadHeight.Value - dimShortSide.Value + SidesRun * newRoofPitchRise) > 0.0078125 Then
                                        windowset.TrackDimensionChange(dimHeadHeight, dimShortSide.Value + SidesRun * newRoofPitchRise, AnsweredBy.Insert)
                                    End If
                                Else
                                    'reject new Short Side value
                                    dimShortSide.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                                End If
                            End If
                        End If
                    End If

                ' Head lengths at or beyond the width, or not positive, revert. With a pitch, the
                ' short side becomes height minus the new run times the ratio: width 48, head 28,
                ' height 60 and ratio 0.5 give 50. When that lands outside 0 to the height, the
                ' height moves through TrackDimensionChange instead.
                Case "Overall Frame Head Length"
                    dimRise = NewDimension
                    'Only change Head Length
                    If dimRise.Value >= dimRun.Value Or dimRise.Value <= 0 Then
                        ' Return Head Length to its orignal value
                        dimRise.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                    ElseIf bConstantRoofRise = True Then
                        newShortSide = dimHeadHeight.Value - (dimRun.Value - dimRise.Value) * newRoofPitchRatio
                        If newShortSide >= dimHeadHeight.Value Or newShortSide <= 0 Then
                            ' Change the height because Roof Pitch cannot be maintained
                            If Math.Abs(dimHeadHeight.Value - dimShortSide.Value + SidesRun * newRoofPitchRatio) > 0.0078125 Then
                                windowset.TrackDimensionChange(dimHeadHeight, dimShortSide.Value + SidesRun * newRoofPitchRatio, AnsweredBy.Insert)
                            End If
                        Else
                            'Adjust Short Side
                            dimShortSide.SetValueAndAnsweredBy(newShortSide, AnsweredBy.Insert)
                        End If
                    End If
                ' Switching the pitch entry to Yes derives the rise from the current frame, using
                ' the run of 12 set at the top: 12 × 20 / 28 ≈ 8.57 for the example frame.
                Case "Roof Pitch Entry"
                    If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                        If dimShortSide.Value > 0 And dimHeadHeight.Value > 0 And dimRun.Value > 0 Then
                            windowset.Dimensions(strRiseDimName).SetValueAndAnsweredBy(windowset.Dimensions(strRunDimName).Value * SidesRise / SidesRun, AnsweredBy.Insert)
                        End If
                    End If
                ' A non-positive new rise reverts. Otherwise the new ratio over SidesRun sets the
                ' short side, or the height when the short side would not stay positive, and the
                ' head length is then re-solved.
                Case "Roof Pitch Rise"
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                    Else
                        newRoofPitchRatio = NewDimension.Value / windowset.Dimensions(strRunDimName).Value
                        If dimRun.Value > 0 And (dimShortSide.Value > 0 Or dimHeadHeight.Value > 0) Then   'gathering solution assuming 2 of 3 will lead to a solution
                            newShortSide = dimHeadHeight.Value - SidesRun * newRoofPitchRatio
                            If newShortSide <= 0 Then
                                'change the head height
                                If Math.Abs(dimHeadHeight.Value - dimShortSide.Value + SidesRun * newRoofPitchRatio) > 0.0078125 Then
                                    windowset.TrackDimensionChange(dimHeadHeight, dimShortSide.Value + SidesRun * newRoofPitchRatio, AnsweredBy.Insert)
                                End If
                            Else
                                dimShortSide.SetValueAndAnsweredBy(newShortSide, AnsweredBy.Insert)
                            End If
                            ' Re-solving the head length as width minus drop over ratio keeps the
                            ' edge on the new pitch. Rise 6, run 12, height 60 and width 48 give
                            ' short side 46 and head length 48 − 14 / 0.5 = 20.
                            dimRise.SetValueAndAnsweredBy(dimRun.Value - (dimHeadHeight.Value - dimShortSide.Value) / newRoofPitchRatio, AnsweredBy.Insert)
                        End If
                    End If
                ' A new run is handled like a new rise, but the ratio is the stored rise over the
                ' new run: rise 6 over run 24 gives 0.25, short side 60 − 7 = 53, and head 48 − 7
                ' / 0.25 = 20.
                Case "Roof Pitch Run"
                    If NewDimension.Value <= 0 Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                    ElseIf dimRun.Value > 0 And (dimShortSide.Value > 0 Or dimHeadHeight.Value > 0) Then    'gathering solution assuming 2 of 3 will lead to a solution
                        newRoofPitchRatio = windowset.Dimensions(strRiseDimName).Value / NewDimension.Value
                        newShortSide = dimHeadHeight.Value - SidesRun * newRoofPitchRatio
                        If newShortSide <= 0 Then
                            'change the head height
                            If Math.Abs(dimHeadHeight.Value - dimShortSide.Value + SidesRun * newRoofPitchRatio) > 0.0078125 Then
                                windowset.TrackDimensionChange(dimHeadHeight, dimShortSide.Value + SidesRun * newRoofPitchRatio, AnsweredBy.Insert)
                            End If
                        Else
                            dimShortSide.SetValueAndAnsweredBy(newShortSide, AnsweredBy.Insert)
                        End If
                        dimRise.SetValueAndAnsweredBy(dimRun.Value - (dimHeadHeight.Value - dimShortSide.Value) / newRoofPitchRatio, AnsweredBy.Insert)
                    End If
            End Select
        End If


        'begin daylight opening adjustment (SR 36843)
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso _
           Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            ' This check runs whether or not the corrections above ran, and it reads the values
            ' they left. It puts back only the changed dimension; adjustments already made to
            ' other dimensions stay.
            If NewDimension.BackendName = "Overall Frame Height" Then
                If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                End If
            End If

            If NewDimension.BackendName = "Overall Frame Short Side" Then
                If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                End If
            End If
        End If
        'end daylight opening adjustment

        'Handle the 12T50 case
        If windowset.CustomMulling AndAlso _
           windowset.ParentWindowGroup IsNot Nothing Then
            ' For a custom-mulled set that has a parent group, the parent group's
            ' ForceCalculateStartYs flag is set.
            windowset.ParentWindowGroup.ForceCalculateStartYs = True

        End If
    End Sub




    ''' <summary>
    ''' Adjusts a frame clipped on both sides. The width beyond the head length is split in half, so
    ''' each clip spans (width − head length) / 2 across and height − short side down. Corrections
    ''' run only when four matching frame dimensions are positive. With a fixed pitch, related
    ''' dimensions are solved; without one, each change is only validated.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicDoubleClipCorner(ByVal NewDimension As Dimension, _
                                                      ByVal OldDimension As Dimension, _
                                                      ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[DoubleClipCorner]>")

        Dim iNumofWindows As Integer
        Dim bConstantRoofRunWithHeightChange as Boolean
        Dim HeadwidthChange, yHeightChange as Single

        Dim bConstantRoofRise As Boolean
        Dim dimRoofPitchEntrydimension As Dimension
        Dim dimRise As Dimension = Nothing
        Dim dimRun As Dimension = Nothing
        Dim dimShortSide As Dimension = Nothing
        Dim dimHeadHeight As Dimension = Nothing
        Dim dimTemp As Dimension

        Dim SidesRise, SidesRun, newHeadLength, newRoofPitchRatio As Single
        Dim strRiseDimName, strRunDimName As String

        Dim DimString As String = Nothing
        Dim DimCount As Single
        strRiseDimName = "Roof Pitch Rise"
        strRunDimName = "Roof Pitch Run"
        ' As in the single clip, a non-positive entry is replaced by the old value before any
        ' reads.
        If NewDimension.Value <= 0 Then NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then dimShortSide = windowset.Dimensions("Overall Frame Short Side")
        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then dimHeadHeight = windowset.Dimensions("Overall Frame Height")
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then dimRun = windowset.Dimensions("Overall Frame Width")
        If Not IsNothing(windowset.Dimensions("Overall Frame Head Length")) Then dimRise = windowset.Dimensions("Overall Frame Head Length")

        ' Answering Yes sets Roof Pitch Run to 12. The entry tested below is re-read from the
        ' collection, and its Is Nothing check lets a set without Roof Pitch Entry proceed with no
        ' fixed pitch.
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            dimRoofPitchEntrydimension = NewDimension
            If NewDimension.CurrentAnswer.BackendName = "Yes" Then windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12, AnsweredBy.Insert)
        End If


        bConstantRoofRise = False
        dimRoofPitchEntrydimension = windowset.Dimensions("Roof Pitch Entry")
        If Not dimRoofPitchEntrydimension Is Nothing AndAlso dimRoofPitchEntrydimension.CurrentAnswer Is dimRoofPitchEntrydimension.Answers("Yes") Then
            If windowset.Dimensions(strRiseDimName).Value > 0 Then
                bConstantRoofRise = True
                newRoofPitchRatio = windowset.Dimensions(strRiseDimName).Value / windowset.Dimensions(strRunDimName).Value
            End If
        End If

        'Determine when opening dimensions are entered
        bConstantRoofRunWithHeightChange = False
        DimCount = 0
        ' This uses the same counting as the single clip, but the substrings include Frame, so
        ' only names containing Frame Width, Frame Height, Frame Short or Frame Head count.
        For iNumofWindows = 1 To 4
            ' For each dimension with a value > 0 increment DimCount
            If iNumofWindows = 1 Then DimString = "Frame Width"
            If iNumofWindows = 2 Then DimString = "Frame Height"
            If iNumofWindows = 3 Then DimString = "Frame Short"
            If iNumofWindows = 4 Then DimString = "Frame Head"
            For Each dimTemp In windowset.Dimensions
                If InStr(dimTemp.BackendName, DimString) > 0 And dimTemp.Value > 0 Then
                    DimCount = DimCount + 1
                ElseIf dimTemp.BackendName = NewDimension.BackendName AndAlso (InStr(NewDimension.BackendName, DimString) > 0 And NewDimension.Value > 0) Then
                    DimCount = DimCount + 1
                End If
            Next
        Next

        'Set flag to true if each dimension set is entered
        If DimCount = 4 Then bConstantRoofRunWithHeightChange = True

        'Dimension under consideration
        SidesRise = dimHeadHeight.Value - dimShortSide.Value
        SidesRun = dimRun.Value - dimRise.Value

        If bConstantRoofRunWithHeightChange = True Then
            If bConstantRoofRise = True Then
                'Compare new and old dimensions
                Select Case NewDimension.BackendName
                    ' If the new width is at or below the head length, the head length is zeroed
                    ' first. The short-side formula then reads 0 for it, so the drop is half the
                    ' new width times the ratio: width 40, ratio 0.5 and height 60 give short side
                    ' 50.
                    Case "Overall Frame Width"
                        'Only change Head Base
                        If NewDimension.Value <= windowset.Dimensions("Overall Frame Head Length").Value Then
                            windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(0, AnsweredBy.Insert)
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - ((NewDimension.Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value), AnsweredBy.Insert)
                        Else
                            ' HeadwidthChange is the across span of one clip, Run × (height −
                            ' short side) / Rise; yHeightChange is the drop the new width gives
                            ' with the head unchanged. If two spans fit, the head absorbs the
                            ' change: run 12, rise 6, height 60 and short 50 give span 20, and
                            ' width 56 gives head 16. Otherwise the short side drops.
                            HeadwidthChange = windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value
                            yHeightChange = (NewDimension.Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                            If HeadwidthChange <= 0 Or yHeightChange <= 0 Then
                                'Reject any values which are 0 or negative
                            ElseIf 2 * HeadwidthChange < NewDimension.Value Then
                                windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(NewDimension.Value - 2 * HeadwidthChange, AnsweredBy.Insert)
                            Else
                                windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - yHeightChange, AnsweredBy.Insert)
                            End If
                        End If

                    ' A height change keeps each clip's drop, (width − head) / 2 × ratio, when it
                    ' is under the new height, moving the short side with the height. Width 56,
                    ' head 16 and ratio 0.5 give drop 10, and height 70 gives short side 60.
                    Case "Overall Frame Height"
                        ' Change in Height
                        yHeightChange = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value 'the run will always be greater than the rise
                        If yHeightChange < NewDimension.Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(NewDimension.Value - yHeightChange, AnsweredBy.Insert)
                        Else
                            ' Otherwise the head length is re-solved from the new height. At or
                            ' below the short side, the short side is zeroed first, so the head
                            ' formula treats the whole height as the drop.
                            If NewDimension.Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                                windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(0, AnsweredBy.Insert)
                                windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value - 2 * windowset.Dimensions("Roof Pitch Run").Value * (NewDimension.Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value, AnsweredBy.Insert)
                            Else
                                windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value - 2 * windowset.Dimensions("Roof Pitch Run").Value * (NewDimension.Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value, AnsweredBy.Insert)
                            End If
                        End If

                    ' A short side at or above the height reverts. Otherwise the clip span comes
                    ' from the new drop, and the head fills the rest when two spans fit: height
                    ' 60, new short 55, run 12 and rise 6 give span 10, and width 56 gives head
                    ' 36. If two spans do not fit, the height is raised to the new short side plus
                    ' the current drop.
                    Case "Overall Frame Short Side"
                        'SR 36843 normal is that the height should decrease if this is true.
                        yHeightChange = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                        HeadwidthChange = windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - NewDimension.Value) / windowset.Dimensions("Roof Pitch Rise").Value
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Height").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                        ElseIf 2 * HeadwidthChange < windowset.Dimensions("Overall Frame Width").Value Then
                            windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value - (2 * HeadwidthChange), AnsweredBy.Insert)
                        Else
                            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(NewDimension.Value + yHeightChange, AnsweredBy.Insert)
                        End If


                    ' Here HeadwidthChange holds the drop, (width − new head) / 2 × ratio. A head
                    ' at or beyond the width reverts. A drop under the height lowers the short
                    ' side (width 56, head 36, ratio 0.5 and height 60 give short side 50); a
                    ' larger drop raises the height instead.
                    Case "Overall Frame Head Length"

                        'Only change Head base
                        HeadwidthChange = (windowset.Dimensions("Overall Frame Width").Value - NewDimension.Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Width").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                        ElseIf HeadwidthChange < windowset.Dimensions("Overall Frame Height").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy((windowset.Dimensions("Overall Frame Height").Value - HeadwidthChange), AnsweredBy.Insert)
                        Else
                            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + HeadwidthChange, AnsweredBy.Insert)
                        End If
                    ' Answering Yes derives the rise from the frame using the run of 12, provided
                    ' all five values are positive: 12 × (60 − 50) / ((56 − 36) / 2) = 12.
                    Case "Roof Pitch Entry"
                        If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                            If windowset.Dimensions("Overall Frame Height").Value > 0 _
                               AndAlso windowset.Dimensions("Overall Frame Width").Value > 0 _
                               AndAlso windowset.Dimensions("Overall Frame Head Length").Value > 0 _
                               AndAlso windowset.Dimensions("Overall Frame Short Side").Value > 0 _
                               AndAlso windowset.Dimensions("Roof Pitch Run").Value > 0 Then
                                windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / ((windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2), AnsweredBy.Insert)
                            End If

                        End If
                    ' For a new rise, YHeightChange is one clip's across span and newHeadLength is
                    ' the drop. The head becomes width minus two spans when a span is under half
                    ' the width: run 12, height 60, short 50 and rise 6 give span 20 and head 16.
                    ' Otherwise the short side becomes height minus the drop when that drop is
                    ' under the height; if neither holds, nothing changes.
                    Case "Roof Pitch Rise"

                        YHeightChange = windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / NewDimension.Value
                        newHeadLength = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                        If YHeightChange < windowset.Dimensions("Overall Frame Width").Value / 2 Then
                            windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value - (2 * YHeightChange), AnsweredBy.Insert)
                        ElseIf newHeadLength < windowset.Dimensions("Overall Frame Height").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newHeadLength, AnsweredBy.Insert)
                        End If

                    ' A new run is handled like a new rise, with the new run in the span and the
                    ' rise over the new run in the drop.
                    Case "Roof Pitch Run"

                        YHeightChange = NewDimension.Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / windowset.Dimensions("Roof Pitch Rise").Value
                        newHeadLength = (windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2 * windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                        If YHeightChange < windowset.Dimensions("Overall Frame Width").Value / 2 Then
                            windowset.Dimensions("Overall Frame Head Length").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Width").Value - (2 * YHeightChange), AnsweredBy.Insert)
                        ElseIf newHeadLength < windowset.Dimensions("Overall Frame Height").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newHeadLength, AnsweredBy.Insert)
                        End If

                End Select

            Else
                'Change dimension with roof rise not entered
                Select Case NewDimension.BackendName
                    ' Without a fixed pitch, a frame change reverts when the head would not be
                    ' shorter than the width or the short side not lower than the height. Rise and
                    ' run changes pass through, and Roof Pitch Entry Yes still derives a rise when
                    ' all five values are positive.
                    Case "Overall Frame Width"
                        If NewDimension.Value <= windowset.Dimensions("Overall Frame Head Length").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                        End If
                    Case "Overall Frame Height"
                        If NewDimension.Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)

                        End If
                    Case "Overall Frame Short Side"
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Height").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)

                        End If
                    Case "Overall Frame Head Length"
                        If NewDimension.Value >= windowset.Dimensions("Overall Frame Width").Value Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)

                        End If
                    Case "Roof Pitch Entry"

                        If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") AndAlso windowset.Dimensions("Overall Frame Height").Value > 0 _
                           AndAlso windowset.Dimensions("Overall Frame Width").Value > 0 _
                           AndAlso windowset.Dimensions("Overall Frame Head Length").Value > 0 _
                           AndAlso windowset.Dimensions("Overall Frame Short Side").Value > 0 _
                           AndAlso windowset.Dimensions("Roof Pitch Run").Value > 0 Then

                            windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / ((windowset.Dimensions("Overall Frame Width").Value - windowset.Dimensions("Overall Frame Head Length").Value) / 2), AnsweredBy.Insert)
                        End If

                End Select
            End If
        End If

        'begin daylight opening adjustment (SR 36843)
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso _
           Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            ' This is the same final check as in the single clip: only the changed height or short
            ' side reverts, and earlier adjustments stay.
            If NewDimension.BackendName = "Overall Frame Height" Then
                If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                End If
            End If

            If NewDimension.BackendName = "Overall Frame Short Side" Then
                If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Insert)
                End If
            End If
        End If
        'end daylight opening adjustment

        'Handle the 12T50 case
        If windowset.CustomMulling AndAlso _
           windowset.ParentWindowGroup IsNot Nothing Then
            ' For a custom-mulled set inside a group, the parent group's ForceCalculateStartYs
            ' flag is set.
            windowset.ParentWindowGroup.ForceCalculateStartYs = True

        End If
    End Sub



    ''' <summary>
    ''' Handles a full ellipse by passing the change to DimensionChangeLogicEllipseShared with False
    ''' as its last argument, then giving every window the set's height. This routine does not set
    ''' the parent group flag.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicEllipse(ByVal NewDimension As Dimension, _
                                                       ByVal OldDimension As Dimension, _
                                                       ByVal windowset As AWindowset)
        Dim win As AWindow

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Ellipse]>")

        'Call the shared logic
        DimensionChangeLogicEllipseShared(NewDimension, OldDimension, windowset, False)

        'Reset height on windows
        For Each win In windowset.Windows
            ' This runs after the shared call, so each window takes whatever height that call left
            ' on the set.
            win.Height = windowset.Height
        Next win

    End Sub




    ''' <summary>
    ''' Handles an ellipse above the springline with the same shared call, but with True as the last
    ''' argument. It leaves window heights alone and sets the parent group's ForceCalculateStartYs
    ''' for custom-mulled sets.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicEllipseAboveSpringline(ByVal NewDimension As Dimension, _
                                                                      ByVal OldDimension As Dimension, _
                                                                      ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[EllipseAboveSpringline]>")
        'Call the shared logic
        DimensionChangeLogicEllipseShared(NewDimension, OldDimension, windowset, True)

        'Handle the 12T50 case
        If windowset.CustomMulling AndAlso _
           windowset.ParentWindowGroup IsNot Nothing Then
            windowset.ParentWindowGroup.ForceCalculateStartYs = True

        End If
    End Sub
End Class
