' Chooses price book 1 or 7 from the first window in m_Common.Windows and its parent windowset,
' using case-insensitive substring tests on product type text and series numbers, where the first
' matching branch wins.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia
Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing
    <JitInPKCaching()> _
    Public Function ChoosePriceBook_PB1() As Integer

        ' With no windows this returns 1 at once, so the Count > 0 check below always holds.
        If m_Common.Windows.Count = 0 Then Return 1

        Dim lCurWnd As AWindow = Nothing, lCurWndSet As AWindowset = Nothing, oWIPB1 As WindowInfo_ChoosePB1, oWSPB1 As WindowSetInfo_ChoosePB1

        If m_Common.Windows.Count > 0 Then
            lCurWnd = m_Common.Windows.Item(0)
            lCurWndSet = lCurWnd.ParentWindowset
        End If

        oWIPB1 = New WindowInfo_ChoosePB1(lCurWnd)
        oWSPB1 = New WindowSetInfo_ChoosePB1(lCurWndSet)

        ' Order matters. Entry, Swinging, Garden or window series 20 return 1 before Sliding is
        ' tested, so a type such as "Sliding Garden" gets 1.
        If Not String.IsNullOrEmpty(oWIPB1.sPType) AndAlso oWIPB1.sPType.IndexOf("Entry", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return 1
        ElseIf Not String.IsNullOrEmpty(oWIPB1.sPType) AndAlso oWIPB1.sPType.IndexOf("Swinging", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return 1
        ElseIf Not String.IsNullOrEmpty(oWIPB1.sPType) AndAlso oWIPB1.sPType.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return 1
        ElseIf oWIPB1.iSeriesID = 20 Then
            Return 1
        ElseIf Not String.IsNullOrEmpty(oWIPB1.sPType) AndAlso oWIPB1.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return 7
        ElseIf Not String.IsNullOrEmpty(oWSPB1.sWSBasePType) AndAlso oWSPB1.sWSBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Return 7
        ElseIf oWSPB1.iWSSeries <> 14 AndAlso oWSPB1.iWSSeries <> 13 Then
            Return 7
        Else
            Return 1
        End If

    End Function

End Class
