' Picks price modifiers for one unit and writes them into winPMC, recording each one through
' AddPricingHistory. Dispatcher methods branch on frame width, and then on frame height combined
' with an IsAllPVCSill custom condition. They hand off to leaf methods, which set "Base Price"
' from the jamb depth answer. The custom condition is computed once and cached on winProps through
' the CF_IsAllPVCSill / CFNotSet_IsAllPVCSill pair, so every dispatcher reuses the first result.
' The two hardware methods write lock modifiers. One of them subtracts from values already in the
' container, so its result depends on what was set before it runs.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports ZALDETIA.Data
Imports ZALDETIA.DataLayer.QuestionData
Imports WeltaRia
Imports ZALDETIA.PKExtension
Imports ZALDETIA.PKUserExtension
Imports QuestionData = ZALDETIA.Data.QuestionData

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Leaf rule: the jamb depth answer is compared with exact strings that include the inch mark,
    ''' so any other answer, or a differently spaced one, leaves "Base Price" untouched. wsProps and
    ''' gaProps are accepted but not read.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79457(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
' Declared Single, so the integer literals below widen to Single before they are stored and
' logged.
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			' This test and the one below check disjoint answer pairs, so at most one of the two
			' blocks runs per call.
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 6150
				' For an "=" entry the logged contribution equals the resulting value, so both
				' history arguments carry the same number, e.g. 6150 and 6150.
				tmpContValue = tmpModValue
				' SetPriceModValue overwrites "Base Price" rather than adding to it, so if several
				' leaf methods run for the same container, the last one wins.
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				' The history call logs the modifier name, the new value, the unit, the "="
				' operation and the contribution; the -1 arguments are passed identically in every
				' history call here.
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65508, tmpContValue, False)
			End If

			
			' The deeper jamb answers, "6 5/8" and "7 1/4", map to the higher price, 7 1/4" giving
			' 6297 instead of 6150.
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 6297
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65507, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Same shape as R79457, with prices 8232 for the shallower pair and 8406 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79456(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8232
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79455, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8406
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79454, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Splits on frame height, and the split point depends on the sill: non-PVC units go low when
    ''' height is at most 81.1875, PVC units when height is at most 81.5. The two halves cover
    ''' complementary ranges whenever D24_FrameHeightFree is visible, so exactly one leaf runs; when
    ''' it is hidden, neither runs.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R65506(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim bCondition As Boolean

			
			' First half of "low": the height is within the non-PVC limit and the sill is not
			' all-PVC.
			bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                ' Single-line If with a colon: both the assignment and the flag reset happen only
                ' when the flag is still set. CustomCondition therefore runs at most once per
                ' winProps, and later checks in any method read the cached CF_IsAllPVCSill.
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            ' Second half of "low", tried only if the first failed. Example: height 81.3 with a
            ' PVC sill fails the first test (81.3 > 81.1875) but passes here (81.3 <= 81.5), so
            ' R79461 is called.
            If Not bCondition Then
				bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            ' bCondition is now true exactly for (height <= 81.1875 and not PVC) or (height <=
            ' 81.5 and PVC).
            If bCondition Then
						Call Me.GeneratePriceMods_PB7_R79461(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

			
			' Mirror of the low branch. With height 81.3 and a non-PVC sill, this first test
			' passes, so R79460 runs instead of R79461.
			bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            If Not bCondition Then
				' A PVC sill only counts as "high" above 81.5. Example: height 81.4 with PVC fails
				' here and was already priced low above.
				bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            If bCondition Then
						' Reached for (height > 81.1875 and not PVC) or (height > 81.5 and PVC),
						' the complement of the low branch.
						Call Me.GeneratePriceMods_PB7_R79460(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

		End Sub

    ''' <summary>
    ''' Leaf for the low-height case of the first frame-height split: 6946 for the 5 1/2" or 5 3/8"
    ''' jamb, 7120 for 6 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79461(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 6946
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65504, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 7120
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65503, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Leaf for the high-height case of the first frame-height split: 8232 for the shallower jamb
    ''' pair, 8406 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79460(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8232
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79459, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8406
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79458, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Routes on frame width: a width above 0 and up to 116.1875 goes to R63264, above 116.1875 and
    ''' up to 138.1875 goes to R63265. A width of 0 or less, a width above 138.1875, or a hidden
    ''' D5_FrameWidthFree calls nothing, leaving "Base Price" as it was.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63213(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
			
			' The outer test excludes zero and negative widths; the inner test repeats the
			' visibility check and adds the upper bound.
			If winProps.DV5_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) Then
				
			If winProps.DV5_FrameWidthValue <= 116.1875 AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) Then
						Call Me.GeneratePriceMods_PB7_R63264(wsProps, winProps, gaProps, winPMC, iUnit)
			    End If

			End If

			
			' The lower bound is exclusive, so a width of exactly 116.1875 belongs to the first
			' band only and never reaches both branches.
			If winProps.DV5_FrameWidthValue > 116.1875 AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) Then
				
			If winProps.DV5_FrameWidthValue <= 138.1875 AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) Then
						Call Me.GeneratePriceMods_PB7_R63265(wsProps, winProps, gaProps, winPMC, iUnit)
			    End If

			End If

		End Sub

    ''' <summary>
    ''' Same height and PVC-sill split as R65506, used for the narrower width band, routing low
    ''' heights to R79464 and high heights to R79465.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63264(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim bCondition As Boolean

			
			' At this point CF_IsAllPVCSill may already be cached from an earlier dispatcher on
			' the same winProps, in which case CustomCondition is not called again.
			bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            If Not bCondition Then
				bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            If bCondition Then
						' Reached for (height <= 81.1875 and not PVC) or (height <= 81.5 and PVC).
						Call Me.GeneratePriceMods_PB7_R79464(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

			
			bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            If Not bCondition Then
				bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            If bCondition Then
						' Reached for the complementary range, so with a visible height exactly
						' one of the two leaves runs.
						Call Me.GeneratePriceMods_PB7_R79465(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

		End Sub

    ''' <summary>
    ''' Base price for narrow width and low height: 6934 for the shallower jamb pair, 7081 for the
    ''' deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79464(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 6934
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79463, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 7081
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79462, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Base price for narrow width and high height: 8257 for the shallower jamb pair, 8404 for the
    ''' deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79465(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8257
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64270, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8404
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64271, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Same height and PVC-sill split, for the wider band (116.1875 to 138.1875), routing low
    ''' heights to R79469 and high heights to R79468.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63265(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim bCondition As Boolean

			
			bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            If Not bCondition Then
				bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            If bCondition Then
						' Low height in the wider band, e.g. height 80 with any sill, since 80 is
						' within both limits.
						Call Me.GeneratePriceMods_PB7_R79469(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

			
			bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            If Not bCondition Then
				bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
				If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            If bCondition Then
						' High height in the wider band, e.g. height 82 with any sill, since 82 is
						' above both limits.
						Call Me.GeneratePriceMods_PB7_R79468(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

		End Sub

    ''' <summary>
    ''' The answers are tested in the reverse order from the other leaves, which does not change the
    ''' result because OrElse over equality tests is order-independent. Prices are 7215 for the
    ''' shallower pair and 7389 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79469(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 7215
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64274, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 7389
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64275, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Base price for the wider band at high height: 8685 for the shallower jamb pair, 8859 for the
    ''' deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79468(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8685
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79467, tmpContValue, False)
			End If

			
			If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 8859
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Base Price", tmpModValue)
				Me.AddPricingHistory("Base Price", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79466, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Hardware rule: with branding "Oreana" and lock type "Mortise One Point", the keyed option
    ''' picks which named modifier is written. The two keyed answers differ, so at most one block
    ''' runs.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82028(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			' All three answers must match exactly; any other branding, lock type or keyed option
			' leaves both modifiers unset by this method.
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" Then
				tmpModValue = 0
				' The value stays 0 because nothing is added. It is still set and logged, so
				' "Mortise No Keylock" is present in the container and the history with a zero
				' amount.
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Mortise No Keylock", tmpModValue)
				Me.AddPricingHistory("Mortise No Keylock", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64100, tmpContValue, False)
			End If

			
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" Then
				tmpModValue = 0
				' The keyed variant adds 74, so "Mortise With Keylock" is set to 74 under an "="
				' entry.
				tmpModValue = tmpModValue + 74
				tmpContValue = tmpModValue
				winPMC.SetPriceModValue("Mortise With Keylock", tmpModValue)
				Me.AddPricingHistory("Mortise With Keylock", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 82031, tmpContValue, False)
			End If

		End Sub

    ''' <summary>
    ''' Unlike the other methods, this one adjusts existing container values instead of assigning
    ''' fresh ones. Each branch lowers a named modifier by 201, so the outcome depends on what the
    ''' container held when it was called.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R82030(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim tmpModValue As Single
Dim tmpContValue As Single

			
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" Then
				tmpModValue = 0
				' tmpContValue captures the 201 before tmpModValue is replaced by the subtraction
				' result, so the history logs both the amount removed and the new total.
				tmpModValue = tmpModValue + 201
				tmpContValue = tmpModValue
				' Reads the current value and subtracts 201. Example: if the container held 450,
				' the new value is 249.
				tmpModValue = winPMC.GetPriceModValue("Metallic Mortise With keylock") - tmpModValue
				winPMC.SetPriceModValue("Metallic Mortise With keylock", tmpModValue)
				' Logged with the "-" operation: the new total is in the value argument and 201 in
				' the contribution argument.
				Me.AddPricingHistory("Metallic Mortise With keylock", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "-", 64101, tmpContValue, False)
			End If

			
			' Same subtraction applied to the no-keylock modifier. The keyed option test is the
			' opposite of the one above, so only one of the two names is reduced per call.
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Mortise One Point" AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" Then
				tmpModValue = 0
				tmpModValue = tmpModValue + 201
				tmpContValue = tmpModValue
				tmpModValue = winPMC.GetPriceModValue("Metallic Mortise No keylock") - tmpModValue
				winPMC.SetPriceModValue("Metallic Mortise No keylock", tmpModValue)
				' As above, the history receives the reduced value, the "-" operation and the 201
				' contribution.
				Me.AddPricingHistory("Metallic Mortise No keylock", tmpModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "-", 82029, tmpContValue, False)
			End If

		End Sub

End Class
