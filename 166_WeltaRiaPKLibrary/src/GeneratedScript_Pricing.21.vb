' Adds to the pricing class a step that, for stationary panels only, runs three other price-mod
' routines in a fixed order, handing each the same wrap, window set, window, grille and container
' arguments together with the unit number.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    <WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB1_R56951(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' For any other product type the routine returns without calling anything.
        If winProps.iPType = ProductTypes.eStationaryPanel Then
            ' The three calls share winPMC and run in the order 56916, 56927, 56917, which is not
            ' numeric, so any change to that container by one call is visible to the calls after
            ' it.
            Call GeneratePriceMods_PB1_R56916(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
            Call GeneratePriceMods_PB1_R56927(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
            Call GeneratePriceMods_PB1_R56917(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
	End Sub

End Class
