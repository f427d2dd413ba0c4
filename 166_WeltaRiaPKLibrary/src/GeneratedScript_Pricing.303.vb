' Computes price modifications for one window unit through a tree of rule methods. Each
' GeneratePriceMods_PB9_R method tests answers and properties on winProps and gaProps, writes a
' named value into the shared PriceModContainer winPMC, and logs every write with
' AddPricingHistory under a rule number. R77104 and R77050 are the roots of the call chains here:
' R77104 may call R77107, and R77050 leads to R77880, which calls R77881 or R77882, and R77881 may
' call R77883 or R77884. Later writes to the same mod name replace earlier ones, so the order of
' the blocks decides the final value. The multiplying rules read the current "Base Price", so they
' depend on a value already set before them.
Option Strict Off
Option Explicit On


Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

#Region "Top Level Function Declarations"

#Const bYieldErrors = True
	'vbdefine bYieldErrors=true
#Const bPricingDebug = False
	'vbdefine bPricingDebug=false

	' wsProps and winProps might not contain awindowset and awindow properties,
	'   but may consist only of the database info necessary for pricing

	Private Class WindowSetInfo_ChoosePB1

		'	set this up if you want to have awindow property
		Public windowSet As AWindowset

		'	set this up to address .WindowSetSeriesID and .WindowSetBaseProduct
		' from within the Q/UIExpressions, when windowSet not set up
		Public iWSSeries As Integer
		Public sWSBasePType As String	' product type variable

		'	set up by the constructor.  Add more as needed.
		'	Unless the constructor is rewritten/overloaded, the // entries should be the same 
		'		as the above != Nothing initializations so users know what is going on
		'		in the normal case... using the = Nothing is rare
		<JitInPKCaching()>
		Public Sub New(windowSet As AWindowset) 
			' The field must be assigned before InitOtherFields runs, because that method reads
			' Me.windowSet to fill the derived fields.
			Me.windowSet = windowSet            ' //not tracked
			InitOtherFields()			' must be placed last
		End Sub

		<JitInPKCaching()>
		Private Sub InitOtherFields() 
			
			' With a Nothing window set the derived fields keep their defaults: iWSSeries stays 0
			' and sWSBasePType stays Nothing.
			If windowSet Is Nothing Then Return
			' Copies the series and the base product type as text, so expressions can read them
			' without going through windowSet.
			iWSSeries = windowSet.SeriesID
			sWSBasePType = windowSet.BaseProductType.ToString
		End Sub
    End Class

    ''' <summary>
    ''' Wraps one AWindow and caches its series and product type as plain fields, in the same way
    ''' the window set class does for a set.
    ''' </summary>
    Private Class WindowInfo_ChoosePB1

        Public oWindow As AWindow

        ' set this up to address .SeriesID and .ProductType
        '		from within the Q/UIExpressions
        Public iSeriesID As Integer
        Public sPType As String

        '	set up by the constructor.  Add more as needed.
        '	Unless the constructor is rewritten/overloaded, the // entries should be the same 
        '		as the above != Nothing initializations so users know what is going on
        '		in the normal case... using the = Nothing is rare
        <JitInPKCaching()>
        Public Sub New(oWindow As AWindow)
            ' Assigned first, because InitOtherFields reads Me.oWindow.
            Me.oWindow = oWindow
            InitOtherFields()            ' must be placed last
        End Sub

        <JitInPKCaching()>
        Private Sub InitOtherFields()

            ' A Nothing window leaves iSeriesID at 0 and sPType at Nothing instead of throwing.
            If Me.oWindow Is Nothing Then Exit Sub
            Me.iSeriesID = oWindow.SeriesID
            Me.sPType = oWindow.ProductType.ToString
        End Sub

    End Class

    ''' <summary>
    ''' Each CF_ value is paired with a CFNotSet_ flag. While the flag is True, the cached value has
    ''' not been computed yet. R77050 uses the same pattern with CFNotSet_IsClientIDO4877 on
    ''' winProps.
    ''' </summary>
    Private Class WrapInfo_PB1
        Public oWrap As MIREVELWrapping
        Public CFNotSet_IsFrameExtended As Boolean
        Public CF_IsFrameExtended As Boolean
        Public CFNotSet_IsSillWithHorn As Boolean
        Public CF_IsSillWithHorn As Boolean
        Public CFNotSet_Has3SophisticaOptions As Boolean
        Public CF_Has3SophisticaOptions As Boolean
        '        Field.Cons section only


        '=======Cons Section

        <JitInPKCaching()>
        Public Sub New(ByVal oWrap As MIREVELWrapping)
            ' All three flags start True, so the first reader computes its CF_ value instead of
            ' trusting the False default.
            CFNotSet_IsFrameExtended = True
            CFNotSet_IsSillWithHorn = True
            CFNotSet_Has3SophisticaOptions = True
            Me.oWrap = oWrap            ' //not tracked
        End Sub

    End Class

    '-----------------------------------
    'END OF TOP LEVEL FUNCTION DECLARES
    '-----------------------------------

#End Region


#Region "GeneratePriceMods_PB9"

    ''' <summary>
    ''' Runs three independent blocks in order: grille percent pricing, a fixed Brickmould value, a
    ''' fixed Custom Glass Price, and then a width-based Brickmould lookup that can replace the
    ''' earlier Brickmould value.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77104(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '	PricingHistory   '   IDO-IDO-? :: if ( ( Me.GrilleAppInfo.GrilleAppType != "<Not Set>" ) And ( Me.GrilleAppInfo.GrilleAppType != "None" ) )

        '	function GeneratePriceMods_PB9_R#####(...)
        Dim __result As Single
        ' __val is the working value written to winPMC. __result is the value handed to
        ' AddPricingHistory; in this method the two are always equal.
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_77122 As Integer
        ' iGAI of 10 or 0 gives 0, and any other value gives 1. For example, iGAI = 3 goes on to
        ' the percent check, while iGAI = 10 skips it.
        If ((gaProps.iGAI = 10)) Then
            __con_77122 = 0
        Else
            If ((gaProps.iGAI <> 0)) Then
                __con_77122 = 1
            Else
                __con_77122 = 0
            End If
        End If

        If __con_77122 = 1 Then

            '	PricingHistory   '   Me.WindowGrillePricePercent != 0
            '	PricingHistory   '   Me.WindowGrillePricePercent != 100

            '	PricingHistory   '   SW/SWA=Double Hung	NOT(SL-SW/SWA-HP)

            '*** -------- If-Elseif-Else Statement -------- ***
            Dim __con_77123 As Integer
            ' Only an iGPI strictly other than 0 and 100 calls R77107. For example, 50 calls it,
            ' while 0 or 100 do nothing.
            If ((winProps.iGPI <> 0)) Then
                If ((winProps.iGPI <> 100)) Then
                    __con_77123 = 1
                Else
                    __con_77123 = 0
                End If
            Else
                __con_77123 = 0
            End If

            If __con_77123 = 1 Then
                '**** Parent Ref Method: >77107*(, , , , )

                GeneratePriceMods_PB9_R77107(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If	'	Percent Pricing for Beveled


        '	PricingHistory   '   DO/OX/XO/XT/WEA/XOX/XXO/XXX/XTX/XXT/XOO/OXO/OOX/TXX/XXTP/XXOP/XXXP/TXXP/OXOP/XOOP/OOXP/XTXP/XXXXP/XXOOP/XXOXP/XXXOP/XXTXP/XOOOP/OOOOP/XXXXXP/XOOOOP/OOOOOP=Vinyl Nail Fin && W=Vinyl Nail Fin, OX/XO/XOO/OXO/OOX=Aluminum Nail Fin && W=Aluminum Nail Fin, T/XT/TX/XOT/TOX/XXT/XXTP/XTXP/OXTP/XOOOT/XXXOT/XOOTP/XTOOP/XOTOP/XXXTXP/XXOTOP/XXTOOP/XXTXXP/XXTOOOP/XOOOTP/OOOTXP	NOT(FL/FR/FT)
        '	PricingHistory   '   FL/FR/FT=Vinyl Nail Fin && W=Vinyl Nail Fin, FL/FR/FT=Aluminum Nail Fin && W=Aluminum Nail Fin 	
        '	function GeneratePriceMods_PB9_R#####(...)
        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_78332 As Integer
        ' Skips when the answer is "None" or the question is hidden. Because of the OrElse,
        ' visibility counts even when the answer matches.
        If ((winProps.QV27_Frame_BrickmouldorNailFinAnswer = "None") OrElse Not IsVisible(winProps.Q27_Frame_BrickmouldorNailFin)) Then
            __con_78332 = 0
        Else
            __con_78332 = 1
        End If

        If __con_78332 = 1 Then

            '*** -------- If-Elseif-Else Statement -------- ***
            Dim __con_78333 As Integer
            ' A second gate inside the first one, which also excludes "Unanswered". Both gates
            ' must pass before the constant is written.
            If ((winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Unanswered") OrElse Not IsVisible(winProps.Q27_Frame_BrickmouldorNailFin)) Then
                __con_78333 = 0
            Else
                __con_78333 = 1
            End If

            If __con_78333 = 1 Then
                ' Starts from 0 and adds the constant, so the stored value is exactly 999998.
                __val = 0
                __val += 999998
                __result = __val
                winPMC.SetPriceModValue("Brickmould", __val)
                AddPricingHistory("Brickmould", __val, iUnit, -1, -1, -1, "=", 77932, __result, False)
            End If
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_78334 As Integer
        ' Three tests joined as an OR chain: the flag becomes 1 when the visible answer is "Custom
        ' Door Glass", "Niagara" or "Chinchilla". Each later test runs only while the flag is
        ' still not 1.
        If ((winProps.QV63_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass") OrElse Not IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
            __con_78334 = 0
        Else
            __con_78334 = 1
        End If

        If (__con_78334 <> 1) Then
            __con_78334 = 0
            If ((winProps.QV63_DoorPanel_StandardGlazingTypeAnswer <> "Niagara") OrElse Not IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
                __con_78334 = 0
            Else
                __con_78334 = 1
            End If
        End If

        If (__con_78334 <> 1) Then
            __con_78334 = 0
            If ((winProps.QV63_DoorPanel_StandardGlazingTypeAnswer <> "Chinchilla") OrElse Not IsVisible(winProps.Q63_DoorPanel_StandardGlazingType)) Then
                __con_78334 = 0
            Else
                __con_78334 = 1
            End If
        End If

        If __con_78334 = 1 Then
            __val = 0
            __val += 999998
            __result = __val
            winPMC.SetPriceModValue("Custom Glass Price", __val)
            AddPricingHistory("Custom Glass Price", __val, iUnit, -1, -1, -1, "=", 77933, __result, False)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_78335 As Integer
        ' The answer "PVC Brickmould, Ext Sill 1 1/4""" is neither "None" nor "Unanswered", so the
        ' earlier Brickmould block also fires. This block runs after it, and its looked-up value
        ' replaces the constant in winPMC.
        If ((winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould, Ext Sill 1 1/4""") OrElse Not IsVisible(winProps.Q27_Frame_BrickmouldorNailFin)) Then
            __con_78335 = 0
        Else
            __con_78335 = 1
        End If

        If __con_78335 = 1 Then
            ' Uses the containing unit's width as the lookup input, not the frame width answer.
            __val = winPMC.ContainingUnit.Width
            ' Looks up the "Transom Shaped - Brickmould" table with key "0" and the width. The
            ' return code passed is 0 cast to PricingReturnCodes, and the price book comes from
            ' m_iPriceBookID.
            __val = DataAccess.LookupPricingDim("Transom Shaped - Brickmould", "0", __val, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            __result = __val
            winPMC.SetPriceModValue("Brickmould", __val)
            AddPricingHistory("Brickmould", __val, iUnit, -1, -1, -1, "=", 77934, __result, False)
        End If

    End Sub
    ''' <summary>
    ''' Sets "Grille Price" twice. The first write puts the constant, and the second replaces it
    ''' with the custom value, so the history shows rule 78345 followed by 78346.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77107(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_77133 As Integer
        ' The flag is fixed at 1, so this block runs on every call.
        __con_77133 = 1
        'PK138: removed unneeded IF

        If __con_77133 = 1 Then
            __val = 0
            __val += 999998
            __result = __val
            winPMC.SetPriceModValue("Grille Price", __val)
            AddPricingHistory("Grille Price", __val, iUnit, -1, -1, -1, "=", 78345, __result, False)
            ' The custom calculation gets the whole container and the current price book, so it
            ' can read other mods already set on winPMC.
            __val = CustomValue("GetShapedTransomGrillePrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            __result = __val
            winPMC.SetPriceModValue("Grille Price", __val)
            AddPricingHistory("Grille Price", __val, iUnit, -1, -1, -1, "=", 78346, __result, False)
        End If

    End Sub

    ''' <summary>
    ''' For iPType 83, Part Price comes from a custom value. A visible part reason of "Waranty" or
    ''' "Gratuity" then overwrites Part Price with 0. Base Price is set to 0 on every call.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77049(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79213 As Integer
        If ((winProps.iPType <> 83)) Then
            __con_79213 = 0
        Else
            __con_79213 = 1
        End If

        If __con_79213 = 1 Then
            __val = CustomValue("GetTrackpointPartResellValue", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            __result = __val
            winPMC.SetPriceModValue("Part Price", __val)
            AddPricingHistory("Part Price", __val, iUnit, -1, -1, -1, "=", 79092, __result, False)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79214 As Integer
        ' The literal "Waranty" is compared exactly as written, so only that exact answer text
        ' matches.
        If ((winProps.QV71_Parts_PartReasonAnswer <> "Waranty") OrElse Not IsVisible(winProps.Q71_Parts_PartReason)) Then
            __con_79214 = 0
        Else
            __con_79214 = 1
        End If

        If (__con_79214 <> 1) Then
            __con_79214 = 0
            If ((winProps.QV71_Parts_PartReasonAnswer <> "Gratuity") OrElse Not IsVisible(winProps.Q71_Parts_PartReason)) Then
                __con_79214 = 0
            Else
                __con_79214 = 1
            End If
        End If

        ' Runs after the iPType 83 block, so a matching reason zeroes any Part Price that block
        ' just set.
        If __con_79214 = 1 Then
            __val = 0
            __result = __val
            winPMC.SetPriceModValue("Part Price", __val)
            AddPricingHistory("Part Price", __val, iUnit, -1, -1, -1, "=", 79093, __result, False)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79215 As Integer
        ' The flag is fixed at 1, so Base Price is always reset to 0 here.
        __con_79215 = 1
        'PK138: removed unneeded if
        If __con_79215 = 1 Then
            __val = 0
            __result = __val
            winPMC.SetPriceModValue("Base Price", __val)
            AddPricingHistory("Base Price", __val, iUnit, -1, -1, -1, "=", 79094, __result, False)
        End If

    End Sub

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77050(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '**** Parent Ref Method: >77880*(, , , , )
        If winProps.CFNotSet_IsClientIDO4877 Then
            ' The condition is evaluated at most once per winProps. Clearing the NotSet flag makes
            ' later calls reuse CF_IsClientIDO4877 without calling CustomCondition again.
            winProps.CF_IsClientIDO4877 = CustomCondition("IsClientIDO4877", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDO4877 = False
        End If

        ' Only when the cached condition is True does pricing continue into R77880.
        If winProps.CF_IsClientIDO4877 Then
            GeneratePriceMods_PB9_R77880(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77880(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79373 As Integer
        ' iSeriesID of 19 or 2 calls R77881. For example, series 2 goes to R77881, and series 5
        ' does not.
        If ((winProps.iSeriesID <> 19)) Then
            __con_79373 = 0
            If ((winProps.iSeriesID <> 2)) Then
                __con_79373 = 0
            Else
                __con_79373 = 1
            End If
        Else
            __con_79373 = 1
        End If

        If __con_79373 = 1 Then
            '**** Parent Ref Method: >77881*(, , , , )

            GeneratePriceMods_PB9_R77881(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79374 As Integer
        ' This is the exact complement of the previous test: any series other than 2 and 19 calls
        ' R77882. So exactly one of the two children runs on each call.
        If ((winProps.iSeriesID = 2)) Then
            __con_79374 = 0
        Else
            If ((winProps.iSeriesID <> 19)) Then
                __con_79374 = 1
            Else
                __con_79374 = 0
            End If
        End If

        If __con_79374 = 1 Then
            '**** Parent Ref Method: >77882*(, , , , )

            GeneratePriceMods_PB9_R77882(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79375 As Integer
        ' Always runs after either child, setting "Paint - Meeting Sash" to 0 whatever the
        ' children did.
        __con_79375 = 1
        'PK138: removed unneeded if
        If __con_79375 = 1 Then
            __val = 0
            __result = __val
            winPMC.SetPriceModValue("Paint - Meeting Sash", __val)
            AddPricingHistory("Paint - Meeting Sash", __val, iUnit, -1, -1, -1, "=", 79377, __result, False)
        End If

    End Sub

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77881(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79378 As Integer
        ' iPType 24 with a visible frame width in the range (70.375, 83.375] calls R77883. For
        ' example, a width of 80 qualifies, while 70.375 itself fails the second test.
        If ((winProps.iPType <> 24) OrElse Not (winProps.DV9_FrameWidthValue <= 83.375F) OrElse (Not IsVisible(winProps.D9_FrameWidthFree))) Then
            __con_79378 = 0
        Else
            If (Not (winProps.DV9_FrameWidthValue > 70.375F) OrElse (Not IsVisible(winProps.D9_FrameWidthFree))) Then
                __con_79378 = 0
            Else
                __con_79378 = 1
            End If
        End If

        If __con_79378 = 1 Then
            '**** Parent Ref Method: >77883*(, , , , )

            GeneratePriceMods_PB9_R77883(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79379 As Integer
        ' iPType 24 with a visible width in (83.375, 94.25] calls R77884. This range does not
        ' overlap the previous one, so at most one of the two runs. For example, a width of 90
        ' goes here.
        If ((winProps.iPType <> 24) OrElse Not (winProps.DV9_FrameWidthValue > 83.375F) OrElse (Not IsVisible(winProps.D9_FrameWidthFree))) Then
            __con_79379 = 0
        Else
            If (Not (winProps.DV9_FrameWidthValue <= 94.25F) OrElse (Not IsVisible(winProps.D9_FrameWidthFree))) Then
                __con_79379 = 0
            Else
                __con_79379 = 1
            End If
        End If

        If __con_79379 = 1 Then
            '**** Parent Ref Method: >77884*(, , , , )

            GeneratePriceMods_PB9_R77884(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79380 As Integer
        ' iPType 25 or 26 applies a 0.8 factor. These values cannot match the iPType 24 tests
        ' above, so the 0.9 and 0.8 factors are never both applied in one call.
        If ((winProps.iPType <> 25)) Then
            __con_79380 = 0
            If ((winProps.iPType <> 26)) Then
                __con_79380 = 0
            Else
                __con_79380 = 1
            End If
        Else
            __con_79380 = 1
        End If

        If __con_79380 = 1 Then
            __val = 0
            __val += 0.8F
            __result = __val
            ' Multiplies the current Base Price. For example, 500 becomes 400 before Round is
            ' applied.
            __val *= winPMC.GetPriceModValue("Base Price")
            __val = Round(__val, 1, RoundingDirections.CurrentOption)
            winPMC.SetPriceModValue("Base Price", __val)
            ' The history gets operator "x" and __result, which holds the factor 0.8 and not the
            ' product, while __val holds the new Base Price.
            AddPricingHistory("Base Price", __val, iUnit, -1, -1, -1, "x", 79378, __result, False)
        End If

    End Sub
    ''' <summary>
    ''' Multiplies the current Base Price by 0.9 with no Round call, so the product is stored as
    ''' computed. For example, 1000 becomes 900.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77883(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79380 As Integer
        ' The flag is fixed at 1, so every call applies the factor.
        __con_79380 = 1
        'PK138: removed unneeded IF
        If __con_79380 = 1 Then
            __val = 0
            __val += 0.9F
            __result = __val
            __val *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", __val)
            AddPricingHistory("Base Price", __val, iUnit, -1, -1, -1, "x", 79380, __result, False)
        End If

    End Sub

    ''' <summary>
    ''' Same 0.9 multiplication as R77883, under its own history rule number 79381. For example, 800
    ''' becomes 720.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77884(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79381 As Integer
        ' The flag is fixed at 1, so every call applies the factor.
        __con_79381 = 1
        'PK138: removed unneeded IF
        If __con_79381 = 1 Then
            __val = 0
            __val += 0.9F
            __result = __val
            __val *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", __val)
            AddPricingHistory("Base Price", __val, iUnit, -1, -1, -1, "x", 79381, __result, False)
        End If

    End Sub

    ''' <summary>
    ''' For series other than 2 and 19, iPType 25 or 26 reduces Base Price by the 0.9 factor and
    ''' then rounds it. For example, 250 becomes 225 before Round.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77882(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim __result As Single
        Dim __val As Single

        '*** -------- If-Elseif-Else Statement -------- ***
        Dim __con_79382 As Integer
        ' Same product type test as in R77881, but the factor here is 0.9 instead of 0.8.
        If ((winProps.iPType <> 25)) Then
            __con_79382 = 0
            If ((winProps.iPType <> 26)) Then
                __con_79382 = 0
            Else
                __con_79382 = 1
            End If
        Else
            __con_79382 = 1
        End If

        If __con_79382 = 1 Then
            __val = 0
            __val += 0.9F
            __result = __val
            __val *= winPMC.GetPriceModValue("Base Price")
            ' Rounds with the current rounding option before storing, as R77881 does for its 0.8
            ' factor.
            __val = Round(__val, 1, RoundingDirections.CurrentOption)
            winPMC.SetPriceModValue("Base Price", __val)
            AddPricingHistory("Base Price", __val, iUnit, -1, -1, -1, "x", 79379, __result, False)
        End If

    End Sub


#End Region

End Class
