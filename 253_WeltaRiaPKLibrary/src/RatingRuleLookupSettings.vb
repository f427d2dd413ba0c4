' Bundles the criteria a rating lookup uses (rating group and type names, dimension, lookup and
' comparison kinds, unit width and height, and minimum overall, positive and negative ratings)
' together with the window the lookup came from. ToString renders them as tab-indented lines for
' logging. RatingRuleLookupSettingComparer defines value equality over the same criteria while
' leaving SourceWindow out. Two settings objects built separately for the same lookup can
' therefore share one entry in a dictionary or hash set that uses the comparer.
Imports System.Text

''' <summary>
''' An object for caching settings looked up by the GetApplicableRating_ methods
''' </summary>
''' <remarks></remarks>
Public Class RatingRuleLookupSettings

    Public RatingGroupName As String
    Public RatingType As String
    Public DimensionType As RatingDimensionType
    Public RatingLookupType As RatingLookupType
    Public RatingComparisonType As RatingComparisonType

    Public UnitWidth As Single
    Public UnitHeight As Single
    Public MinimumOverallRating As Single
    Public MinimumPositiveRating As Single
    Public MinimumNegativeRating As Single

    ''' <summary>
    ''' Carried along for the caller but ignored by the comparer, so settings from different windows
    ''' with equal criteria count as equal.
    ''' </summary>
    Public SourceWindow As AWindow

    Public Sub New()

    End Sub

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.AppendFormat("{0}RatingType: '{1}'", vbTab, Me.RatingType).AppendLine()
        sb.AppendFormat("{0}RatingGroup: '{1}'", vbTab, RatingGroupName).AppendLine()
        sb.AppendFormat("{0}DimensionType: '{1}-{2}'", vbTab, CInt(DimensionType), DimensionType.ToString).AppendLine()
        sb.AppendFormat("{0}LookupType: '{1}-{2}'", vbTab, CInt(Me.RatingLookupType), Me.RatingLookupType.ToString).AppendLine()
        sb.AppendFormat("{0}ComparisonType: '{1}-{2}'", vbTab, CInt(Me.RatingComparisonType), Me.RatingComparisonType.ToString).AppendLine()
        ' G9 gives enough significant digits to round-trip any Single, so two widths that differ
        ' only in late digits still print differently.
        sb.AppendFormat("{0}Width: '{1}'", vbTab, UnitWidth.ToString("G9")).AppendLine()
        sb.AppendFormat("{0}Height: '{1}'", vbTab, UnitHeight.ToString("G9")).AppendLine()
        ' Minimums are printed only when positive and rounded with CInt, which rounds half to
        ' even: 2.5 prints as 2, 3.5 as 4.
        If MinimumOverallRating > 0 Then
            sb.AppendFormat("{0}MinOverall: '{1}'", vbTab, CInt(MinimumOverallRating)).AppendLine()
        End If
        If MinimumPositiveRating > 0 Then
            sb.AppendFormat("{0}MinPositive: '{1}'", vbTab, CInt(MinimumPositiveRating)).AppendLine()
        End If
        If MinimumNegativeRating > 0 Then
            sb.AppendFormat("{0}MinNegative: '{1}'", vbTab, CInt(MinimumNegativeRating))
        End If
        Return sb.ToString
    End Function
End Class

''' <summary>
''' Equals and GetHashCode look at the same ten fields, which keeps equal objects on equal hash
''' codes.
''' </summary>
Public Class RatingRuleLookupSettingComparer
    Implements System.Collections.Generic.IEqualityComparer(Of RatingRuleLookupSettings)

    ''' <summary>
    ''' Returns at the first differing field. The Single fields are compared exactly, so 100 and
    ''' 100.0001 differ. VB's &lt;&gt; on strings treats Nothing and an empty string alike, matching
    ''' GetHashCode, where appending Nothing adds no text.
    ''' </summary>
    Public Function [Equals](ByVal x As RatingRuleLookupSettings, ByVal y As RatingRuleLookupSettings) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of RatingRuleLookupSettings).Equals
        If x.DimensionType <> y.DimensionType Then
            Return False
        End If
        If x.MinimumNegativeRating <> y.MinimumNegativeRating Then
            Return False
        End If
        If x.MinimumOverallRating <> y.MinimumOverallRating Then
            Return False
        End If
        If x.MinimumPositiveRating <> y.MinimumPositiveRating Then
            Return False
        End If
        If x.RatingComparisonType <> y.RatingComparisonType Then
            Return False
        End If
        If x.RatingGroupName <> y.RatingGroupName Then
            Return False
        End If
        If x.RatingLookupType <> y.RatingLookupType Then
            Return False
        End If
        If x.RatingType <> y.RatingType Then
            Return False
        End If
        If x.UnitHeight <> y.UnitHeight Then
            Return False
        End If
        If x.UnitWidth <> y.UnitWidth Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Concatenates the fields without separators and hashes the result, so different objects can
    ''' yield the same text: minimum negative 1 with minimum overall 23 and minimum negative 12 with
    ''' minimum overall 3 both give '123'. That only causes a hash collision, which Equals then
    ''' resolves.
    ''' </summary>
    Public Overloads Function GetHashCode(ByVal obj As RatingRuleLookupSettings) As Integer Implements System.Collections.Generic.IEqualityComparer(Of RatingRuleLookupSettings).GetHashCode
        Dim sb As New System.Text.StringBuilder
        ' Only an object whose runtime type name is exactly RatingRuleLookupSettings contributes
        ' fields; any other instance hashes the empty string.
        If obj.GetType.Name = "RatingRuleLookupSettings" Then
            Dim oRatingRuleLookupSettings As RatingRuleLookupSettings = TryCast(obj, PKLibrary.RatingRuleLookupSettings)
            If oRatingRuleLookupSettings IsNot Nothing Then
                sb.Append(oRatingRuleLookupSettings.DimensionType.ToString)
                sb.Append(oRatingRuleLookupSettings.MinimumNegativeRating.ToString)
                sb.Append(oRatingRuleLookupSettings.MinimumOverallRating.ToString)
                sb.Append(oRatingRuleLookupSettings.MinimumPositiveRating.ToString)
                sb.Append(oRatingRuleLookupSettings.RatingComparisonType.ToString)
                sb.Append(oRatingRuleLookupSettings.RatingGroupName)
                sb.Append(oRatingRuleLookupSettings.RatingLookupType.ToString)
                sb.Append(oRatingRuleLookupSettings.RatingType)
                sb.Append(oRatingRuleLookupSettings.UnitHeight.ToString)
                sb.Append(oRatingRuleLookupSettings.UnitWidth.ToString)
            End If
        End If
        Return sb.ToString.GetHashCode
    End Function
End Class
