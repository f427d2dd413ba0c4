' Computes prices for a configured product held in an MIREVELCommon object. It builds
' price-modifier containers for the whole order, each top-level window, each windowset and each
' mull. Price-book-specific methods, found by reflection, fill those containers. The surviving
' list-price modifiers and discounts are then copied into the common object's PricingModifiers and
' Discounts collections. Public entry points save the instance fields with ResetState, point them
' at the supplied common object, do their work and restore the saved fields, so calls can nest.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.NameValue
Imports ZALDETIA.CommonLibrary.Quotation
Imports ZALDETIA.CommonLibrary.StockUnits
Imports WeltaRia
Imports WeltaRia.PKLibrary.SharedLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.QnAHelpers

Public Class NonCS_Pricing
    Inherits VSAPKLibrary

#Region " Variables "

#Region " Internal State Variables "

    ''' <summary>
    ''' Snapshot of the five instance fields that a public entry point replaces, so
    ''' RestoreInternalState can put back whatever an outer call was using.
    ''' </summary>
    Private Class PricingLibInternalState
        Public Common As MIREVELCommon
        Public PriceBookID As Integer
        Public CommonPriceMods As PriceModContainer
        Public UnitPriceMods As PriceModContainerList
        Public MullPriceMods As PriceModContainerList
    End Class

    ''' <summary>
    ''' Writes a snapshot back into the fields. Windowset container fields, the price-book cache and
    ''' the promotion fields are not part of the snapshot and keep their latest values.
    ''' </summary>
    Private Sub RestoreInternalState(ByVal State As PricingLibInternalState)
        m_Common = State.Common
        m_iPriceBookID = State.PriceBookID
        m_CommonPriceMods = State.CommonPriceMods
        m_lUnitPriceMods = State.UnitPriceMods
        m_lMullPriceMods = State.MullPriceMods
    End Sub

    ''' <summary>
    ''' Saves the current fields and then points the instance at NewCommon with empty containers.
    ''' The price book is either chosen from the quote or taken from PriceBookID. The helper entry
    ''' points pass -1, which makes GeneratePriceMods and SetupPriceRules skip their price-book
    ''' methods. The returned snapshot must be handed to RestoreInternalState when the caller is
    ''' done.
    ''' </summary>
    Private Function ResetState(ByVal NewCommon As MIREVELCommon, ByVal DoChoosePriceBook As Boolean, ByVal PriceBookID As Integer) As PricingLibInternalState
        Dim PL As New PricingLibInternalState

        ' Copy the old state to the state object.
        PL.Common = m_Common
        PL.PriceBookID = m_iPriceBookID
        PL.CommonPriceMods = m_CommonPriceMods
        PL.UnitPriceMods = m_lUnitPriceMods
        PL.MullPriceMods = m_lMullPriceMods

        ' Reset the internal state variables
        m_Common = NewCommon
        m_CommonPriceMods = Nothing
        m_lUnitPriceMods = Nothing
        m_lMullPriceMods = Nothing
        ' ChoosePriceBook reads the quote through m_Common, so it has to run after m_Common has
        ' been replaced above.
        If DoChoosePriceBook Then
            m_iPriceBookID = ChoosePriceBook()
        Else
            m_iPriceBookID = PriceBookID
        End If

        Return PL
    End Function

#End Region

    ''' <summary>
    ''' Common object being priced. It is replaced for the span of each public entry point and read
    ''' throughout the class.
    ''' </summary>
    Protected m_Common As MIREVELCommon


    ''' <summary>
    ''' Price book in use. A value of zero or below makes SetupPriceRules and GeneratePriceMods skip
    ''' their price-book methods; otherwise its digits form the suffix of the method names looked up
    ''' by reflection.
    ''' </summary>
    Protected m_iPriceBookID As Integer


    ''' <summary>
    ''' Container for modifiers that belong to no unit, windowset or mull. SetupPriceRules creates
    ''' it with no owner.
    ''' </summary>
    Protected m_CommonPriceMods As PriceModContainer


    ''' <summary>
    ''' One container per windowset, in m_Common.WindowSets order.
    ''' </summary>
    Protected m_lWindowsetPriceMods As PriceModContainerList


    ''' <summary>
    ''' Indexed like WindowSets. Each inner list holds the unit containers whose window that
    ''' windowset contains, so one unit container can appear under more than one windowset.
    ''' </summary>
    Protected m_lWindowsetUnitPriceMods As List(Of PriceModContainerList)


    ''' <summary>
    ''' One container per entry of m_Common.Windows, in the same order, each owning its window's
    ''' modifiers.
    ''' </summary>
    Protected m_lUnitPriceMods As PriceModContainerList


    ''' <summary>
    ''' One container per mull returned by GetMullsToPrice, in the same order.
    ''' </summary>
    Protected m_lMullPriceMods As PriceModContainerList


    ''' <summary>
    ''' Filled on first use by GetAllPriceBooks and reused afterwards; it is not part of the saved
    ''' state.
    ''' </summary>
    Private m_lPriceBooks As PKPriceBookList = Nothing


    ''' <summary>
    ''' Maps a promotion ID to the top-level windows that promotion touched. It is rebuilt at the
    ''' start of each RunPricing and filled by GetPromotionalLookupByDiscount while modifiers are
    ''' generated.
    ''' </summary>
    Protected _promotionLookups As New Dictionary(Of Integer, AppliedPromotionContainer)


    ''' <summary>
    ''' Raised while discounts are copied if any container reports a rule-targeted promotion.
    ''' AddAppliedPromotions only lists promotions when it is set.
    ''' </summary>
    Protected _ruleTargetedPromotion As Boolean = False
#End Region

#Region " Properties "
    ' Indicates whether the history log (list of pricing history entries) should be populated.
    ' Defaults to False.
    Private m_bHistoryEnabled As Boolean = False
    Public Property HistoryEnabled() As Boolean
        Get
            Return m_bHistoryEnabled
        End Get
        Set(ByVal value As Boolean)
            m_bHistoryEnabled = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Drops references to the priced common object and its unit, mull and common containers after
    ''' the base cleanup.
    ''' </summary>
    Protected Overrides Sub DisposeScript()
        MyBase.DisposeScript()
        m_Common = Nothing
        m_CommonPriceMods = Nothing
        m_lUnitPriceMods = Nothing
        m_lMullPriceMods = Nothing
    End Sub

#Region " Pricing "

    ''' <summary>
    ''' Full pricing pass for one common object, with the price book chosen from its quote.
    ''' HistoryEnabled is set from the debug flag and is not put back by RestoreInternalState.
    ''' </summary>
    Public Sub Pricing(ByVal common As MIREVELCommon)
        Dim State As PricingLibInternalState = ResetState(common, True, -1)
        ' Set whether history data should be saved as pricing occurs.
        ' Set HistoryEnabled to the debug mode, because pricing history is also used as debug info.
        ' If memory usage becomes a concern, a more appropriate property should be considered.
        HistoryEnabled = DataAccess.DebugMode
        RunPricing()
        RestoreInternalState(State)
    End Sub

    ''' <summary>
    ''' Outputs are cleared first so a repeat run does not accumulate entries. Stock-unit pricing is
    ''' fetched, then containers are built and filled, and list-price modifiers are copied.
    ''' Stock-unit actions then edit those copied entries by name, and discounts are copied. Only
    ''' after that can the stock-unit discount compare the list total with the net total. Reordering
    ''' these calls changes what each step can see.
    ''' </summary>
    Protected Overridable Sub RunPricing()
        m_Common.PricingModifiers.Clear()
        m_Common.Discounts.Clear()
        m_Common.CustomerPricingModifiers.Clear()
        m_Common.CostModifiers.Clear()
        m_Common.AppliedPromotions.Clear()
        _ruleTargetedPromotion = False
        _promotionLookups = New Dictionary(Of Integer, AppliedPromotionContainer)
        Dim SKUPricing As StockUnitPrice = GetStockUnitPricing()
        SetupPriceRules()
        GeneratePriceMods()
        CopyPriceModsToCommon()
        ApplyStockUnitPricing(SKUPricing)
        GenerateDiscounts()
        ApplyStockUnitDiscount(SKUPricing)
        PopulateExtraFieldsFromQuestions()
    End Sub

#End Region

#Region " Stock Unit Pricing "

    ''' <summary>
    ''' Looks up stock-unit pricing only when the common object has a positive client stock unit ID
    ''' and both data access and client info exist; otherwise it returns Nothing, which both Apply
    ''' methods treat as nothing to do. The effective date is the quote's discount date when a quote
    ''' exists, else today.
    ''' </summary>
    Protected Function GetStockUnitPricing() As StockUnitPrice
        If m_Common.ClientStockUnitID > 0 AndAlso DataAccess.StockUnitDataAccess IsNot Nothing AndAlso clientInfo IsNot Nothing Then
            Dim effectiveDate As Date = Date.Today
            If LibraryObject.Quote IsNot Nothing Then
                effectiveDate = LibraryObject.Quote.GetDiscountEffectiveDate()
            End If
            Dim priceList As StockUnitPriceList
            Dim allPrices As StockUnitPriceList = DataAccess.StockUnitDataAccess.GetStockUnitPricing(m_Common.ClientStockUnitID, DataAccess.CurrentBrandID, clientInfo.ClientID, effectiveDate)
            ' Entries tied to a child client are preferred; the full list is used only when no
            ' such entry exists.
            priceList = allPrices.GetWhereChildClientIsSet()
            If priceList.Count = 0 Then
                priceList = allPrices
            End If
            ' The single entry chosen here drives both the modifier actions and the dealer-price
            ' override for the whole run.
            Return priceList.FindMaxEffectiveTo()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies each stock-unit action to one pricing modifier already copied into m_Common, matched
    ''' by name ignoring case. Each modifier index can be used only once, so repeated action names
    ''' walk through repeated modifiers in order. For example, with modifiers A, B, A and actions A,
    ''' A, A, the first two actions hit indexes 0 and 2. The third action finds no free match and is
    ''' skipped.
    ''' </summary>
    Protected Overridable Sub ApplyStockUnitPricing(ByVal SKUPricing As StockUnitPrice)
        If SKUPricing Is Nothing Then Exit Sub
        If SKUPricing.PriceModActions.Count = 0 Then Exit Sub

        Dim usedIndexes As New List(Of Integer)(m_Common.PricingModifiers.Count)
        Dim foundIndex As Integer
        For Each action As StockUnitPriceModAction In SKUPricing.PriceModActions
            foundIndex = -1
            For i As Integer = 0 To m_Common.PricingModifiers.Count - 1
                ' The usedIndexes check is what stops two actions with the same name from editing
                ' the same modifier twice.
                If Not usedIndexes.Contains(i) AndAlso action.ModName.Equals(m_Common.PricingModifiers(i).Name, StringComparison.InvariantCultureIgnoreCase) Then
                    foundIndex = i
                    Exit For
                End If
            Next
            If foundIndex >= 0 Then
                usedIndexes.Add(foundIndex)
                action.ApplyAction(m_Common.PricingModifiers(foundIndex))
            End If
        Next
    End Sub

    ''' <summary>
    ''' When the stock unit carries an override dealer price, adds a discount that brings the net
    ''' price down to that price. Example: modifiers sum to 1000 and discounts to 150, giving a net
    ''' of 850. With an override of 800, a Stock Unit Discount of 50 is added.
    ''' </summary>
    Protected Overridable Sub ApplyStockUnitDiscount(ByVal SKUPricing As StockUnitPrice)
        Dim discountAmount As Double, netTotal As Double, listTotal As Double
        If SKUPricing IsNot Nothing AndAlso SKUPricing.HasOverrideDealerPrice Then
            listTotal = 0
            For Each pm As clsNameValueVisible In m_Common.PricingModifiers
                listTotal += pm.ValueD
            Next
            netTotal = listTotal
            For Each disc As clsNameValueVisible In m_Common.Discounts
                netTotal -= disc.ValueD
            Next
            discountAmount = netTotal - SKUPricing.OverrideDealerPrice
            ' An override of 900 would give -50. Amounts at or below zero to five decimals add
            ' nothing, so the override can only lower the price.
            If Not GeneralMath.LessThanOrEqualWithinFiveDecimals(discountAmount, 0) Then
                m_Common.Discounts.Add(New clsNameValueVisible("Stock Unit Discount", discountAmount.ToString(), True))
            End If
        End If
    End Sub

#End Region

#Region " Copying Price Mods and Discounts "

    ''' <summary>
    ''' Copies list-price modifiers into m_Common.PricingModifiers in a fixed order: units, then
    ''' windowsets, then mulls, then the common container. GetFinalPriceMods drops temporary
    ''' modifiers, hidden zeros and values of 999999 or more. It also stamps the container's name
    ''' prefix and suffix on each modifier, so FullName becomes the entry's name. Only unit entries
    ''' get a SequenceID, taken from the owning window.
    ''' </summary>
    Protected Overridable Sub CopyPriceModsToCommon()
        Dim finalMods As ScriptPriceModList
        Dim nv As clsNameValueVisible

        For Each unitPMC As PriceModContainer In m_lUnitPriceMods
            If unitPMC IsNot Nothing Then
                ' ApplyMinMax changes the stored values of every category, including discounts, so
                ' the discount copy that runs later sees clamped values too.
                unitPMC.ApplyMinMax()
                finalMods = unitPMC.GetFinalPriceMods()
                For Each pm As ScriptPriceMod In finalMods
                    nv = New clsNameValueVisible(pm.FullName, pm.Value.ToString(), True)
                    nv.SequenceID = unitPMC.ContainingUnit.SeqID
                    nv.ModItemNumber = pm.ItemNumber
                    nv.ModOverrideType = pm.OverrideType
                    nv.ModQuantity = pm.Quantity
                    nv.Grouper = pm.Grouper
                    m_Common.PricingModifiers.Add(nv)
                Next
            End If
        Next

        ' Windowset containers are not null-checked, unlike units and mulls; SetupPriceRules adds
        ' a non-null container for every windowset.
        For Each windowsetPMC As PriceModContainer In m_lWindowsetPriceMods
            windowsetPMC.ApplyMinMax()
            finalMods = windowsetPMC.GetFinalPriceMods()
            For Each pm As ScriptPriceMod In finalMods
                nv = New clsNameValueVisible(pm.FullName, pm.Value.ToString(), True)
                nv.ModItemNumber = pm.ItemNumber
                nv.ModOverrideType = pm.OverrideType
                nv.ModQuantity = pm.Quantity
                nv.Grouper = pm.Grouper
                m_Common.PricingModifiers.Add(nv)
            Next
        Next

        For Each mullPMC As PriceModContainer In m_lMullPriceMods
            If mullPMC IsNot Nothing Then
                mullPMC.ApplyMinMax()
                finalMods = mullPMC.GetFinalPriceMods()
                For Each pm As ScriptPriceMod In finalMods
                    nv = New clsNameValueVisible(pm.FullName, pm.Value.ToString(), True)
                    nv.ModItemNumber = pm.ItemNumber
                    nv.ModOverrideType = pm.OverrideType
                    nv.ModQuantity = pm.Quantity
                    nv.Grouper = pm.Grouper
                    m_Common.PricingModifiers.Add(nv)
                Next
            End If
        Next

        ' SetupPriceRules creates this container unconditionally at its start, so this step relies
        ' on that call having run first.
        m_CommonPriceMods.ApplyMinMax()
        finalMods = m_CommonPriceMods.GetFinalPriceMods()
        For Each pm As ScriptPriceMod In finalMods
            nv = New clsNameValueVisible(pm.FullName, pm.Value.ToString(), True)
            nv.ModItemNumber = pm.ItemNumber
            nv.ModOverrideType = pm.OverrideType
            nv.ModQuantity = pm.Quantity
            nv.Grouper = pm.Grouper
            m_Common.PricingModifiers.Add(nv)
        Next
    End Sub

    ''' <summary>
    ''' Discount and promotion modifiers are copied before applied promotions are listed, because
    ''' the copy is what raises _ruleTargetedPromotion.
    ''' </summary>
    Protected Overridable Sub GenerateDiscounts()
        CopyDiscountPriceModsToCommon()
        AddAppliedPromotions()
        GenerateDiscountCodesFromQnA()
    End Sub

    ''' <summary>
    ''' Lists one applied promotion per promotion ID recorded during generation, but only once a
    ''' rule-targeted promotion modifier has actually been copied. AppliedUnitCount is the number of
    ''' distinct top-level windows recorded for that promotion. A window hit by several rules of the
    ''' same promotion therefore counts once.
    ''' </summary>
    Protected Overridable Sub AddAppliedPromotions()
        Dim ap As AppliedPromotion
        If _ruleTargetedPromotion AndAlso _promotionLookups IsNot Nothing AndAlso _promotionLookups.Keys.Count > 0 Then
            For Each promotionID As Integer In _promotionLookups.Keys
                ap = New AppliedPromotion
                ap.AppliedUnitCount = _promotionLookups(promotionID).WindowIDsInPromotions.Count
                ap.PromotionID = promotionID
                m_Common.AppliedPromotions.Add(ap)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors CopyPriceModsToCommon in container order but asks for discount and promotion
    ''' modifiers, and does not clamp again. Each flag is read after GetFinalPriceMods, because
    ''' gathering a promotion-category modifier is what raises it on the container. This method only
    ''' ever sets _ruleTargetedPromotion to True.
    ''' </summary>
    Protected Overridable Sub CopyDiscountPriceModsToCommon()
        Dim finalMods As ScriptPriceModList

        For Each unitPMC As PriceModContainer In m_lUnitPriceMods
            If unitPMC IsNot Nothing Then
                finalMods = unitPMC.GetFinalPriceMods(True)
                If unitPMC.RuleTargetedPromotion Then
                    _ruleTargetedPromotion = unitPMC.RuleTargetedPromotion
                End If
                For Each pm As ScriptPriceMod In finalMods
                    AddDiscountToCommon(pm)
                Next
            End If
        Next

        For Each windowsetPMC As PriceModContainer In m_lWindowsetPriceMods
            finalMods = windowsetPMC.GetFinalPriceMods(True)
            If windowsetPMC.RuleTargetedPromotion Then
                _ruleTargetedPromotion = windowsetPMC.RuleTargetedPromotion
            End If
            For Each pm As ScriptPriceMod In finalMods
                AddDiscountToCommon(pm)
            Next
        Next

        For Each mullPMC As PriceModContainer In m_lMullPriceMods
            If mullPMC IsNot Nothing Then
                finalMods = mullPMC.GetFinalPriceMods(True)
                If mullPMC.RuleTargetedPromotion Then
                    _ruleTargetedPromotion = mullPMC.RuleTargetedPromotion
                End If
                For Each pm As ScriptPriceMod In finalMods
                    AddDiscountToCommon(pm)
                Next
            End If
        Next

        ' The common container's discounts come last, after those of every unit, windowset and
        ' mull.
        finalMods = m_CommonPriceMods.GetFinalPriceMods(True)
        If m_CommonPriceMods.RuleTargetedPromotion Then
            _ruleTargetedPromotion = m_CommonPriceMods.RuleTargetedPromotion
        End If
        For Each pm As ScriptPriceMod In finalMods
            AddDiscountToCommon(pm)
        Next
    End Sub

    ''' <summary>
    ''' AddDiscount receives the name, value, visibility and override type. The grouper is then set
    ''' on the last entry of Discounts, which relies on AddDiscount appending the new entry at the
    ''' end.
    ''' </summary>
    Private Sub AddDiscountToCommon(ByVal priceMod As ScriptPriceMod)
        m_Common.AddDiscount(priceMod.FullName, priceMod.Value, True, priceMod.OverrideType)
        Dim disc As clsNameValueVisible = CType(m_Common.Discounts(m_Common.Discounts.Count - 1), clsNameValueVisible)
        disc.Grouper = priceMod.Grouper
    End Sub

#End Region

#Region " Discount Codes "

    Private Sub GenerateDiscountCodesFromQnA()
        If "" <> String.Empty AndAlso "" <> String.Empty Then
            For Each unit As AWindow In m_Common.Windows
                Dim q As Question
                Dim qg As QuestionGroup
                q = Nothing
                qg = unit.QuestionGroups("")
                If qg IsNot Nothing Then
                    q = qg.Questions("")
                End If
                If q IsNot Nothing AndAlso Not q.IsNotAnswered(True) Then
                    Dim found As Boolean
                    Dim code As New DiscountCode
                    code.Name = "" & q.CurrentAnswer.StringValue
                    found = False
                    ' Codes are compared by name only, so a code already in the list is not added
                    ' twice.
                    For Each existingCode As DiscountCode In m_Common.DiscountCodes
                        If existingCode.Name = code.Name Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        m_Common.DiscountCodes.Add(code)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub GenerateDiscountCodesForSeries(ByVal forProfile As Boolean)
        For Each unit As AWindow In m_Common.Windows
            Dim found As Boolean
            Dim code As DiscountCode
            code = New DiscountCode
            If forProfile Then
                If unit.CurrentTemplates Is Nothing Then
                    Continue For
                End If
                If Not unit.CurrentTemplates.Loaded Then
                    DataAccess.FillWindowTemplateCombo(unit.CurrentTemplates)
                End If
                If String.IsNullOrEmpty(unit.CurrentTemplates.ProfileSeriesBackendName) Then
                    Continue For
                End If
                code.AutoGenerated = DiscountCode.AutoGeneratedTypes.ProfileSeries
                code.Name = unit.CurrentTemplates.ProfileSeriesBackendName.Trim()
            Else
                code.Name = unit.SeriesName.Trim()
                code.AutoGenerated = DiscountCode.AutoGeneratedTypes.Series
            End If
            found = False
            For Each existingCode As DiscountCode In m_Common.DiscountCodes
                ' Duplicates are judged by name and generation type together. The same text can
                ' therefore exist once as a series code and once as a profile-series code.
                If existingCode.Name = code.Name AndAlso existingCode.AutoGenerated = code.AutoGenerated Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                m_Common.DiscountCodes.Add(code)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds discount codes from the final list-price modifiers of unit, mull and common
    ''' containers; windowset containers are not visited here. Containers are clamped again first,
    ''' which leaves values that were already clamped unchanged.
    ''' </summary>
    Private Sub GenerateDiscountCodesForPriceMods(ByVal forProfileCategory As Boolean)
        Dim finalMods As ScriptPriceModList

        For Each unitPMC As PriceModContainer In m_lUnitPriceMods
            If unitPMC IsNot Nothing Then
                unitPMC.ApplyMinMax()
                finalMods = unitPMC.GetFinalPriceMods()
                For Each pm As ScriptPriceMod In finalMods
                    AddDiscountCodeForPriceMod(pm, forProfileCategory)
                Next
            End If
        Next

        For Each mullPMC As PriceModContainer In m_lMullPriceMods
            If mullPMC IsNot Nothing Then
                mullPMC.ApplyMinMax()
                finalMods = mullPMC.GetFinalPriceMods()
                For Each pm As ScriptPriceMod In finalMods
                    AddDiscountCodeForPriceMod(pm, forProfileCategory)
                Next
            End If
        Next

        m_CommonPriceMods.ApplyMinMax()
        finalMods = m_CommonPriceMods.GetFinalPriceMods()
        For Each pm As ScriptPriceMod In finalMods
            AddDiscountCodeForPriceMod(pm, forProfileCategory)
        Next
    End Sub

    ''' <summary>
    ''' Only modifiers whose full name already appears in m_Common.PricingModifiers produce codes,
    ''' so this is meaningful only after CopyPriceModsToCommon. Codes are keyed by the trimmed bare
    ''' Name, or by the category name for profile categories, while the modifier is registered by
    ''' FullName. For example, Grid under the prefixes Unit 1 and Unit 2 gives one code Grid holding
    ''' both full names.
    ''' </summary>
    Private Sub AddDiscountCodeForPriceMod(ByVal scriptMod As ScriptPriceMod, ByVal forProfileCategory As Boolean)
        Dim found As Boolean = False
        ' In profile-category mode, a modifier without a category name cannot form a code and is
        ' ignored.
        If forProfileCategory AndAlso String.IsNullOrEmpty(scriptMod.ProfileCategoryBackendName) Then
            Exit Sub
        End If

        For Each pm As clsNameValueVisible In m_Common.PricingModifiers
            If pm.Name = scriptMod.FullName Then
                found = True
                Exit For
            End If
        Next

        If found Then
            Dim existingCode As DiscountCode
            Dim code As New DiscountCode
            If forProfileCategory Then
                code.AutoGenerated = DiscountCode.AutoGeneratedTypes.ProfileCategory
                code.Name = scriptMod.ProfileCategoryBackendName.Trim()
            Else
                code.Name = scriptMod.Name.Trim()
                code.AutoGenerated = DiscountCode.AutoGeneratedTypes.PricingModifier
            End If
            existingCode = Nothing
            For Each dc As DiscountCode In m_Common.DiscountCodes
                If dc.Name = code.Name AndAlso dc.AutoGenerated = code.AutoGenerated Then
                    existingCode = dc
                    Exit For
                End If
            Next
            If existingCode IsNot Nothing Then
                existingCode.AddPricingModifier(scriptMod.FullName)
            Else
                code.AddPricingModifier(scriptMod.FullName)
                m_Common.DiscountCodes.Add(code)
            End If
        End If
    End Sub

#End Region

#Region " Pricing Mod "

    ''' <summary>
    ''' Records one history entry, but only when HistoryEnabled is set. Index is the list length
    ''' before adding, so entries number from 0 in insertion order. Negative unit, sub-unit and mull
    ''' numbers and a negative type mean not given and leave those fields unset. Given numbers are
    ''' stored one-based, so unit 0 is shown as 1.
    ''' </summary>
    Public Sub AddPricingHistory(ByVal ModName As String, _
                                 ByVal AfterValue As Single, _
                                 Optional ByVal UnitNumber As Single = -1, _
                                 Optional ByVal SubUnitNumber As Single = -1, _
                                 Optional ByVal Type As SubUnitTypes = CType(-1, SubUnitTypes), _
                                 Optional ByVal MullNumber As Single = -1, _
                                 Optional ByVal Action As String = "", _
                                 Optional ByVal RuleID As Integer = 0, _
                                 Optional ByVal RuleValue As Single = 0, _
                                 Optional ByVal TempPriceMods As Boolean = False)
        If Not HistoryEnabled Then Exit Sub
        Dim Entry As New PricingHistoryEntry
        Dim iType As Integer

        Entry.Index = m_Common.PricingHistoryList.Count
        iType = Type

        ' Fill out the pricing history entry.
        Entry.ModName = ModName
        Entry.Action = Action
        Entry.RuleID = RuleID
        ' The round-trip format keeps every digit of the Single, so the logged rule value parses
        ' back to the same number.
        Entry.RuleValue = RuleValue.ToString("R")
        Entry.AfterValue = AfterValue.ToString
        If UnitNumber >= 0 Then Entry.UnitNumber = (UnitNumber + 1).ToString
        If SubUnitNumber >= 0 Then Entry.SubUnitNumber = (SubUnitNumber + 1).ToString
        If iType >= 0 Then Entry.SubUnitType = Type.ToString
        If MullNumber >= 0 Then Entry.MullNumber = (MullNumber + 1).ToString
        If TempPriceMods Then
            Entry.TempPriceMods = "Temp"
        Else
            Entry.TempPriceMods = ""
        End If
        ' Add the PriceMod Addition to the PricingHistoryList
        m_Common.PricingHistoryList.Add(Entry)
    End Sub

    ''' <summary>
    ''' Runs the public method named GeneratePriceMods_PB followed by the ID, with no arguments. For
    ''' example, ID 12 runs GeneratePriceMods_PB12. With no such method, or an ID of zero or below,
    ''' the containers stay as SetupPriceRules left them.
    ''' </summary>
    Protected Overridable Sub GeneratePriceMods()
        If m_iPriceBookID <= 0 Then Exit Sub

        Dim DynamicMethod As System.Reflection.MethodInfo = Me.GetType.GetMethod("GeneratePriceMods_PB" & m_iPriceBookID.ToString)
        If Not DynamicMethod Is Nothing Then
            DynamicMethod.Invoke(Me, New Object() {})
        End If
    End Sub

#End Region

#Region " Pricing Setup "

    ''' <summary>
    ''' Public wrapper that swaps in the given common object without choosing a price book, so
    ''' overrides of the parameterless version run against it.
    ''' </summary>
    Public Function GetMullsToPrice(ByVal common As MIREVELCommon) As MullList
        Dim State As PricingLibInternalState
        Dim MullList As MullList

        State = ResetState(common, False, -1)
        MullList = GetMullsToPrice()
        RestoreInternalState(State)
        Return MullList

    End Function

    Protected Overridable Function GetMullsToPrice() As MullList
        Return VSALibrary.GetMullsToPriceStandardLogic(m_Common)
    End Function

    Protected Function GetWindowGroup() As AWindowGroup
        Return VSACommon.GetWindowGroup(m_Common)
    End Function

    ''' <summary>
    ''' Builds every container for the current common object before any price-book code runs.
    ''' Windowset, unit and mull containers get a name prefix such as Unit 2 only when there is more
    ''' than one of their kind. A single unit's modifiers therefore keep their plain names. The
    ''' method named SetupPriceRules_PB plus the ID runs last, once all containers exist.
    ''' </summary>
    Protected Overridable Sub SetupPriceRules()
        m_CommonPriceMods = New PriceModContainer()
        m_lWindowsetPriceMods = New PriceModContainerList(m_Common.WindowSets.Count)
        Dim lMulls As MullList
        Dim lSubUnitTypes As List(Of SubUnitTypes)
        Dim DynamicMethod As System.Reflection.MethodInfo
        Dim pmc As PriceModContainer

        For i As Integer = 0 To m_Common.WindowSets.Count - 1
            pmc = New PriceModContainer(m_Common.WindowSets(i))
            If m_Common.WindowSets.Count <> 1 Then
                pmc.ModNamePrefix = "Windowset " & (i + 1).ToString & " "
            End If
            m_lWindowsetPriceMods.Add(pmc)
        Next

        m_lUnitPriceMods = New PriceModContainerList(m_Common.Windows.Count)
        ' Unit containers get an empty sub-unit type list, so their sub-unit dictionaries start
        ' empty. Price-book code can call SetupSubunitHierarchy to add levels.
        lSubUnitTypes = New List(Of SubUnitTypes)(0)
        For i As Integer = 0 To m_Common.Windows.Count - 1
            pmc = New PriceModContainer(m_Common.Windows(i), lSubUnitTypes)
            If m_Common.Windows.Count <> 1 Then
                pmc.ModNamePrefix = "Unit " & (i + 1).ToString & " "
            End If
            m_lUnitPriceMods.Add(pmc)
        Next

        m_lWindowsetUnitPriceMods = New List(Of PriceModContainerList)(m_Common.WindowSets.Count)
        For i As Integer = 0 To m_Common.WindowSets.Count - 1
            m_lWindowsetUnitPriceMods.Add(New PriceModContainerList())
        Next

        ' Links each unit container to every windowset whose window list contains its window,
        ' using that list's Contains.
        For Each unitPMC As PriceModContainer In m_lUnitPriceMods
            For k As Integer = 0 To m_Common.WindowSets.Count - 1
                If m_Common.WindowSets(k).Windows.Contains(unitPMC.ContainingUnit) Then
                    m_lWindowsetUnitPriceMods(k).Add(unitPMC)
                End If
            Next
        Next

        ' Mull containers follow the overridable GetMullsToPrice, so an override changes which
        ' mulls can carry modifiers.
        lMulls = GetMullsToPrice()
        m_lMullPriceMods = New PriceModContainerList(lMulls.Count)
        For i As Integer = 0 To lMulls.Count - 1
            pmc = New PriceModContainer(lMulls(i))
            If lMulls.Count <> 1 Then
                pmc.ModNamePrefix = "Mull " & (i + 1).ToString & " "
            End If
            m_lMullPriceMods.Add(pmc)
        Next

        ' The containers are built even when no price book is chosen, so the copy steps in
        ' RunPricing still find them.
        If m_iPriceBookID <= 0 Then Exit Sub

        DynamicMethod = Me.GetType.GetMethod("SetupPriceRules_PB" & m_iPriceBookID.ToString)
        If Not DynamicMethod Is Nothing Then
            DynamicMethod.Invoke(Me, New Object() {})
        End If
    End Sub

#End Region

#Region " Cost "

    ''' <summary>
    ''' Empty hook for overrides.
    ''' </summary>
    Protected Overridable Sub CalculateCost()
    End Sub

    ''' <summary>
    ''' Walks a multi-level BOM depth first. Every part at this level has its cost computed and
    ''' added onto the price modifier chosen for it, then each child BOM is processed the same way.
    ''' A part whose modifier cannot be found contributes nothing. The lookup window is the one
    ''' whose ID matches the BOM's ReferenceID, searched through sub-units.
    ''' </summary>
    Protected Overridable Sub CalculateMultiLevelBOMCost(ByVal MLB As MultilevelBom)
        If MLB Is Nothing Then Exit Sub

        Dim partCost As Single
        Dim pm As ScriptPriceMod = Nothing
        partCost = 0
        Dim bomWindow As AWindow

        If MLB.Parts IsNot Nothing AndAlso MLB.Parts.Count > 0 Then
            bomWindow = FindMultiLevelBOMWindow(MLB)
            For Each part As MultilevelBomPart In MLB.Parts
                partCost = CalculateMultiLevelBOMPartCost(MLB, part)
                pm = GetMultiLevelBOMPartPriceMod(bomWindow, MLB, part)
                If pm IsNot Nothing Then
                    pm.Value += partCost
                End If
            Next
        End If

        ' A MultilevelBom enumerates its child BOMs, which are priced by recursion.
        If MLB.Count > 0 Then
            For Each childBom As MultilevelBom In MLB
                CalculateMultiLevelBOMCost(childBom)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works out the cost of one part. A visible override question gives the cost directly as its
    ''' float value. Otherwise the item master gives quantity times unit cost, plus labour and
    ''' overhead added once rather than per unit. Example: Value 3, cost 2.5, labour 1 and overhead
    ''' 0.5 give 3 * 2.5 + 1 + 0.5 = 9. No override and no item master gives 0.
    ''' </summary>
    Protected Overridable Function CalculateMultiLevelBOMPartCost(ByVal MLB As MultilevelBom, ByVal Part As MultilevelBomPart) As Single
        If MLB Is Nothing OrElse Part Is Nothing Then Return 0

        Dim cost As Single
        Dim overrideQuestion As Question = Nothing
        cost = 0
        overrideQuestion = GetMultiLevelBOMPartCostOverrideQuestion(MLB, Part)
        If overrideQuestion IsNot Nothing AndAlso overrideQuestion.Visible Then
            cost = overrideQuestion.CurrentFloatValue
        Else
            Dim itemMaster As ItemMasterExtract = Nothing
            itemMaster = DataAccess.GetItemMasterExtract(Part.ID)
            If itemMaster IsNot Nothing Then
                cost = Part.Value * itemMaster.Cost + itemMaster.LaborCost + itemMaster.OverheadCost
            End If
        End If
        Return cost
    End Function

    ''' <summary>
    ''' Finds the modifier to receive a part's cost, searching from narrow to broad. It tries the
    ''' window's own container, then its parent windows by recursion, then the common container,
    ''' then all mull modifiers flattened together. Each list is searched with
    ''' FindMatchingMultiLevelBOMPartPriceMod.
    ''' </summary>
    Protected Overridable Function GetMultiLevelBOMPartPriceMod(ByVal Window As AWindow, ByVal MLB As MultilevelBom, ByVal Part As MultilevelBomPart) As ScriptPriceMod
        If MLB Is Nothing OrElse Part Is Nothing Then Return Nothing

        Dim priceMods As ScriptPriceModList
        Dim result As ScriptPriceMod = Nothing
        priceMods = Nothing

        If Window IsNot Nothing Then
            priceMods = FindScriptPriceModList(Window)
        End If

        If priceMods IsNot Nothing AndAlso priceMods.Count > 0 Then
            Dim match As ScriptPriceMod = FindMatchingMultiLevelBOMPartPriceMod(priceMods, MLB, Part)
            If match IsNot Nothing Then
                Return match
            End If
            ' The parent step runs only when this window's own list was non-empty and held no
            ' match.
            If Window.ParentWindow IsNot Nothing Then
                result = GetMultiLevelBOMPartPriceMod(Window.ParentWindow, MLB, Part)
            End If
        End If

        If result Is Nothing AndAlso m_CommonPriceMods IsNot Nothing Then
            result = FindMatchingMultiLevelBOMPartPriceMod(m_CommonPriceMods.lPriceMods, MLB, Part)
        End If

        If result Is Nothing AndAlso m_lMullPriceMods IsNot Nothing AndAlso m_lMullPriceMods.Count > 0 Then
            priceMods = FindScriptPriceModList(m_lMullPriceMods)
            If priceMods IsNot Nothing AndAlso priceMods.Count > 0 Then
                result = FindMatchingMultiLevelBOMPartPriceMod(priceMods, MLB, Part)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Makes three passes, and the first hit wins: a Name equal to the part ID plus Cost, then a
    ''' Name containing the BOM name plus Cost, then a Name containing Base Cost. For part A100 in
    ''' BOM Frame, A100 Cost beats Frame Cost, which beats Base Cost, whatever their list order.
    ''' Matching uses Name without prefix or suffix and is case-sensitive.
    ''' </summary>
    Protected Overridable Function FindMatchingMultiLevelBOMPartPriceMod(ByVal ScriptPriceMods As ScriptPriceModList, ByVal MLB As MultilevelBom, ByVal Part As MultilevelBomPart) As ScriptPriceMod
        If MLB Is Nothing OrElse Part Is Nothing Then Return Nothing

        If ScriptPriceMods IsNot Nothing AndAlso ScriptPriceMods.Count > 0 Then
            Dim pm As ScriptPriceMod = Nothing
            Dim costSuffix As String = " Cost"

            For Each pm In ScriptPriceMods
                If pm.Name.Equals(Part.ID & costSuffix) Then
                    Return pm
                End If
            Next

            For Each pm In ScriptPriceMods
                If pm.Name.Contains(MLB.Name & costSuffix) Then
                    Return pm
                End If
            Next

            For Each pm In ScriptPriceMods
                If pm.Name.Contains("Base" & costSuffix) Then
                    Return pm
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up a per-part override question. The BOM's ReferenceID is parsed as a GUID to find a
    ''' window in m_Common.Windows, then the Costing Override group, then the question keyed by the
    ''' part ID. A missing window, group or question gives Nothing.
    ''' </summary>
    Protected Overridable Function GetMultiLevelBOMPartCostOverrideQuestion(ByVal MLB As MultilevelBom, ByVal Part As MultilevelBomPart) As Question
        If MLB Is Nothing OrElse Part Is Nothing Then Return Nothing

        Dim q As Question
        Dim qg As QuestionGroup
        Dim unit As AWindow = Nothing
        qg = Nothing
        q = Nothing

        If MLB.ReferenceID IsNot Nothing Then
            ' A ReferenceID that is not valid GUID text makes the Guid constructor throw here.
            unit = m_Common.Windows(New Guid(MLB.ReferenceID))
            If unit IsNot Nothing AndAlso unit.QuestionGroups IsNot Nothing AndAlso unit.QuestionGroups.Count > 0 Then
                qg = unit.QuestionGroups("Costing Override")
                If qg IsNot Nothing AndAlso qg.Questions IsNot Nothing AndAlso qg.Questions.Count > 0 Then
                    q = qg.Questions(Part.ID)
                End If
            End If
        End If

        Return q
    End Function

    ''' <summary>
    ''' Returns the first top-level window, or nested sub-unit, whose ID matches the BOM's
    ''' ReferenceID, or Nothing.
    ''' </summary>
    Protected Overridable Function FindMultiLevelBOMWindow(ByVal MLB As MultilevelBom) As AWindow
        Dim found As AWindow = Nothing
        If m_Common.Windows IsNot Nothing AndAlso m_Common.Windows.Count > 0 Then
            For Each unit As AWindow In m_Common.Windows
                found = FindMultiLevelBOMWindow(unit, MLB)
                If found IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return found
    End Function

    ''' <summary>
    ''' Searches depth first: this window, then each sub-unit in order. The ID is compared as its
    ''' default GUID text using ordinal String.Equals. ReferenceID must therefore be lower-case
    ''' hyphenated text to match.
    ''' </summary>
    Protected Overridable Function FindMultiLevelBOMWindow(ByVal window As AWindow, ByVal MLB As MultilevelBom) As AWindow
        If window.ID.ToString().Equals(MLB.ReferenceID) Then
            Return window
        End If

        Dim found As AWindow = Nothing
        Dim subUnit As AWindow
        If window.SubUnits IsNot Nothing AndAlso window.SubUnits.Count > 0 Then
            For Each subUnit In window.SubUnits
                found = FindMultiLevelBOMWindow(subUnit, MLB)
                If found IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return found
    End Function

    ''' <summary>
    ''' Returns the modifier list of the container that owns the given window, matched by window ID.
    ''' It checks each unit container and then that unit's sub-unit containers recursively. Returns
    ''' Nothing when no container owns the window.
    ''' </summary>
    Protected Overridable Function FindScriptPriceModList(ByVal window As AWindow) As ScriptPriceModList
        Dim result As ScriptPriceModList = Nothing
        If m_lUnitPriceMods IsNot Nothing AndAlso m_lUnitPriceMods.Count > 0 Then
            For Each pmc As PriceModContainer In m_lUnitPriceMods
                If pmc.ContainingUnit IsNot Nothing Then
                    If pmc.ContainingUnit.ID.Equals(window.ID) Then
                        result = pmc.lPriceMods
                        Exit For
                    End If
                End If
                If pmc.lSubUnits IsNot Nothing AndAlso pmc.lSubUnits.Count > 0 Then
                    result = FindScriptPriceModList(window, pmc.lSubUnits)
                    If result IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs the same search within a sub-unit dictionary. The inner Exit For only leaves the
    ''' container loop, so the result is checked again to end the loop over sub-unit types.
    ''' </summary>
    Protected Overridable Function FindScriptPriceModList(ByVal window As AWindow, ByVal SubUnits As Dictionary(Of SubUnitTypes, PriceModContainerList)) As ScriptPriceModList
        Dim result As ScriptPriceModList = Nothing
        If SubUnits IsNot Nothing AndAlso SubUnits.Count > 0 Then
            For Each kvp As KeyValuePair(Of SubUnitTypes, PriceModContainerList) In SubUnits
                For Each pmc As PriceModContainer In kvp.Value
                    If pmc.ContainingUnit IsNot Nothing Then
                        If pmc.ContainingUnit.ID.Equals(window.ID) Then
                            result = pmc.lPriceMods
                            Exit For
                        End If
                    End If
                    If pmc.lSubUnits IsNot Nothing AndAlso pmc.lSubUnits.Count > 0 Then
                        result = FindScriptPriceModList(window, pmc.lSubUnits)
                        If result IsNot Nothing Then
                            Exit For
                        End If
                    End If
                Next
                If result IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Flattens every modifier of the given containers and all their sub-unit containers into a new
    ''' list. Empty or missing input yields an empty list, not Nothing.
    ''' </summary>
    Protected Overridable Function FindScriptPriceModList(ByVal pmcl As PriceModContainerList) As ScriptPriceModList
        Dim result As New ScriptPriceModList()
        Dim pmc As PriceModContainer
        If pmcl IsNot Nothing AndAlso pmcl.Count > 0 Then
            For Each pmc In pmcl
                If pmc.lPriceMods IsNot Nothing Then
                    result.AddRange(pmc.lPriceMods)
                End If
                If pmc.lSubUnits IsNot Nothing AndAlso pmc.lSubUnits.Count > 0 Then
                    result.AddRange(FindScriptPriceModList(pmc.lSubUnits))
                End If
            Next
        End If
        Return result
    End Function

    Protected Overridable Function FindScriptPriceModList(ByVal SubUnits As Dictionary(Of SubUnitTypes, PriceModContainerList)) As ScriptPriceModList
        Dim result As New ScriptPriceModList()
        Dim kvp As KeyValuePair(Of SubUnitTypes, PriceModContainerList)
        Dim pmc As PriceModContainer
        If SubUnits IsNot Nothing AndAlso SubUnits.Count > 0 Then
            For Each kvp In SubUnits
                For Each pmc In kvp.Value
                    If pmc.lPriceMods IsNot Nothing Then
                        result.AddRange(pmc.lPriceMods)
                    End If
                    If pmc.lSubUnits IsNot Nothing AndAlso pmc.lSubUnits.Count > 0 Then
                        result.AddRange(FindScriptPriceModList(pmc.lSubUnits))
                    End If
                Next
            Next
        End If
        Return result
    End Function

#End Region

#Region " General Dimensional Lookup and Calculations "

    Protected Overridable Function DimensionalLookup(ByVal params As WindowsetPricingDimensionLookupParams) As Single
        Return VSALibrary.DimensionalLookup(params)
    End Function

    ''' <summary>
    ''' Runs a dimensional lookup against another common object, using the given price book ID
    ''' instead of one chosen from its quote. The PricingVariableDimensions argument reaches the
    ''' DimensionSets overload by implicit enum conversion, so the underlying values of the two
    ''' enums must line up.
    ''' </summary>
    Public Function DimensionalLookupWithSpecifiedCommon(ByVal common As MIREVELCommon, _
                                                         ByVal unit As AWindow, _
                                                         ByVal glass As Glass, _
                                                         ByVal dimset As PricingVariableDimensions, _
                                                         ByVal bestfit As Boolean, _
                                                         ByVal rorder As Data.RoundFirst, _
                                                         ByVal PriceCode As String, _
                                                         ByVal PriceGroupID As Integer, _
                                                         ByVal PriceBookID As Integer, _
                                                         ByVal DataAccess As Data.IDataAccess) As Single
        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, PriceBookID)
        Retval = DimensionalLookup(unit, glass, dimset, bestfit, rorder, PriceCode, PriceGroupID)
        RestoreInternalState(State)
        Return Retval
    End Function

    Protected Overridable Function DimensionalLookup(ByVal unit As AWindow, _
                                                     ByVal glass As Glass, _
                                                     ByVal dimset As DimensionSets, _
                                                     ByVal bestfit As Boolean, _
                                                     ByVal rorder As Data.RoundFirst, _
                                                     ByVal PriceCode As String, _
                                                     ByVal PriceGroupID As Integer) As Single
        ' Uses this instance's price book and data access together with the swapped-in common
        ' object.
        Return VSALibrary.DimensionalLookupStandardLogic(m_Common, unit, glass, dimset, bestfit, rorder, PriceCode, PriceGroupID, m_iPriceBookID, DataAccess)
    End Function

    Protected Overridable Function CalculateArea(ByVal params As WindowsetPricingCalculationParams) As Single
        Return VSALibrary.CalculateArea(params)
    End Function

    ''' <summary>
    ''' Calculates area for another common object. The application-level rounding enums convert
    ''' implicitly to RoundingDirections for the overridable overload, so their underlying values
    ''' must correspond.
    ''' </summary>
    Public Function CalculateAreaWithSpecifiedCommon(ByVal common As MIREVELCommon, _
                        ByVal unit As AWindow, _
                        ByVal glass As Glass, _
                        ByVal dimset As PricingVariableDimensions, _
                        ByVal PreRoundDir As RoundingDirectionsApplication, _
                        ByVal PreRoundPrecision As Single, _
                        ByVal PostRoundDir As RoundingDirectionsApplication, _
                        ByVal PostRoundPrecision As Single) As Single
        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, -1)
        Retval = CalculateArea(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        RestoreInternalState(State)

        Return Retval

    End Function

    Protected Overridable Function CalculateArea(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateAreaStandardLogic(m_Common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateAreaGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateAreaGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateAreaFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateAreaFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Area of the overall window group, from GetWindowGroupDimensions; it becomes an area of 0 by
    ''' 0 when there is no group.
    ''' </summary>
    Protected Function CalculateAreaWindowGroup(ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim wdth As Single = 0, hgt As Single = 0
        GetWindowGroupDimensions(wdth, hgt)
        Return VSALibrary.CalculateAreaGeneral(wdth, hgt, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Overridable Function CalculateUnitedInch(ByVal params As WindowsetPricingCalculationParams) As Single
        Return VSALibrary.CalculateUnitedInch(params)
    End Function

    ''' <summary>
    ''' Same save, swap and restore wrapper as the area version, for united inches.
    ''' </summary>
    Public Function CalculateUnitedInchWithSpecifiedCommon(ByVal common As MIREVELCommon, _
                        ByVal unit As AWindow, _
                        ByVal glass As Glass, _
                        ByVal dimset As PricingVariableDimensions, _
                        ByVal PreRoundDir As RoundingDirectionsApplication, _
                        ByVal PreRoundPrecision As Single, _
                        ByVal PostRoundDir As RoundingDirectionsApplication, _
                        ByVal PostRoundPrecision As Single) As Single
        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, -1)
        Retval = CalculateUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        RestoreInternalState(State)

        Return Retval

    End Function

    Protected Overridable Function CalculateUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateUnitedInchStandardLogic(m_Common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateUnitedInchGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateUnitedInchGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateUnitedInchFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateUnitedInchWindowGroup(ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim wdth As Single = 0, hgt As Single = 0
        GetWindowGroupDimensions(wdth, hgt)
        Return VSALibrary.CalculateUnitedInchGeneral(wdth, hgt, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Same wrapper for radius united inches; only frame dimensions succeed, as
    ''' CalculateRadiusUnitedInch shows.
    ''' </summary>
    Public Function CalculateRadiusUnitedInchWithSpecifiedCommon(ByVal common As MIREVELCommon, _
        ByVal unit As AWindow, _
        ByVal glass As Glass, _
        ByVal dimset As PricingVariableDimensions, _
        ByVal PreRoundDir As RoundingDirectionsApplication, _
        ByVal PreRoundPrecision As Single, _
        ByVal PostRoundDir As RoundingDirectionsApplication, _
        ByVal PostRoundPrecision As Single) As Single
        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, -1)
        Retval = CalculateRadiusUnitedInch(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        RestoreInternalState(State)

        Return Retval

    End Function

    ''' <summary>
    ''' Only frame dimensions are supported; every other dimension set throws. With no unit, the
    ''' result is the sum over all top-level windows.
    ''' </summary>
    Protected Overridable Function CalculateRadiusUnitedInch(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim RetVal As Single = 0

        Select Case dimset
            Case DimensionSets.Glass
                Throw New NotImplementedException("Glass radius united inch calculations are not yet supported.")
            Case DimensionSets.Frame
                If unit Is Nothing Then
                    For Each u As AWindow In m_Common.Windows
                        RetVal += CalculateRadiusUnitedInchFrame(u, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                    Next
                Else
                    ' Top-level windows have SubUnitType NotSpecified, so a sub-unit is measured
                    ' as its whole root unit's frame.
                    Do While unit.SubUnitType <> SubUnitTypes.NotSpecified
                        unit = unit.ParentWindow
                    Loop
                    RetVal = CalculateRadiusUnitedInchFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
                End If
            Case DimensionSets.SubUnit
                Throw New NotImplementedException("Radius united inch calculations have not been implemented for subunit dimensions.")
            Case DimensionSets.WindowGroup
                Throw New NotImplementedException("Radius united inch calculations have not been implemented for the window group dimensions.")
            Case DimensionSets.RoughOpening
                Throw New NotImplementedException("Rough opening radius united inch calculations are not yet supported.")
            Case DimensionSets.Wrapping
                Throw New NotImplementedException("Wrapping radius united inch calculations are not yet supported.")
            Case Else
                Throw New NotImplementedException(dimset.ToString() & " united inch calculations are not yet supported.")
        End Select

        Return RetVal
    End Function

    ''' <summary>
    ''' Only right-triangle shapes give a non-zero result: width plus height. The height is reduced
    ''' by the Frame Short Side dimension when that dimension is visible. Each side is pre-rounded
    ''' separately and the sum is post-rounded. Example: width 36, height 48 and a visible short
    ''' side of 12 give 36 + 36 = 72 before rounding. Other shapes return 0.
    ''' </summary>
    Protected Function CalculateRadiusUnitedInchFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim RetVal As Single = 0
        Dim ShapeType As GeneralShapeTypes = SharedLibrary.GetGeneralShape(unit.Shape)

        If ShapeType = GeneralShapeTypes.RightTriangle Then
            Dim temp1 As Single = Round(unit.Width, PreRoundPrecision, PreRoundDir)
            Dim temp2 As Single = unit.Height
            Dim d As Dimension = unit.Dimensions("Frame Short Side")
            If Not d Is Nothing AndAlso d.Visible Then temp2 -= d.Value
            temp2 = Round(temp2, PreRoundPrecision, PreRoundDir)
            RetVal = Round(temp1 + temp2, PostRoundPrecision, PostRoundDir)
        End If

        Return RetVal
    End Function

    Protected Overridable Function CalculateDiagonal(ByVal params As WindowsetPricingCalculationParams) As Single
        Return VSALibrary.CalculateDiagonal(params)
    End Function

    ''' <summary>
    ''' Same save, swap and restore wrapper, for diagonal measures.
    ''' </summary>
    Public Function CalculateDiagonalWithSpecifiedCommon(ByVal common As MIREVELCommon, _
                        ByVal unit As AWindow, _
                        ByVal glass As Glass, _
                        ByVal dimset As PricingVariableDimensions, _
                        ByVal PreRoundDir As RoundingDirectionsApplication, _
                        ByVal PreRoundPrecision As Single, _
                        ByVal PostRoundDir As RoundingDirectionsApplication, _
                        ByVal PostRoundPrecision As Single) As Single
        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, -1)
        Retval = CalculateDiagonal(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
        RestoreInternalState(State)

        Return Retval

    End Function

    Protected Overridable Function CalculateDiagonal(ByVal unit As AWindow, ByVal glass As Glass, ByVal dimset As DimensionSets, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalStandardLogic(m_Common, unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateDiagonalGlass(ByVal glass As Glass, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalGlass(glass, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateDiagonalFrame(ByVal unit As AWindow, ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Return VSALibrary.CalculateDiagonalFrame(unit, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    Protected Function CalculateDiagonalWindowGroup(ByVal PreRoundDir As RoundingDirections, ByVal PreRoundPrecision As Single, ByVal PostRoundDir As RoundingDirections, ByVal PostRoundPrecision As Single) As Single
        Dim wdth As Single = 0, hgt As Single = 0
        GetWindowGroupDimensions(wdth, hgt)
        Return VSALibrary.CalculateDiagonalGeneral(wdth, hgt, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision)
    End Function

    ''' <summary>
    ''' Same wrapper, for custom pricing variables named by BackendName; the base overload returns
    ''' 0.
    ''' </summary>
    Public Function CalculateOtherPricingVariableWithSpecifiedCommon(ByVal common As MIREVELCommon, _
    ByVal unit As AWindow, _
    ByVal glass As Glass, _
    ByVal dimset As PricingVariableDimensions, _
    ByVal PreRoundDir As RoundingDirectionsApplication, _
    ByVal PreRoundPrecision As Single, _
    ByVal PostRoundDir As RoundingDirectionsApplication, _
    ByVal PostRoundPrecision As Single, _
    ByVal BackendName As String) As Single

        Dim State As PricingLibInternalState
        Dim Retval As Single

        State = ResetState(common, False, -1)
        Retval = CalculateOtherPricingVariable(unit, glass, dimset, PreRoundDir, PreRoundPrecision, PostRoundDir, PostRoundPrecision, BackendName)
        RestoreInternalState(State)

        Return Retval

    End Function

    Protected Overridable Function CalculateOtherPricingVariable(ByVal unit As AWindow, _
    ByVal glass As Glass, _
    ByVal dimset As DimensionSets, _
    ByVal PreRoundDir As RoundingDirections, _
    ByVal PreRoundPrecision As Single, _
    ByVal PostRoundDir As RoundingDirections, _
    ByVal PostRoundPrecision As Single, _
    ByVal BackendName As String) As Single

        ' Basic PKSU pricing cannot calculate this price.    This function is to
        ' be overriden in custom dll libraries to handle custom extra pricing
        ' Dimensions.
        Return 0.0
    End Function

    Protected Overridable Function CalculateOtherPricingVariable(ByVal params As WindowsetPricingCalculationParams) As Single
        Return VSALibrary.CalculateOtherPricingVariable(params)
    End Function
#End Region

#Region " Window Group Dimensional Functions "

    ''' <summary>
    ''' Each call recomputes the full group dimensions and keeps one of them; GetWindowGroupHeight
    ''' below does the same.
    ''' </summary>
    Protected Function GetWindowGroupWidth() As Single
        Dim wdth As Single = 0, hgt As Single = 0
        GetWindowGroupDimensions(wdth, hgt)
        Return wdth
    End Function

    Protected Function GetWindowGroupHeight() As Single
        Dim wdth As Single = 0, hgt As Single = 0
        GetWindowGroupDimensions(wdth, hgt)
        Return hgt
    End Function

    ''' <summary>
    ''' Overall size of the window group, or 0 by 0 when the common object has no group. It is
    ''' overridable so price books can measure differently.
    ''' </summary>
    Public Overridable Sub GetWindowGroupDimensions(ByRef fWidth As Single, ByRef fHeight As Single)
        Dim wg As AWindowGroup = GetWindowGroup()
        If wg Is Nothing Then
            fWidth = 0
            fHeight = 0
        Else
            wg.GetOverallDimensions(True, True, fWidth, fHeight)
        End If
    End Sub

#End Region

#Region " Add Qty by Glass Count Functions "

    Protected Function GetNumberOfLites(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLites(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLites(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLites(unit, glass)
        Return qty
    End Function

    ''' <summary>
    ''' Entry point for the application. A Nothing glass counts lites for the whole unit, otherwise
    ''' only for that glass. The other ForApp functions below follow the same rule for their lite
    ''' shapes.
    ''' </summary>
    Public Function GetNumberOfLitesForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLites(unit)
        Else
            Return GetNumberOfLites(unit, glass)
        End If
    End Function

    Protected Function GetNumberOfLitesRectangle(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesRectangle(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLitesRectangle(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesRectangle(unit, glass)
        Return qty
    End Function

    Public Function GetNumberOfLitesRectangleForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLitesRectangle(unit)
        Else
            Return GetNumberOfLitesRectangle(unit, glass)
        End If
    End Function

    Protected Function GetNumberOfLitesRadius(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesRadius(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLitesRadius(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesRadius(unit, glass)
        Return qty
    End Function

    Public Function GetNumberOfLitesRadiusForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLitesRadius(unit)
        Else
            Return GetNumberOfLitesRadius(unit, glass)
        End If
    End Function

    Protected Function GetNumberOfLitesSpoke(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesSpoke(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLitesSpoke(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesSpoke(unit, glass)
        Return qty
    End Function

    Public Function GetNumberOfLitesSpokeForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLitesSpoke(unit)
        Else
            Return GetNumberOfLitesSpoke(unit, glass)
        End If
    End Function

    Protected Function GetNumberOfLitesSpider(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesSpider(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLitesSpider(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesSpider(unit, glass)
        Return qty
    End Function

    Public Function GetNumberOfLitesSpiderForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLitesSpider(unit)
        Else
            Return GetNumberOfLitesSpider(unit, glass)
        End If
    End Function

    Protected Function GetNumberOfLitesGothic(ByVal unit As AWindow) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesGothic(unit)
        Return qty
    End Function

    Protected Function GetNumberOfLitesGothic(ByVal unit As AWindow, ByVal glass As Glass) As Single
        Dim qty As Single = 0
        qty = SharedLibrary.GetNumberOfLitesGothic(unit, glass)
        Return qty
    End Function

    Public Function GetNumberOfLitesGothicForApp(ByVal unit As AWindow, ByVal glass As Glass) As Single
        If glass Is Nothing Then
            Return GetNumberOfLitesGothic(unit)
        Else
            Return GetNumberOfLitesGothic(unit, glass)
        End If
    End Function

#End Region

    ' Moved to SharedLibrary
#Region " Rounding "

    ''' <summary>
    ''' Rounding is delegated to SharedLibrary; the overloads differ only in whether the input and
    ''' precision are Single or Double.
    ''' </summary>
    Protected Function Round(ByVal Input As Single, ByVal Precision As Single, ByVal Dir As RoundingDirections) As Single
        Return SharedLibrary.Round(Input, Precision, Dir)
    End Function

    Protected Function Round(ByVal Input As Single, ByVal Precision As Double, ByVal Dir As RoundingDirections) As Single
        Return SharedLibrary.Round(Input, Precision, Dir)
    End Function

    Protected Function Round(ByVal Input As Double, ByVal Precision As Double, ByVal Dir As RoundingDirections) As Double
        Return SharedLibrary.Round(Input, Precision, Dir)
    End Function

#End Region

#Region "PriceBook Helpers"
    ''' <summary>
    ''' Picks the price book matching the quote's price book name. When none matches, it falls back
    ''' to the first listed book, and an empty list leaves 0. A public ChoosePriceBook_PB method for
    ''' that ID may then replace it with its own return value. Example: the quote names an unknown
    ''' book and the first book has ID 7, so ChoosePriceBook_PB7, if present, returns the final ID.
    ''' </summary>
    Protected Overridable Function ChoosePriceBook() As Integer
        Dim ID As Integer = GetPriceBookID(GetQuotePriceBookName)
        If ID = 0 Then
            Dim al As PKPriceBookList
            al = GetAllPriceBooks()
            If al.Count <> 0 Then
                ID = al(0).PriceBookID
            End If
        End If

        ' Call a subroutine (if there is one) specific to the selected price book.
        If ID <> 0 Then
            Dim DynamicMethod As System.Reflection.MethodInfo = Me.GetType.GetMethod("ChoosePriceBook_PB" & ID.ToString)
            If Not DynamicMethod Is Nothing Then
                ' The Object result is converted to Integer implicitly, so that method must return
                ' something convertible to an ID.
                ID = DynamicMethod.Invoke(Me, Nothing)
            End If
        End If

        Return ID

    End Function

    ''' <summary>
    ''' Reads the price book name from the quote of the first windowset's group. Returns Nothing
    ''' when there are no windowsets, no group or no quote.
    ''' </summary>
    Protected Function GetQuotePriceBookName() As String
        Dim ReturnValue As String = Nothing
        If m_Common.WindowSets.Count <> 0 AndAlso Not m_Common.WindowSets(0).ParentWindowGroup Is Nothing AndAlso Not m_Common.WindowSets(0).ParentWindowGroup.Quote Is Nothing Then
            Dim objQuote As clsQuotation = m_Common.WindowSets(0).ParentWindowGroup.Quote
            If objQuote IsNot Nothing Then
                ReturnValue = objQuote.PriceBookBackendName
            End If
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns 0 when no price book has the given name, which makes ChoosePriceBook use its
    ''' fallback.
    ''' </summary>
    Protected Function GetPriceBookID(ByVal PriceBookName As String) As Integer
        Dim al As PKPriceBookList = GetAllPriceBooks()
        Dim PB As PKPriceBook = al.FindByName(PriceBookName)
        Dim retval As Integer = 0

        If Not PB Is Nothing Then retval = PB.PriceBookID

        Return retval
    End Function

    Protected Function GetAllPriceBooks() As PKPriceBookList

        If m_lPriceBooks Is Nothing Then m_lPriceBooks = DataAccess.GetAllPriceBooks

        Return m_lPriceBooks
    End Function

#End Region

#Region " Custom Pricing Functions "

    ''' <summary>
    ''' Defaults for overrides. The three hooks give False, 0 and no action respectively.
    ''' </summary>
    Protected Overridable Function CustomCondition(ByVal FunctionName As String, ByVal Params As CustomPricingConditionParam) As Boolean
        Return False
    End Function

    Protected Overridable Function CustomValue(ByVal FunctionName As String, ByVal Params As CustomPricingValueParam) As Single
        Return 0
    End Function

    Protected Overridable Sub CustomAction(ByVal FunctionName As String, ByVal Params As CustomPricingActionParam)
    End Sub

#End Region

#Region " Populating Extra Fields from QnA Entries "

    ''' <summary>
    ''' Treats a missing question as hidden so callers need no separate null check; the Dimension
    ''' overload does the same.
    ''' </summary>
    Public Shared Function IsVisible(ByVal Question As Question) As Boolean
        If Question Is Nothing Then Return False

        Return Question.Visible
    End Function

    Public Shared Function IsVisible(ByVal Dimension As Dimension) As Boolean
        If Dimension Is Nothing Then Return False

        Return Dimension.Visible
    End Function

    ''' <summary>
    ''' Empty hook. RunPricing calls it last, after all modifiers and discounts are in place.
    ''' </summary>
    Protected Overridable Sub PopulateExtraFieldsFromQuestions()
    End Sub

    ''' <summary>
    ''' Writes one extra data field from a question's answer, then repeats for each sub-unit
    ''' recursively, whether or not this window had the question. The field name is
    ''' dicAttributes(questionGroupQuestion); that key must exist or the dictionary indexer throws.
    ''' An empty value adds nothing, so unanswered or unsupported question types leave no field.
    ''' </summary>
    Protected Overridable Sub PopulateExtraFieldsFromQuestionsForWindow(ByVal window As AWindow, _
                                                                      ByVal questionGroupQuestion As String, _
                                                                      ByVal questionGroup As String, _
                                                                      ByVal question As String, _
                                                                      ByVal dicAttributes As Dictionary(Of String, String), _
                                                                      ByVal useBackendName As Boolean)
        Dim q As Question
        Dim qg As QuestionGroup = window.QuestionGroups(questionGroup)
        Dim fieldValue As String
        Dim subUnit As AWindow

        If qg IsNot Nothing Then
            q = qg.Questions(question)
            If q IsNot Nothing Then
                fieldValue = ""
                Select Case q.QuestionType
                    Case QuestionTypes.None
                    Case QuestionTypes.MultiChoiceText
                        If q.CurrentAnswer IsNot Nothing Then
                            If useBackendName Then
                                fieldValue = q.CurrentAnswer.BackendName
                            Else
                                fieldValue = q.CurrentAnswer.DisplayName
                            End If
                        End If
                    Case QuestionTypes.FreeNumeric
                        ' -1 is treated as no answer. With useBackendName set, the invariant
                        ' culture keeps the decimal separator stable.
                        If q.CurrentFloatValue <> -1 Then
                            If useBackendName Then
                                fieldValue = q.CurrentFloatValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            Else
                                fieldValue = q.CurrentFloatValue.ToString()
                            End If
                        End If
                    Case QuestionTypes.Text
                        If Not String.IsNullOrEmpty(q.CurrentStringValue) Then
                            fieldValue = q.CurrentStringValue
                        End If
                End Select
                If Not String.IsNullOrEmpty(fieldValue) Then
                    SharedLibrary.AddExtraDataField(m_Common, dicAttributes(questionGroupQuestion), fieldValue)
                End If
            End If
        End If

        For Each subUnit In window.SubUnits
            PopulateExtraFieldsFromQuestionsForWindow(subUnit, questionGroupQuestion, questionGroup, question, dicAttributes, useBackendName)
        Next
    End Sub

    ''' <summary>
    ''' Empty hook for overrides.
    ''' </summary>
    Public Overridable Sub GetProductMatchDisplayProperties(ByVal oParam As GetProductMatchDisplayPropertiesParams)
    End Sub

#End Region

#Region "Grille"
    Public Overridable Sub GetGrilleLiteCountInformation(ByVal GrilleSettings As GrilleBOMLogic.GrilleBOMSettings)
        ' To be overridden by customers
    End Sub
#End Region

#Region " BestFit for Cost "

    ''' <summary>
    ''' Gives the sizes for a dimensional lookup. It starts from the window's Width and Height. Each
    ''' is replaced by its dimension's current answer value when DimensionAnswerIsCustom reports the
    ''' answer is not custom and an answer exists.
    ''' </summary>
    Private Sub DimensionLookupSizeAdjustments(ByVal sourceWindow As AWindow,
                                               ByRef width As Single,
                                               ByRef height As Single)
        Dim wdth As Dimension = sourceWindow.Dimensions.FindByType(MeasurementTypes.Width)
        Dim hgt As Dimension = sourceWindow.Dimensions.FindByType(MeasurementTypes.Height)

        ' Default to the expected dims.
        width = sourceWindow.Width
        height = sourceWindow.Height

        'Replace dims with answer values if not custom
        If Not DimensionAnswerIsCustom(wdth) Then
            If Not wdth Is Nothing AndAlso Not wdth.CurrentAnswer Is Nothing Then
                width = wdth.CurrentAnswer.FloatValue
            End If
        End If
        If Not DimensionAnswerIsCustom(hgt) Then
            If Not hgt Is Nothing AndAlso Not hgt.CurrentAnswer Is Nothing Then
                height = hgt.CurrentAnswer.FloatValue
            End If
        End If
    End Sub

#End Region

#Region " PromotionDiscount tracking "
    ''' <summary>
    ''' Checks to see if the desired discount is applied via Default or Targeted discounts.
    ''' </summary>
    ''' <returns>Value if discount exists or the default value if discount was not found</returns>
    ''' <remarks></remarks>
    Protected Function GetDiscountLookup(ByVal discountName As String, ByVal defaultValue As Single) As Single
        Dim discountAmount As Single = defaultValue
        ' Among default and targeted discounts with this name, the last default seen is kept until
        ' a targeted one appears, which ends the search. Example: Default 0.1, Default 0.15,
        ' Targeted 0.2, Default 0.05 returns 0.2. With only the two defaults, it returns 0.15. No
        ' match returns defaultValue.
        If Not m_Common Is Nothing AndAlso Not m_Common.AvailableDiscountInfos Is Nothing AndAlso m_Common.AvailableDiscountInfos.Count > 0 Then
            For Each info As CommonLibrary.DiscountInfo In m_Common.AvailableDiscountInfos
                If (info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.DefaultDiscounts OrElse _
                    info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.TargetedDiscounts) _
                    AndAlso info.Name = discountName Then
                    discountAmount = info.Value
                    ' Prefer a target discount. If the break condition is hit then a targeted discount is found
                    If info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.TargetedDiscounts Then
                        Exit For
                    End If
                End If
            Next
        End If

        Return discountAmount
    End Function

    ''' <summary>
    ''' Checks to see if the desired discount is applied via promotions and
    ''' tracks the windows affected by each promotion.
    ''' </summary>
    ''' <returns>Total promotion value if it exists or the default value if it was not found</returns>
    ''' <remarks></remarks>
    Protected Function GetPromotionalLookupByDiscount(ByVal discountName As String,
                                                      ByVal defaultValue As Single,
                                                      ByVal stackAsPercentage As Boolean,
                                                      ByVal affectedWindow As AWindow,
                                                      ByVal affectedWindowSet As AWindowset,
                                                      ByVal affectedWrap As MIREVELWrapping) As Single
        ' Starts at 0 rather than at the default so that matching promotions accumulate. The
        ' default is used only if the total stays 0, which also happens when matching promotions
        ' sum to exactly 0.
        Dim discountAmount As Single = 0.0
        If Not m_Common Is Nothing AndAlso Not m_Common.AvailableDiscountInfos Is Nothing AndAlso m_Common.AvailableDiscountInfos.Count > 0 Then
            For Each info As CommonLibrary.DiscountInfo In m_Common.AvailableDiscountInfos
                If info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.Promotion AndAlso info.Name = discountName Then
                    ' Track the affected windows for promotion counting
                    Dim apc As AppliedPromotionContainer = Nothing
                    ' The first match for a promotion ID creates its tracking entry; later matches
                    ' add windows to it.
                    If Not _promotionLookups.TryGetValue(info.PromotionID, apc) Then
                        apc = New AppliedPromotionContainer(info.PromotionID)
                        _promotionLookups.Add(info.PromotionID, apc)
                    End If

                    ' Add the unit to the affected HashSet if it exists
                    Dim w As AWindow = affectedWindow
                    ' A given window is recorded as its top-level parent, so sub-units count
                    ' toward their unit. Otherwise every window of the windowset is recorded, or
                    ' failing that every window of the wrap. With none given, the promotion is
                    ' tracked with no windows.
                    If Not w Is Nothing Then
                        Do Until w.ParentWindow Is Nothing
                            w = w.ParentWindow
                        Loop
                        apc.WindowIDsInPromotions.Add(w.ID)
                    Else
                        ' Add all affected Windows within the windowset if the windowset is set
                        If Not affectedWindowSet Is Nothing Then
                            For Each u As AWindow In affectedWindowSet.Windows
                                apc.WindowIDsInPromotions.Add(u.ID)
                            Next
                        ElseIf Not affectedWrap Is Nothing Then
                            ' Add all affected Windows within the wrap if the wrap is set
                            For Each u As AWindow In affectedWrap.Windows
                                apc.WindowIDsInPromotions.Add(u.ID)
                            Next
                        End If
                    End If

                    ' Tabulate the total promotion
                    If stackAsPercentage Then
                        ' Percentage stacking combines rates multiplicatively: 0.1 then 0.2 gives
                        ' 0.1 + 0.2 - 0.02 = 0.28, while additive stacking gives 0.3.
                        discountAmount = discountAmount + info.Value - (discountAmount * info.Value)
                    Else
                        discountAmount += info.Value
                    End If
                End If
            Next
        End If

        If discountAmount = 0 Then discountAmount = defaultValue

        Return discountAmount
    End Function

    ''' <summary>
    ''' Calculates the total list price modifiers (excluding temp) in all pricing containers
    ''' Used for determining the promotion condition 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function SumCatalogListPriceMods() As Single
        Dim totalPrice As Single = 0.0

        ' The pricing mod containers will not necessarily contain the price mods
        ' Pricing may manipulate the m_lWindowsetUnitPriceMods dictionary

        ' PM Container Commonprice modifiers
        If Not m_CommonPriceMods Is Nothing Then
            totalPrice += SumNonTemporaryCatalogListPriceModsInList(m_CommonPriceMods.lPriceMods)
        End If

        ' PM Container WindowsetPriceMods
        If Not m_lWindowsetPriceMods Is Nothing AndAlso m_lWindowsetPriceMods.Count > 0 Then
            For Each windowsetPriceModContainer As PriceModContainer In m_lWindowsetPriceMods
                totalPrice += SumNonTemporaryCatalogListPriceModsInList(windowsetPriceModContainer.lPriceMods)
            Next
        End If

        ' PM Container UnitPriceMods
        If Not m_lUnitPriceMods Is Nothing AndAlso m_lUnitPriceMods.Count > 0 Then
            For Each unit As PriceModContainer In m_lUnitPriceMods
                totalPrice += SumNonTemporaryCatalogListPriceModsInList(unit.lPriceMods)

                ' One level of iteration is enough here, because FillSubUnitList copies every
                ' child's lists into its parent. Each unit's sub-unit lists therefore already hold
                ' all descendants.
                If Not unit.lSubUnits Is Nothing AndAlso unit.lSubUnits.Count > 0 Then
                    For Each subUnitType As SubUnitTypes In unit.lSubUnits.Keys
                        If Not unit.lSubUnits(subUnitType) Is Nothing AndAlso unit.lSubUnits(subUnitType).Count > 0 Then
                            For Each subUnit As PriceModContainer In unit.lSubUnits(subUnitType)
                                totalPrice += SumNonTemporaryCatalogListPriceModsInList(subUnit.lPriceMods)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        ' PM Container MullPriceMods
        If Not m_lMullPriceMods Is Nothing AndAlso m_lMullPriceMods.Count > 0 Then
            For Each mull As PriceModContainer In m_lMullPriceMods
                totalPrice += SumNonTemporaryCatalogListPriceModsInList(mull.lPriceMods)
            Next
        End If

        Return totalPrice
    End Function

    ''' <summary>
    ''' Sums non-temporary list-price modifiers below 999999, clamping each to its min and max
    ''' without changing the stored value. Example: a value of 5 with min 10 adds 10; a value of 120
    ''' with max 100 adds 100. Zero values add nothing, whatever VisibleWhenZero says.
    ''' </summary>
    Private Function SumNonTemporaryCatalogListPriceModsInList(ByVal priceModList As ScriptPriceModList) As Single
        Dim totalPrice As Single = 0.0
        If Not priceModList Is Nothing AndAlso priceModList.Count > 0 Then
            For Each pm As ScriptPriceMod In priceModList
                If Not pm.Temporary AndAlso pm.Category = ScriptPriceModCategory.CatalogListPrice AndAlso pm.Value < 999999 Then
                    If (pm.Value < pm.MinValue) Then
                        totalPrice += pm.MinValue
                    ElseIf (pm.Value > pm.MaxValue) Then
                        totalPrice += pm.MaxValue
                    Else
                        totalPrice += pm.Value
                    End If
                End If
            Next
        End If

        Return totalPrice
    End Function

    ''' <summary>
    ''' Returns True if the discount (or promotion, when isPromotion is set) is available, otherwise False.
    ''' </summary>
    ''' <param name="discountName"></param>
    ''' <param name="isPromotion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function DoesDiscountExist(ByVal discountName As String, ByVal isPromotion As Boolean) As Boolean
        ' Matches by name, then by source. When isPromotion is set only promotions count;
        ' otherwise only default or targeted discounts count.
        Dim discExists As Boolean = False

        If Not m_Common Is Nothing AndAlso Not m_Common.AvailableDiscountInfos Is Nothing AndAlso m_Common.AvailableDiscountInfos.Count > 0 Then
            For Each info As CommonLibrary.DiscountInfo In m_Common.AvailableDiscountInfos
                If info.Name = discountName Then
                    If isPromotion AndAlso info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.Promotion Then
                        discExists = True
                        Exit For
                    ElseIf Not isPromotion Then
                        If info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.DefaultDiscounts OrElse _
                            info.Source = CommonLibrary.DiscountInfo.DiscountSourceEnum.TargetedDiscounts Then
                            discExists = True
                            Exit For
                        End If

                    End If
                End If
            Next
        End If

        Return discExists
    End Function

    ''' <summary>
    ''' Container that holds the Affected windowsForPromotion so that incremental promotion counting can be tabulated
    ''' </summary>
    ''' <remarks></remarks>
    Protected Class AppliedPromotionContainer
        Public Sub New(ByVal promotionID As Integer)
            Me.PromotionID = promotionID
            Me.WindowIDsInPromotions = New HashSet(Of Guid)()
        End Sub

        Public Property PromotionID As Integer

        ''' <summary>
        ''' A HashSet, so a window recorded by several rules counts once toward AppliedUnitCount.
        ''' </summary>
        Public Property WindowIDsInPromotions As HashSet(Of Guid)

    End Class

#End Region

#Region " Price Mod Classes "

    ''' <summary>
    ''' Categories decide which copy step picks a modifier. CatalogListPrice goes to
    ''' PricingModifiers, while Discount and Promotion go to Discounts. None, Standard and Misc
    ''' share CatalogListPrice's value and therefore behave as list prices.
    ''' </summary>
    Protected Enum ScriptPriceModCategory As Integer
        CatalogListPrice = 0
        Discount = 1
        Promotion = 2
        ' The generated price books' names for their list price mods.
        None = CatalogListPrice
        Standard = CatalogListPrice
        Misc = CatalogListPrice
    End Enum

    ''' <summary>
    ''' One named price modifier inside a container. Price-book code adjusts its Value and
    ''' ApplyMinMax clamps it. It is shown under FullName, whose prefix and suffix the container
    ''' stamps when final modifiers are gathered.
    ''' </summary>
    Protected Class ScriptPriceMod
        Private m_fQuantity As Single
        Private m_sItemNumber As String
        Private m_eOverrideType As PriceModOverrideType
        Private m_sProfileCategoryBackendName As String
        Private _category As ScriptPriceModCategory = ScriptPriceModCategory.CatalogListPrice
        Private _grouper As String

        Public Name As String
        ''' <summary>
        ''' Primary sort key for final modifiers; FullName breaks ties.
        ''' </summary>
        Public Order As Integer
        Public Value As Single = 0
        Public Temporary As Boolean
        ''' <summary>
        ''' Bounds used by ApplyMinMax and SumNonTemporaryCatalogListPriceModsInList.
        ''' </summary>
        Public MinValue As Single
        Public MaxValue As Single
        Public NamePrefix As String
        Public NameSuffix As String
        ''' <summary>
        ''' Keeps a zero-valued modifier in the final list instead of dropping it.
        ''' </summary>
        Public VisibleWhenZero As Boolean

        Public Property Quantity() As Single
            Get
                Return m_fQuantity
            End Get
            Set(ByVal newValue As Single)
                If Not m_fQuantity.Equals(newValue) Then
                    m_fQuantity = newValue
                End If
            End Set
        End Property

        Public Property ItemNumber() As String
            Get
                Return m_sItemNumber
            End Get
            Set(ByVal newValue As String)
                If Not m_sItemNumber.Equals(newValue) Then
                    m_sItemNumber = newValue
                End If
            End Set
        End Property

        Public Property OverrideType() As PriceModOverrideType
            Get
                Return m_eOverrideType
            End Get
            Set(ByVal newValue As PriceModOverrideType)
                If Not m_eOverrideType.Equals(newValue) Then
                    m_eOverrideType = newValue
                End If
            End Set
        End Property

        Public Property ProfileCategoryBackendName() As String
            Get
                Return m_sProfileCategoryBackendName
            End Get
            Set(ByVal newValue As String)
                If Not m_sProfileCategoryBackendName.Equals(newValue) Then
                    m_sProfileCategoryBackendName = newValue
                End If
            End Set
        End Property

        Public Property Category() As ScriptPriceModCategory
            Get
                Return _category
            End Get
            Set(ByVal newValue As ScriptPriceModCategory)
                If _category <> newValue Then
                    _category = newValue
                End If
            End Set
        End Property

        Public Property Grouper() As String
            Get
                Return _grouper
            End Get
            Set(ByVal newValue As String)
                _grouper = newValue
            End Set
        End Property

        ''' <summary>
        ''' Base constructor that the others chain into. String fields start empty, the override
        ''' type starts as None and the quantity as 0.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal temporary As Boolean, ByVal order As Integer, ByVal minValue As Single, ByVal maxValue As Single)
            Me.Name = name
            Me.Temporary = temporary
            Me.Order = order
            Me.MinValue = minValue
            Me.MaxValue = maxValue
            NamePrefix = String.Empty
            NameSuffix = String.Empty
            m_sItemNumber = String.Empty
            m_eOverrideType = PriceModOverrideType.None
            m_fQuantity = 0
            m_sProfileCategoryBackendName = String.Empty
        End Sub

        Public Sub New(ByVal name As String, ByVal temporary As Boolean, ByVal order As Integer, ByVal minValue As Single, ByVal maxValue As Single, ByVal quantity As Single)
            Me.New(name, temporary, order, minValue, maxValue)
            ' A quantity of -1 or below leaves the quantity at 0.
            If quantity > -1 Then
                m_fQuantity = quantity
            End If
        End Sub

        Public Sub New(ByVal name As String, ByVal temporary As Boolean, ByVal order As Integer, ByVal minValue As Single, ByVal maxValue As Single, ByVal quantity As Single, ByVal profileCategoryName As String)
            Me.New(name, temporary, order, minValue, maxValue, quantity)
            ' A Nothing or empty category name keeps the empty default.
            If Not String.IsNullOrEmpty(profileCategoryName) Then
                m_sProfileCategoryBackendName = profileCategoryName
            End If
        End Sub

        Public Sub New(ByVal name As String, ByVal temporary As Boolean, ByVal order As Integer, ByVal minValue As Single, ByVal maxValue As Single, ByVal quantity As Single, ByVal profileCategoryName As String, ByVal category As ScriptPriceModCategory, ByVal grouper As String)
            Me.New(name, temporary, order, minValue, maxValue, quantity, profileCategoryName)
            _category = category
            _grouper = grouper
        End Sub

        Public ReadOnly Property FullName() As String
            Get
                Return NamePrefix & Name & NameSuffix
            End Get
        End Property
    End Class

    Protected Class ScriptPriceModList
        Inherits List(Of ScriptPriceMod)

        Public Sub New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal col As IEnumerable(Of ScriptPriceMod))
            MyBase.New(col)
        End Sub
    End Class

    ''' <summary>
    ''' Orders by Order ascending, then by FullName. Modifiers from several containers interleave by
    ''' Order, and equal orders read alphabetically.
    ''' </summary>
    Protected Class ScriptPriceModOrderFullNameComparer
        Implements IComparer(Of ScriptPriceMod)

        Public Function Compare(ByVal x As ScriptPriceMod, ByVal y As ScriptPriceMod) As Integer Implements IComparer(Of ScriptPriceMod).Compare
            Dim result As Integer = x.Order.CompareTo(y.Order)
            If result = 0 Then
                result = x.FullName.CompareTo(y.FullName)
            End If
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Groups the modifiers of one owner: the whole order, a window, one glass lite of a window, a
    ''' windowset or a mull. Unit containers can carry a dictionary of sub-unit containers keyed by
    ''' type. Each list there holds every descendant of that type, not only direct children.
    ''' ModNamePrefix and ModNameSuffix become part of each final modifier's FullName.
    ''' </summary>
    Protected Class PriceModContainer
        Public ContainingMull As Mull
        Public ContainingUnit As AWindow
        Public ContainingGlass As Glass
        Public ContainingWindowset As AWindowset = Nothing
        Public ModNamePrefix As String = String.Empty
        Public ModNameSuffix As String = String.Empty
        Public lPriceMods As ScriptPriceModList
        Public lSubUnits As Dictionary(Of SubUnitTypes, PriceModContainerList)
        ''' <summary>
        ''' Raised when GatherFinalPriceMods passes a promotion-category modifier from this
        ''' container's own list.
        ''' </summary>
        Private _ruleTargetedPromotion As Boolean = False

        Public Property RuleTargetedPromotion() As Boolean
            Get
                Return _ruleTargetedPromotion
            End Get
            Set(ByVal value As Boolean)
                _ruleTargetedPromotion = value
            End Set
        End Property

        Public Sub New(ByVal mull As Mull)
            lPriceMods = New ScriptPriceModList(0)
            ContainingMull = mull
            ContainingUnit = Nothing
            ContainingGlass = Nothing
            ContainingWindowset = Nothing
            lSubUnits = Nothing
        End Sub

        ''' <summary>
        ''' Builds the sub-unit dictionary with one empty list per requested type, without filling
        ''' it.
        ''' </summary>
        Public Sub New(ByVal unit As AWindow, ByVal lSubUnitTypes As List(Of SubUnitTypes))
            lPriceMods = New ScriptPriceModList()
            ContainingMull = Nothing
            ContainingUnit = unit
            ContainingGlass = Nothing
            ContainingWindowset = Nothing
            ConstructSubUnitList(lSubUnitTypes)
        End Sub

        Public Sub New()
            lPriceMods = New ScriptPriceModList(6)
            ContainingMull = Nothing
            ContainingUnit = Nothing
            ContainingGlass = Nothing
            ContainingWindowset = Nothing
            lSubUnits = Nothing
        End Sub

        Public Sub New(ByVal windowset As AWindowset)
            lPriceMods = New ScriptPriceModList()
            ContainingMull = Nothing
            ContainingUnit = Nothing
            ContainingGlass = Nothing
            ContainingWindowset = windowset
            lSubUnits = Nothing
        End Sub

        Public Sub New(ByVal unit As AWindow, ByVal glass As Glass)
            lPriceMods = New ScriptPriceModList()
            ContainingMull = Nothing
            ContainingUnit = unit
            ContainingGlass = glass
            ContainingWindowset = Nothing
            lSubUnits = Nothing
        End Sub

        ''' <summary>
        ''' Capacities come from the direct glass count or the direct sub-units of that type; the
        ''' lists themselves start empty.
        ''' </summary>
        Private Sub ConstructSubUnitList(ByVal lSubUnitTypes As List(Of SubUnitTypes))
            lSubUnits = New Dictionary(Of SubUnitTypes, PriceModContainerList)(lSubUnitTypes.Count)
            Dim count As Integer
            For Each subUnitType As SubUnitTypes In lSubUnitTypes
                If subUnitType = SubUnitTypes.Glass Then
                    count = ContainingUnit.glass.Count
                Else
                    count = ContainingUnit.SubUnits.GetByType(subUnitType).Count
                End If
                lSubUnits.Add(subUnitType, New PriceModContainerList(count))
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the dictionary and fills it from the unit's sub-unit tree, replacing any
        ''' earlier sub-unit containers.
        ''' </summary>
        Public Sub SetupSubunitHierarchy(ByVal lSubUnitTypes As List(Of SubUnitTypes))
            ConstructSubUnitList(lSubUnitTypes)
            FillSubUnitList(Me, lSubUnitTypes)
        End Sub

        ''' <summary>
        ''' Recursively creates a container per sub-unit and copies each child's descendant lists
        ''' into pmc. The child itself is added when its type is requested, except glass-type
        ''' sub-units when Glass is requested. Finally this container's prefix and suffix are
        ''' prepended to each descendant's, so names read outermost first. For example, a unit
        ''' prefix Unit 2 and a lite prefix Lower Glass give Unit 2 Lower Glass.
        ''' </summary>
        Private Sub FillSubUnitList(ByVal pmc As PriceModContainer, ByVal lSubUnitTypes As List(Of SubUnitTypes))
            Dim includeGlass As Boolean
            Dim childPMC As PriceModContainer
            Dim unit As AWindow = pmc.ContainingUnit
            includeGlass = lSubUnitTypes.Contains(SubUnitTypes.Glass)
            Dim glassName As String, prefix As String

            For Each subUnit As AWindow In unit.SubUnits
                childPMC = New PriceModContainer(subUnit, lSubUnitTypes)
                FillSubUnitList(childPMC, lSubUnitTypes)
                For Each subUnitType As SubUnitTypes In lSubUnitTypes
                    pmc.lSubUnits(subUnitType).AddRange(childPMC.lSubUnits(subUnitType))
                Next
                If Not (includeGlass And subUnit.SubUnitType = SubUnitTypes.Glass) AndAlso lSubUnitTypes.Contains(subUnit.SubUnitType) Then
                    pmc.lSubUnits(subUnit.SubUnitType).Add(childPMC)
                End If
            Next

            ' Precedence groups this as (Not count = 0) And (glass list empty). Lites of this unit
            ' are added only when no descendant supplied glass containers.
            If includeGlass AndAlso Not unit.glass.Count = 0 And pmc.lSubUnits(SubUnitTypes.Glass).Count = 0 Then
                For i As Integer = 0 To unit.glass.Count - 1
                    childPMC = New PriceModContainer(unit, unit.glass(i))
                    pmc.lSubUnits(SubUnitTypes.Glass).Add(childPMC)
                    ' A single lite keeps a plain name. For a top-level unit with several lites, a
                    ' positional name such as Left Glass becomes the prefix. Sub-unit lites and
                    ' unnamed positions get a one-based number suffix instead.
                    If unit.glass.Count <> 1 Then
                        glassName = String.Empty
                        If unit.SubUnitType = SubUnitTypes.NotSpecified Then
                            glassName = GetGlassName(unit, unit.glass(i))
                        End If
                        If glassName.Length <> 0 Then
                            childPMC.ModNamePrefix = glassName & " "
                        Else
                            childPMC.ModNameSuffix = " " & (i + 1).ToString
                        End If
                    End If
                Next
            End If

            ' A sub-unit gets its own SubUnitName prefix only when its parent has more than one
            ' sub-unit of the same type.
            If unit.SubUnitType <> SubUnitTypes.NotSpecified AndAlso unit.ParentWindow.SubUnits.GetByType(unit.SubUnitType).Count <> 1 Then
                prefix = unit.SubUnitName & " "
                pmc.ModNamePrefix = prefix
            End If

            If Not pmc.ModNameSuffix.Length = 0 Or Not pmc.ModNamePrefix.Length = 0 Then
                For Each subUnitType As SubUnitTypes In lSubUnitTypes
                    For Each childPMC In pmc.lSubUnits(subUnitType)
                        childPMC.ModNameSuffix = pmc.ModNameSuffix & childPMC.ModNameSuffix
                        childPMC.ModNamePrefix = pmc.ModNamePrefix & childPMC.ModNamePrefix
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Names a lite by its position among the unit's lites, for the product type codes listed.
        ''' Position counts the lites with a smaller start coordinate: Y for the first two groups, X
        ''' for the rest. Example: lites starting at X 0, 30 and 60 in a three-position group put
        ''' the one at 30 in position 1, Center Glass. Other codes or positions return an empty
        ''' string.
        ''' </summary>
        Public Function GetGlassName(ByVal unit As AWindow, ByVal TargetGlass As Glass) As String
            Dim name As String = String.Empty
            Dim position As Integer

            Select Case CInt(unit.ProductType)
                Case 9, 11, 78, 79
                    position = 0
                    For Each lite As Glass In unit.glass
                        If TargetGlass.StartY > lite.StartY Then
                            position += 1
                        End If
                    Next
                    Select Case position
                        Case 0
                            name = "Lower Glass"
                        Case 1
                            name = "Upper Glass"
                    End Select

                Case 13
                    position = 0
                    For Each lite As Glass In unit.glass
                        If TargetGlass.StartY > lite.StartY Then
                            position += 1
                        End If
                    Next
                    Select Case position
                        Case 0
                            name = "Lower Glass"
                        Case 1
                            name = "Center Glass"
                        Case 2
                            name = "Upper Glass"
                    End Select

                Case 15, 17, 23, 24, 31, 36, 41, 51, 60, 65, 71, 85, 90, 95, 100, 104, 106, 108, 132, 143
                    position = 0
                    For Each lite As Glass In unit.glass
                        If TargetGlass.StartX > lite.StartX Then
                            position += 1
                        End If
                    Next
                    Select Case position
                        Case 0
                            name = "Left Glass"
                        Case 1
                            name = "Right Glass"
                    End Select

                Case 19, 25, 32, 37, 42, 52, 61, 72, 86, 91, 96, 101, 133
                    position = 0
                    For Each lite As Glass In unit.glass
                        If TargetGlass.StartX > lite.StartX Then
                            position += 1
                        End If
                    Next
                    Select Case position
                        Case 0
                            name = "Left Glass"
                        Case 1
                            name = "Center Glass"
                        Case 2
                            name = "Right Glass"
                    End Select

                Case 21, 26, 33, 38, 43, 53, 62, 73, 87, 92, 97, 102, 134
                    position = 0
                    For Each lite As Glass In unit.glass
                        If TargetGlass.StartX > lite.StartX Then
                            position += 1
                        End If
                    Next
                    Select Case position
                        Case 0
                            name = "Left Glass"
                        Case 1
                            name = "Left Center Glass"
                        Case 2
                            name = "Right Center Glass"
                        Case 3
                            name = "Right Glass"
                    End Select
            End Select

            Return name
        End Function

        ''' <summary>
        ''' Matches the bare Name, not FullName, and returns the first match or 0.
        ''' </summary>
        Public Function GetPriceModValue(ByVal Name As String) As Single
            For Each pm As ScriptPriceMod In lPriceMods
                If pm.Name = Name Then
                    Return pm.Value
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Sums the named modifier over the sub-unit list of the given type; that type must be a
        ''' key of lSubUnits.
        ''' </summary>
        Public Function GetPriceModValue(ByVal Name As String, ByVal Type As SubUnitTypes) As Single
            Dim total As Single = 0
            Dim subUnitList As PriceModContainerList = lSubUnits(Type)
            Dim pmc As PriceModContainer
            For Each pmc In subUnitList
                total += pmc.GetPriceModValue(Name)
            Next
            Return total
        End Function

        ''' <summary>
        ''' Set, Multiply and Add change every modifier with the name. The quantity and item-number
        ''' setters below stop at the first match.
        ''' </summary>
        Public Sub SetPriceModValue(ByVal Name As String, ByVal Value As Single)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If pm.Name = Name Then
                    pm.Value = Value
                End If
            Next
        End Sub

        Public Sub MultiplyPriceModValue(ByVal Name As String, ByVal Multiplier As Single)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If pm.Name = Name Then
                    pm.Value = Multiplier * pm.Value
                End If
            Next
        End Sub

        Public Sub AddPriceModValue(ByVal Name As String, ByVal Adder As Single)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If pm.Name = Name Then
                    pm.Value = Adder + pm.Value
                End If
            Next
        End Sub

        ''' <summary>
        ''' Clamps each modifier in place, then each sub-unit container recursively. Example: a
        ''' value of 120 with max 100 becomes 100, and a value of -5 with min 0 becomes 0.
        ''' </summary>
        Public Sub ApplyMinMax()
            Dim pm As ScriptPriceMod
            Dim subUnitList As PriceModContainerList
            Dim pmc As PriceModContainer

            For Each pm In lPriceMods
                If pm.Value < pm.MinValue Then
                    pm.Value = pm.MinValue
                ElseIf pm.Value > pm.MaxValue Then
                    pm.Value = pm.MaxValue
                End If
            Next

            If lSubUnits IsNot Nothing Then
                For Each subUnitList In lSubUnits.Values
                    If subUnitList IsNot Nothing Then
                        For Each pmc In subUnitList
                            pmc.ApplyMinMax()
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Exact Name lookup; returns 0 when no modifier has the name.
        ''' </summary>
        Public Function GetPriceModQuantity(ByVal Name As String) As Single
            For Each pm As ScriptPriceMod In lPriceMods
                If pm.Name.Equals(Name) Then
                    Return pm.Quantity
                End If
            Next
            Return 0
        End Function

        Public Function GetPriceModQuantity(ByVal Name As String, ByVal Type As SubUnitTypes) As Single
            Dim total As Single = 0
            Dim subUnitList As PriceModContainerList = lSubUnits(Type)
            Dim pmc As PriceModContainer
            For Each pmc In subUnitList
                total += pmc.GetPriceModQuantity(Name)
            Next
            Return total
        End Function

        Public Sub SetPriceModQuantity(ByVal Name As String, ByVal Value As Single)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If pm.Name.Equals(Name) Then
                    pm.Quantity = Value
                    Exit Sub
                End If
            Next
        End Sub

        Public Function GetPriceModItemNumber(ByVal Name As String) As String
            For Each pm As ScriptPriceMod In lPriceMods
                If pm.Name.Equals(Name) Then
                    Return pm.ItemNumber
                End If
            Next
            Return String.Empty
        End Function

        Public Sub SetPriceModItemNumber(ByVal Name As String, ByVal Value As String)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If pm.Name.Equals(Name) Then
                    pm.ItemNumber = Value
                    Exit Sub
                End If
            Next
        End Sub

        Public Function GetFinalPriceMods() As ScriptPriceModList
            Return GetFinalPriceMods(False)
        End Function

        ''' <summary>
        ''' Returns this container's own modifiers first, then those of every sub-unit container.
        ''' Sorting by Order and FullName happens only when at least one sub-unit container exists.
        ''' A container without sub-units keeps its list order.
        ''' </summary>
        Public Function GetFinalPriceMods(ByVal discountAndPromotion As Boolean) As ScriptPriceModList
            Dim needsSort As Boolean
            Dim finalMods As ScriptPriceModList = GatherFinalPriceMods(discountAndPromotion)
            needsSort = False
            Dim subUnitList As PriceModContainerList
            Dim pmc As PriceModContainer

            If lSubUnits IsNot Nothing Then
                For Each subUnitList In lSubUnits.Values
                    If subUnitList IsNot Nothing Then
                        For Each pmc In subUnitList
                            finalMods.AddRange(pmc.GatherFinalPriceMods(discountAndPromotion))
                            needsSort = True
                        Next
                    End If
                Next
            End If

            If needsSort Then
                finalMods.Sort(New ScriptPriceModOrderFullNameComparer())
            End If
            Return finalMods
        End Function

        ''' <summary>
        ''' Keeps a modifier only if it is not temporary, is not a zero hidden when zero, is below
        ''' 999999 and belongs to the requested category group. The prefix and suffix are written
        ''' onto the modifier object itself, so the last container to gather it decides its
        ''' FullName.
        ''' </summary>
        Private Function GatherFinalPriceMods(ByVal discountAndPromotion As Boolean) As ScriptPriceModList
            Dim finalMods As New ScriptPriceModList(lPriceMods.Count)
            Dim pm As ScriptPriceMod
            For Each pm In lPriceMods
                If Not pm.Temporary And Not (pm.Value = 0 AndAlso Not pm.VisibleWhenZero) AndAlso pm.Value < 999999 Then
                    If (discountAndPromotion AndAlso (pm.Category = ScriptPriceModCategory.Discount OrElse pm.Category = ScriptPriceModCategory.Promotion)) _
                        OrElse (Not discountAndPromotion AndAlso pm.Category = ScriptPriceModCategory.CatalogListPrice) Then
                        If pm.Category = ScriptPriceModCategory.Promotion Then
                            _ruleTargetedPromotion = True
                        End If
                        pm.NamePrefix = ModNamePrefix
                        pm.NameSuffix = ModNameSuffix
                        finalMods.Add(pm)
                    End If
                End If
            Next
            Return finalMods
        End Function
    End Class

    ''' <summary>
    ''' The sums add each container's own matching modifier, as its GetPriceModValue returns it,
    ''' across the whole list.
    ''' </summary>
    Protected Class PriceModContainerList
        Inherits List(Of PriceModContainer)

        Public Sub New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal col As IEnumerable(Of PriceModContainer))
            MyBase.New(col)
        End Sub

        Public Function GetPriceModValue(ByVal Name As String) As Single
            Dim total As Single = 0
            Dim pmc As PriceModContainer
            For Each pmc In Me
                total += pmc.GetPriceModValue(Name)
            Next
            Return total
        End Function

        Public Function GetPriceModValue(ByVal Name As String, ByVal Type As SubUnitTypes) As Single
            Dim total As Single = 0
            Dim pmc As PriceModContainer
            For Each pmc In Me
                total += pmc.GetPriceModValue(Name, Type)
            Next
            Return total
        End Function
    End Class

#End Region

#Region " Custom Pricing Function Parameters "

    ''' <summary>
    ''' Resolves a container's owner for custom functions. With no unit, Windowset is taken from the
    ''' container, which covers windowset, mull and common containers. A top-level unit fills
    ''' Window. A sub-unit fills SubUnit and climbs to its top-level window for Window. Glass
    ''' containers carry their unit and resolve like that unit.
    ''' </summary>
    Protected Class CustomPricingFunctionParam
        Protected m_PMC As PriceModContainer
        Protected m_iPriceBookID As Integer
        Protected m_SubUnit As AWindow
        Protected m_Unit As AWindow
        Protected m_Windowset As AWindowset = Nothing

        Public Sub New(ByVal PMC As PriceModContainer, ByVal PriceBookID As Integer)
            m_PMC = PMC
            m_iPriceBookID = PriceBookID
            If m_PMC.ContainingUnit Is Nothing Then
                m_SubUnit = Nothing
                m_Unit = Nothing
                m_Windowset = m_PMC.ContainingWindowset
            ElseIf m_PMC.ContainingUnit.SubUnitType = SubUnitTypes.NotSpecified Then
                m_SubUnit = Nothing
                m_Unit = m_PMC.ContainingUnit
            Else
                m_SubUnit = m_PMC.ContainingUnit
                m_Unit = m_SubUnit.ParentWindow
                Do While m_Unit.ParentWindow IsNot Nothing
                    m_Unit = m_Unit.ParentWindow
                Loop
            End If
        End Sub

        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Unit
            End Get
        End Property

        Public ReadOnly Property SubUnit() As AWindow
            Get
                Return m_SubUnit
            End Get
        End Property

        Public ReadOnly Property Mull() As Mull
            Get
                Return m_PMC.ContainingMull
            End Get
        End Property

        Public ReadOnly Property PMC() As PriceModContainer
            Get
                Return m_PMC
            End Get
        End Property

        Public ReadOnly Property Windowset() As AWindowset
            Get
                Return m_Windowset
            End Get
        End Property

        Public ReadOnly Property PriceBookID() As Integer
            Get
                Return m_iPriceBookID
            End Get
        End Property
    End Class

    Protected Class CustomPricingConditionParam
        Inherits CustomPricingFunctionParam

        Public Sub New(ByVal PMC As PriceModContainer, ByVal PriceBookID As Integer)
            MyBase.New(PMC, PriceBookID)
        End Sub
    End Class

    Protected Class CustomPricingValueParam
        Inherits CustomPricingFunctionParam

        Public Sub New(ByVal PMC As PriceModContainer, ByVal PriceBookID As Integer)
            MyBase.New(PMC, PriceBookID)
        End Sub
    End Class

    ''' <summary>
    ''' Adds the name of the price modifier the custom action works on.
    ''' </summary>
    Protected Class CustomPricingActionParam
        Inherits CustomPricingFunctionParam

        Protected m_sPriceModName As String

        Public ReadOnly Property PriceModName() As String
            Get
                Return m_sPriceModName
            End Get
        End Property

        Public Sub New(ByVal sPriceModName As String, ByVal PMC As PriceModContainer, ByVal PriceBookID As Integer)
            MyBase.New(PMC, PriceBookID)
            m_sPriceModName = sPriceModName
        End Sub
    End Class

#End Region

End Class
