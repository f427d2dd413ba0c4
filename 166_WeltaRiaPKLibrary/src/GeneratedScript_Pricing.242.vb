' Sets a "Base Price" for a unit by walking a tree of private generator methods, where each level
' tests answers held on winProps and hands control to the next. Each leaf either looks up a named
' pricing table keyed by the containing unit's width or sets a fixed amount. It then writes that
' amount to winPMC and records the step through AddPricingHistory. Branches are chosen by base
' jamb depth answer, series, product type, frame width band and frame height, with the height
' split moved by the all-PVC-sill condition. That condition is computed lazily and cached on
' winProps, so sibling branches share one answer, while wsProps and gaProps are only passed along.
Option Strict Off
Option Explicit On

Imports System
Imports ZALDETIA.Language.VisualBasicLanguageVSA
Imports ZALDETIA.VisualStudioForApplications.Script
Imports ZALDETIA.VisualStudioForApplications.Interfaces
Imports ZALDETIA.VisualStudioForApplications
Imports ZALDETIA.DataConversion.VSA
Imports WeltaRia
Imports ZALDETIA.Language
Imports ZALDETIA.DataAccess.VSA
Imports ZALDETIA.Messaging.VSA
Imports ZALDETIA.Framework.VSA
Imports WeltaRia.Data

Imports WeltaRia.Data.Util

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "Custom Generator Methods"

    ''' <summary>
    ''' Routes a unit by its base jamb depth answer to one of two base-price leaves. If the answer
    ''' matches neither group, nothing is set here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89607( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' AndAlso binds tighter than OrElse, so this reads as (5 1/2" and the depth question
        ' visible) or 5 3/8". A 5 3/8" answer therefore qualifies even when the question is
        ' hidden.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso _
            IsVisible(winProps.Q11_Frame_BaseJambDepth) _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89608(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A single answer string cannot match both this test and the one above, so at most one
        ' leaf runs per call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB9_R89611(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets the base price from a width-keyed table for the shallower depth group. The table is
    ''' chosen by frame height.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89608( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' tempNumber keeps a copy of the looked-up amount for the final AddPricingHistory
        ' argument. fDim is reused for both the width input and the lookup result.
        Dim tempNumber As Single
        Dim fDim As Single


        ' This test and the one below split frame height at 81.5, so exactly one lookup runs. For
        ' example, 81.5 takes this branch and 81.6 takes the next one.
        If winProps.DV3_FrameHeightValue <= 81.5 Then

            ' The width of the unit that holds this price container, not the frame width answer,
            ' is the key passed to the lookup.
            fDim = winPMC.ContainingUnit.Width
            ' The looked-up amount overwrites the width in fDim, so from here fDim holds a price
            ' rather than a dimension.
            fDim = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 5 610", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            ' The price is stored and then logged with the same value. Each branch passes its own
            ' distinct number to AddPricingHistory so the log entries can be told apart.
            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89609, tempNumber)

        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 5 80", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89610, tempNumber)

        End If

    End Sub

    ''' <summary>
    ''' Same shape as the method above, but it reads the tables for the deeper depth group (6 5/8"
    ''' or 7 1/4").
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89611( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim tempNumber As Single
        Dim fDim As Single


        ' The same 81.5 split applies: 81.5 or less uses the first table, anything above uses the
        ' second.
        If winProps.DV3_FrameHeightValue <= 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 7 610", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89612, tempNumber)

        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 7 80", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89613, tempNumber)

        End If

    End Sub

    ''' <summary>
    ''' Depth routing identical to the first method, but it leads to the quad-door leaves instead of
    ''' the triple-door ones.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89614( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' The same precedence applies: (5 1/2" and visible) or 5 3/8".
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso _
            IsVisible(winProps.Q11_Frame_BaseJambDepth) _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89615(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB9_R89618(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Quad-door base price for the shallower depth group: width-keyed lookup with the table chosen
    ''' by the 81.5 height split.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89615( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim tempNumber As Single
        Dim fDim As Single


        If winProps.DV3_FrameHeightValue <= 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 5 610", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89616, tempNumber)

        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 5 80", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89617, tempNumber)

        End If

    End Sub

    ''' <summary>
    ''' Quad-door base price for the deeper depth group, with the same lookup, store and log steps.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89618( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim tempNumber As Single
        Dim fDim As Single


        If winProps.DV3_FrameHeightValue <= 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 7 610", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89619, tempNumber)

        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then

            fDim = winPMC.ContainingUnit.Width
            fDim = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 7 80", "0", fDim, 0, do_not_care, m_iPriceBookID)
            tempNumber = fDim


            winPMC.SetPriceModValue("Base Price", fDim)
            AddPricingHistory("Base Price", fDim, iUnit, -1, -1, -1, "=", 89620, tempNumber)

        End If

    End Sub

    ''' <summary>
    ''' Entry point for the garden-door branch. Both tests are independent, so a unit may pass
    ''' through both sub-trees in one call.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77053( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' Compares the series id with 19 only; no other series reaches the next method from here.
        If winProps.iSeriesID = 19 Then
            GeneratePriceMods_PB9_R77204(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Matches two door model answer strings exactly as written.
        If winProps.QV20_Garden_DoorModelAnswer = "Prima" _
            OrElse _
            winProps.QV20_Garden_DoorModelAnswer = "Eclispe" Then
            GeneratePriceMods_PB9_R77205(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' The two tests are complementary on iPType, so exactly one of the two calls is made.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77204( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        If winProps.iPType <> ProductTypes.Library_Garden_XOX18 Then
            GeneratePriceMods_PB9_R77162(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Library_Garden_XOX18 Then
            GeneratePriceMods_PB9_R77163(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Each test compares iPType with a different product type. A type outside these three sets no
    ''' price here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77162( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        If winProps.iPType = ProductTypes.Library_Garden_XXOO1 Then
            GeneratePriceMods_PB9_R77237(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Library_Garden_XXOO1XO18 Then
            GeneratePriceMods_PB9_R77238(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Library_Garden_XXOO18 Then
            GeneratePriceMods_PB9_R77239(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Picks a width band from the frame width answer, but only when the free frame width field is
    ''' visible. The bands are (0, 59.375], (59.375, 70.375], (70.375, 83.375], (83.375, 94.25],
    ''' (94.25, 106.625] and (106.625, 120].
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77237( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' The lower bound is strict, so a width of 0 or less matches no band. Each upper bound is
        ' inclusive: 59.375 lands here, while 59.4 goes to the next band.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77478(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The bands are contiguous and do not overlap, so a visible width in (0, 120] picks
        ' exactly one leaf.
        If winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77479(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV9_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77480(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV9_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77481(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV9_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R80373(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A width above 120, or a hidden width field, leaves the base price unset by this method.
        If winProps.DV9_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            AndAlso winProps.DV9_FrameWidthValue <= 120 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R80390(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Picks between two fixed-price leaves by frame height, where the height cutoff depends on the
    ''' all-PVC-sill condition. Without a PVC sill the cutoff is 81.188; with one it is 81.5.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77478( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' bCondition is rebuilt in stages for each leaf, so the final value of each stage decides
        ' the call that follows it.
        Dim bCondition As Boolean

        ' The first stage covers the case without a PVC sill: height at or below 81.188 with the
        ' height field visible.
        bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            ' The custom condition is evaluated only while its not-set flag is True. The flag is
            ' then cleared, so later checks in this and the sibling methods reuse the value cached
            ' on winProps.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' When the first stage fails, the 81.5 cutoff is tried for PVC-sill units. For example, a
        ' height of 81.3 with a PVC sill fails the first stage, passes here and reaches the
        ' lower-height leaf.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' If a unit without a PVC sill lands in (81.188, 81.5], this stage yields False.
                ' It then qualifies for the taller leaf below instead.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82701(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The mirror test for the taller leaf. For example, a height of 81.3 without a PVC sill
        ' gives True here through Not CF_IsAllPVCSill.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' For a PVC-sill unit the taller leaf needs a height above 81.5. So with a visible height,
        ' exactly one of the two leaves runs, and with a hidden height neither runs.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82702(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets a fixed base price picked by depth group: 3548 for 5 3/8" or 5 1/2", and 3631 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82701( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim tempNumber As Single

        ' Unlike the routing methods, this test does not check whether the depth question is
        ' visible.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Starting from 0 and adding the constant leaves tempNumber equal to that constant.
            ' fPrice copies it for the last AddPricingHistory argument.
            tempNumber = 0
            tempNumber = tempNumber + 3548
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78469, fPrice)
        End If


        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            tempNumber = 0
            tempNumber = tempNumber + 3631
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78471, fPrice)
        End If

    End Sub

    ''' <summary>
    ''' Fixed base price for the taller band: 6032 for the shallower depth group and 6130 for the
    ''' deeper one.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82702( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim tempNumber As Single


        ' Any depth answer outside the four listed strings leaves the base price unset here.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            tempNumber = 0
            tempNumber = tempNumber + 6032
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78470, fPrice)
        End If


        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            tempNumber = 0
            tempNumber = tempNumber + 6130
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78472, fPrice)
        End If

    End Sub

    ''' <summary>
    ''' Same two-stage height logic as the first width band (81.188 without a PVC sill, 81.5 with
    ''' one), but it feeds this band's two fixed-price leaves.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77479( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim bCondition As Boolean

        ' Reuses the cached sill flag if a sibling method has already evaluated it for this
        ' winProps.
        bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82703(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' With the height field visible, the two stages in this method are complementary, so
        ' exactly one leaf is called.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82704(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Fixed base price for the lower-height leaf of this band: 3805 for 5 3/8" or 5 1/2", and 3893
    ''' for 6 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R82703( _
            ByVal wsProps As WindowSetInfo_PB9, _
            ByVal winProps As WindowInfo_PB9, _
            ByVal gaProps As GrilleAppInfo_PB9, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim tempNumber As Single

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The value is built the same way as in the other fixed leaves, with the same number
            ' stored as the price and passed to the history call.
            tempNumber = 0
            tempNumber = tempNumber + 3805
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78473, fPrice)
        End If


        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            tempNumber = 0
            tempNumber = tempNumber + 3893
            fPrice = tempNumber
            winPMC.SetPriceModValue("Base Price", tempNumber)
            AddPricingHistory("Base Price", tempNumber, iUnit, -1, -1, -1, "=", 78475, fPrice)
        End If

    End Sub

#End Region

End Class
