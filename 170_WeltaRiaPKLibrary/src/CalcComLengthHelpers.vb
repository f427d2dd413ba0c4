' Offsets a closed chain of line and radius segments by a distance and keeps only the lines that
' still run forward afterwards. Each segment is offset on its own, then Fillet is called on it and
' its predecessor, and finally on the last and first segments to close the loop. A line whose
' signed length is no longer positive after filleting is dropped. If any line was dropped, the
' remaining segments go through one more pass at offset zero so that the new neighbours are
' filleted again.
Imports WeltaRia
Imports ZALDETIA.Interface.ParadigmPlus
Imports System.Math

Imports System.Collections.Generic

Partial Public Class SharedLibrary
  Inherits VSAPKLibrary

  Partial Public Class CalcComLengthHelpers
    Inherits VSACommon

#Region " Public Shared Methods "

    ''' <summary>
    ''' OffsetSegments method is used to offset to segmentlist which is passed as a parameter and returns offsetted Segments.
    ''' </summary>
    ''' <param name="SegList"> SegList is the type of segmentList which contains segments.</param>
    ''' <param name="OffsetDist">OffseteDist is the value used for offsetting segments in cetrtain direction.</param>
    ''' <returns>returns offsetted segments</returns>
    Public Overloads Shared Function OffsetSegments(ByVal SegList As WeltaRia.SegmentList, ByVal OffsetDist As Single) As WeltaRia.SegmentList

      Dim NewSegList As New WeltaRia.SegmentList

      Dim FirstSeg As WeltaRia.ISegment = Nothing
      Dim PrevSeg As WeltaRia.ISegment = Nothing
      Dim Seg As WeltaRia.ISegment
      Dim preAngles() As Double
      ' Indexed by position in SegList; a line stores the angle of its offset copy here, which is
      ' read back when that line is checked as PrevSeg. Entries for radius segments stay 0 and are
      ' never read, because only lines are checked.
      ReDim preAngles(SegList.Count - 1)

      Dim LineSegment1 As WeltaRia.LineSegment
      Dim valid As Boolean = True
      Dim oCurSeg As WeltaRia.ISegment = Nothing
      Dim i As Integer = 0

      For Each Seg In SegList
        If Seg.SegmentType = WeltaRia.SegmentTypes.Line Then
          oCurSeg = OffsetLine(CType(Seg, WeltaRia.LineSegment), OffsetDist)
          preAngles(i) = SharedLibrary.DrawingHelpers.GetAngle(CType(oCurSeg, WeltaRia.LineSegment))
        ElseIf Seg.SegmentType = WeltaRia.SegmentTypes.Radius Then
          oCurSeg = OffsetRadius(CType(Seg, WeltaRia.RadiusSegment), OffsetDist)
        End If

        ' A segment is added only after it has been filleted with its successor, so its final
        ' shape is known when its length is checked. The first segment is added here on the second
        ' iteration, but it is filleted again with the last segment below.
        If Not PrevSeg Is Nothing Then
          Fillet(PrevSeg, oCurSeg)
          If PrevSeg.SegmentType = WeltaRia.SegmentTypes.Line Then
            LineSegment1 = CType(PrevSeg, WeltaRia.LineSegment)
            Dim Dist As Double
            ' Signed length along the recorded direction: the X change divided by cos(angle), or
            ' the Y change divided by sin(angle) for a vertical line, whose zero X change would
            ' otherwise give 0. With a recorded angle of 0, a line from X 0 to X 10 gives 10 and
            ' is kept; if filleting pulled its end back to X -2, it gives -2 and is dropped.
            If (LineSegment1.EndX = LineSegment1.StartX) Then
              Dist = (LineSegment1.EndY - LineSegment1.StartY) / (System.Math.Sin(preAngles(i - 1)))
            Else
              Dist = (LineSegment1.EndX - LineSegment1.StartX) / (System.Math.Cos(preAngles(i - 1)))
            End If
            If (Dist > 0) Then
              NewSegList.Add(PrevSeg)
            Else
              valid = False
            End If
          Else
            NewSegList.Add(PrevSeg)
          End If
        End If

        PrevSeg = oCurSeg
        If FirstSeg Is Nothing Then FirstSeg = PrevSeg
        i = i + 1
      Next

      ' Closes the loop. Here i equals the segment count, so preAngles(i - 1) below is the angle
      ' of the last segment.
      Fillet(PrevSeg, FirstSeg)

      If Not IsNothing(PrevSeg) Then
        If PrevSeg.SegmentType = WeltaRia.SegmentTypes.Line Then
          LineSegment1 = CType(PrevSeg, WeltaRia.LineSegment)
          Dim Dist As Double
          If (LineSegment1.EndX = LineSegment1.StartX) Then
            Dist = (LineSegment1.EndY - LineSegment1.StartY) / (System.Math.Sin(preAngles(i - 1)))
          Else
            Dist = (LineSegment1.EndX - LineSegment1.StartX) / (System.Math.Cos(preAngles(i - 1)))
          End If
          If (Dist > 0) Then
            NewSegList.Add(PrevSeg)
          Else
            valid = False
          End If
        Else
          NewSegList.Add(PrevSeg)
        End If
      End If

      ' The first segment was already added, but the closing fillet may have changed it. It is
      ' checked again and removed if its signed length is no longer positive.
      If Not IsNothing(FirstSeg) Then
        If FirstSeg.SegmentType = WeltaRia.SegmentTypes.Line Then
          LineSegment1 = CType(FirstSeg, WeltaRia.LineSegment)
          Dim Dist As Double
          If (LineSegment1.EndX = LineSegment1.StartX) Then
            Dist = (LineSegment1.EndY - LineSegment1.StartY) / (System.Math.Sin(preAngles(0)))
          Else
            Dist = (LineSegment1.EndX - LineSegment1.StartX) / (System.Math.Cos(preAngles(0)))
          End If
          If (Dist <= 0) Then
            valid = False
            NewSegList.Remove(FirstSeg)
          End If
        End If
      End If
      ' The recursive call uses offset 0, so it cannot recurse again. It reprocesses the kept
      ' segments and fillets the pairs that now neighbour each other where lines were removed.
      If Not valid And OffsetDist <> 0 Then
        NewSegList = OffsetSegments(NewSegList, 0)
      End If

      OffsetSegments = NewSegList

    End Function
    ''' <summary> Get tube angle components for every analyzed configurations</summary>
    ''' <param name="oWindows">WindowList</param>
    Public Overloads Shared Function GetConfigurationsCompSegs(ByVal oWindows As WeltaRia.WindowList) As CompSegment()

      ' Forwards the call with both flags set to False.
      Return GetConfigurationsCompSegs(oWindows, False, False)
    End Function

#End Region


  End Class

End Class
