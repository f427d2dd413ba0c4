' Draws a round frame as a series of concentric circles: the outer frame, any additional detail
' rings, the glass and the daylight opening. DrawMeLayers reads sizes from m_AL and adds one named
' LayerContainer per ring to the caller's list. It also stores the glass and daylight-opening
' bounds and arc segments on the first Glass entry. GetDecimal snaps a number to a fixed step and
' is used here to trim each arc's sweep. GetFraction builds whole-and-fraction text using the same
' step.
#Region "Imports"
Imports System.Math
Imports ZALDETIA.DataLayer
Imports System.Data.OleDb
Imports ZALDETIA.DocumentManagement
Imports DorroTo.RenderControl
Imports DorroTo.RenderControlHelpers
Imports DorroTo.RenderControl.Primes
#End Region

Public Class FullCircle
    Inherits Parametric


    ''' <summary>
    ''' Fills oALLayers from outside to inside and stops after the daylight-opening ring. The
    ''' returned oALPrimes is never filled; callers must read the layers from oALLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oALPrimes As New ArrayList

        ' A missing or empty glass list gets a new Glass, which is added at the end. Otherwise the
        ' first existing Glass is reused and its contents are rebuilt in place.
        Dim CreateGlass As Boolean
        If Me.glass Is Nothing Then
            glass = New GlassList
            CreateGlass = True
        Else
            If glass.Count > 0 Then
                CreateGlass = False
            Else
                CreateGlass = True
            End If
        End If

        Dim Diameter As Double = m_AL.Item("Frame Width").f
        Dim strName As String
        Dim SO As Single

        Dim StartX As Double = m_AL.Item("StartX").f
        Dim StartY As Double = m_AL.Item("StartY").f
        Dim SL As Single 'Sill Level for primes below frame

        Dim GlassHeadOffset As Single = m_AL.Item("Glass Head Offset").f
        Dim DaylightOpeningHeadOffsetfromGlass As Single = m_AL.Item("Daylight Opening Head Offset from Glass").f
        Dim [Continue] As Boolean = True
        Dim IsGlass As Boolean = False
        Dim IsDO As Boolean = False

        Dim G As Glass
        If CreateGlass Then
            G = New Glass
        Else
            G = glass.Item(0)
        End If

        ' The primes and segments are cleared so that a reused Glass doesn't collect arcs from
        ' earlier redraws.
        G.oPC.ClearPrimes()
        G.GlassSegments.Clear()
        G.DOSegments.Clear()

        Dim ctr As Integer
        Do While [Continue]

            ' SO is the inset from the outer circle. A layer whose "Additional Detail n Sill
            ' Offset" key exists keeps the previous SO and state. Otherwise the first such layer
            ' becomes glass (SO = GlassHeadOffset) and the next becomes the daylight opening (SO =
            ' both offsets added). The loop only ends at the daylight opening, so that step must
            ' be reached.
            If ctr = 0 Then
                'First layer
                SO = 0
            Else
                If Not IsNothing(m_AL.Item("Additional Detail " & ctr & " Sill Offset")) Then
                    'Do nothing. Draw it as normal.
                Else
                    'Subsequent layers
                    If Not IsGlass Then
                        SO = GlassHeadOffset
                        IsGlass = True
                    Else
                        SO = (GlassHeadOffset + DaylightOpeningHeadOffsetfromGlass)
                        IsDO = True
                    End If
                End If

            End If

            ' Insetting by SO on every side keeps a square box around the smaller circle. For
            ' example, Diameter 40 and SO 1 give a box at StartX+1, StartY+1 that is 38 wide and
            ' 38 high.
            Dim Top As Double = (StartY + SO)
            Dim CZLength As Double = (StartX + SO)
            Dim Start As Double = 0
            Dim On_distance As Double = PI * 2

            Dim CU As DrawRegion
            Dim layerName As String
            Dim layerContainer As LayerContainer

            ' Only the daylight-opening ring gets the screening fill. The frame, glass and detail
            ' rings get the grainy fill.
            If IsDO Then
                CU = New DrawRegion(PrimeFill.ScreeningUsingBackchannel)
            Else
                CU = New DrawRegion(PrimeFill.Grainy) 'Background

            End If


            If IsDO Then
                G.DOStartX = CSng(CZLength)
                G.DOStartY = CSng(Top)
                G.DOWidth = CSng(Diameter - (2 * SO))
                G.DOHeight = CSng(Diameter - (2 * SO))
            ElseIf IsGlass Then
                G.StartX = CSng(CZLength)
                G.StartY = CSng(Top)
                G.Width = CSng(Diameter - (2 * SO))
                G.Height = CSng(Diameter - (2 * SO))
            End If


            ' Every ring shares the centre (StartX + D/2, StartY + D/2) and has radius D/2 − SO.
            ' The sweep of 2π ≈ 6.283185 is rounded down to a 1/128 step: 0.283185 × 128 ≈ 36.2,
            ' numerator 36, giving 6.28125, just under a full turn.
            CU.AddArc(CSng(StartX + (Diameter / 2)), CSng(StartY + (Diameter / 2)), CSng(((Diameter / 2) - SO)), CSng(Start), GetDecimal(CSng(On_distance - Start), 0.0078125, RoundDirection.Down))

            If IsDO Then
                G.DOSegments.AddRadiusSegment(CSng((Diameter / 2) - SO), CSng(StartX + (Diameter / 2)), CSng(StartY + (Diameter / 2)), CSng(Start), GetDecimal(CSng(On_distance - Start), 0.0078125, RoundDirection.Down))
            ElseIf IsGlass Then
                G.GlassSegments.AddRadiusSegment(CSng((Diameter / 2) - SO), CSng(StartX + (Diameter / 2)), CSng(StartY + (Diameter / 2)), CSng(Start), GetDecimal(CSng(On_distance - Start), 0.0078125, RoundDirection.Down))
            End If


            ' Layer 0 is always named "Outside Frame", even though SO is zero there. Detail rings
            ' never set IsGlass, so they get the generic name.
            If ctr = 0 Then
                strName = "Outside Frame"
            ElseIf IsGlass Then
                If IsDO Then
                    strName = "Daylight Opening"
                Else
                    strName = "Glass"
                End If
            Else
                strName = "Additional Detail"
            End If

            layerContainer = New LayerContainer(strName)
            layerContainer.AddPrime(CU)
            oALLayers.Add(layerContainer)
            ctr = (ctr + 1)

            ' The new Glass is added to the list only after its daylight-opening data has been
            ' set.
            If IsDO Then
                [Continue] = False
                If CreateGlass Then
                    glass.Add(G)
                End If
            End If

        Loop
        Return oALPrimes

    End Function


    Enum RoundDirection
        Nearest
        Up
        Down
    End Enum
    ''' <summary>
    ''' Splits Number into its whole part and fraction, then rounds the fraction to a multiple of
    ''' Tolerance. CInt picks the nearest step first. Up and Down then move it one step if it lies
    ''' on the wrong side. For example, 2.3 with Tolerance 0.25 and Up gives numerator 1 (0.25);
    ''' because 0.3 &gt; 0.25 it moves to 0.5, returning 2.5. A result of 1 or more carries into the
    ''' whole part.
    ''' </summary>
    Private Function GetDecimal(ByVal Number As Single, ByVal Tolerance As Single, Optional ByVal RoundDirection As RoundDirection = RoundDirection.Nearest) As Single
        Dim Decimals As Integer
        Dim RoundNumber As Single, Fraction As Single, numerator As Single, denominator As Single, wholeNumber As Single

        ' The whole part is cut from the number's text up to the "." when one exists.
        If InStr(Number, ".") > 0 Then
            wholeNumber = Mid(Number, 1, InStr(Number, ".") - 1)
        Else
            wholeNumber = Fix(Number)
        End If

        Fraction = (Number - wholeNumber)
        Decimals = 1 / Tolerance

        numerator = CInt(Fraction * Decimals)

        RoundNumber = numerator / Decimals

        If RoundDirection = WeltaRia.Parametrics.FullCircle.RoundDirection.Up Then
            If Fraction > RoundNumber Then RoundNumber += Tolerance
        ElseIf RoundDirection = WeltaRia.Parametrics.FullCircle.RoundDirection.Down Then
            If Fraction < RoundNumber Then RoundNumber -= Tolerance
        End If

        If RoundNumber <= 0 Then
            RoundNumber = 0
        ElseIf RoundNumber >= 1 Then
            wholeNumber += 1
            RoundNumber = 0
        End If

        If Len(RoundNumber) > 0 Then
            GetDecimal = wholeNumber + RoundNumber
        Else
            GetDecimal = wholeNumber
        End If


    End Function
    ''' <summary>
    ''' For example, 2.375 with Tolerance 1/16 gives Decimals 16 and numerator 6. Halving reduces
    ''' this to 3/8, returning "2-3/8". A zero fraction returns only the whole number, and zero
    ''' returns "0".
    ''' </summary>
    Private Function GetFraction(ByVal Number As Single, ByVal Tolerance As Single, Optional ByVal RoundDirection As RoundDirection = RoundDirection.Nearest) As String
        Dim Decimals As Integer
        Dim RoundNumber As Single, Fraction As Single, numerator As Single, denominator As Single, wholeNumber As Single
        Dim RoundNumberText As String, WholeNumberText As String

        RoundNumber = GetDecimal(Number, Tolerance, RoundDirection)

        If InStr(Number, ".") > 0 Then
            wholeNumber = Mid(Number, 1, InStr(Number, ".") - 1)
        Else
            wholeNumber = Number
        End If

        Fraction = (Number - wholeNumber)
        Decimals = 1 / Tolerance

        numerator = CInt(Fraction * Decimals)

        ' Halving while both numbers are even reduces the fraction. This works because Decimals
        ' comes from a power-of-two tolerance. A zero numerator halves Decimals down to 1 and
        ' produces no fraction text.
        While CInt(numerator / 2) = numerator / 2 And CInt(Decimals / 2) = Decimals / 2
            numerator = numerator / 2
            Decimals = Decimals / 2
        End While

        If numerator > 0 And Decimals > 0 Then
            RoundNumberText = numerator & "/" & Decimals
        End If

        If wholeNumber > 0 Then
            WholeNumberText = wholeNumber
        End If

        If Len(RoundNumberText) > 0 Then
            If Len(WholeNumberText) > 0 Then
                WholeNumberText = wholeNumber & "-" & RoundNumberText
            Else
                WholeNumberText = RoundNumberText
            End If
        End If

        If Len(WholeNumberText) <= 0 Then
            WholeNumberText = "0"
        End If

        GetFraction = WholeNumberText

    End Function
End Class
