' Fills this pricing object's price-modifier lists for the PB7 rule set: first a short shared list
' on m_CommonPriceMods, then one freshly built list for every PriceModContainer already held in
' m_lUnitPriceMods. Each entry pairs a display label with a PriceMods.PK_PriceMods identifier and
' a fixed run of constructor arguments, mostly Single.MinValue, 999998 and -1, with a handful of
' entries passing other numbers. The routine reads no input and computes nothing from the units,
' so every unit ends up with the same entries in the same order. The containers must already be in
' m_lUnitPriceMods before the call, and anything that expects these entries has to run after it.
' Calling it again discards the previous lists and rebuilds identical ones.
Imports System.Math
Imports WeltaRia.DataAccess

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Takes no arguments and returns nothing; all of its effect goes through the m_CommonPriceMods
    ''' and m_lUnitPriceMods fields. If either field is Nothing, or any element of m_lUnitPriceMods
    ''' is Nothing, a NullReferenceException is raised at the first use, and any lists assigned
    ''' before that point stay in place, so a failure can leave some units rebuilt and others still
    ''' holding their old lists.
    ''' </summary>
    Public Overloads Sub SetupPriceRules_PB7()

        ' notes
        ' Start scripting by opening the script and pasting the body of this template into your script

        ' enter the common price mods, assuming most products use these (which isn't that given installs are different,
        ' but we'll work out a way to handle that)

        'V86 WD1 Old Window price mods
        m_CommonPriceMods.lPriceMods = New NonCS_Pricing.ScriptPriceModList(3)

        ' The label mirrors the identifier, with spaces and the " - " separator turned into
        ' underscores: "Paint - Color Match" becomes Paint___Color_Match, one underscore each for
        ' the space, hyphen and space. Every entry in this method also passes False, -1 or 0, two
        ' empty strings and ScriptPriceModCategory.Misc, so only the label, the identifier and the
        ' two numeric arguments after it vary from entry to entry.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Match", False, PriceMods.PK_PriceMods.Paint___Color_Match, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
        ' Same argument set as the entry above; only the label and identifier differ.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Reproduction", False, PriceMods.PK_PriceMods.Paint___Color_Reproduction, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

        ' After this line the shared list holds exactly three entries, the same number passed to
        ' its constructor. It is built once per call, unlike the unit lists below, which are
        ' rebuilt for each container.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Multicolor Door Charge", False, PriceMods.PK_PriceMods.Multicolor_Door_Charge, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, "")) ' Puts this here but it may go to the Locks and Hinges Section 

        'determine the Unit Price Mods for each of the Configs (Unit code) in these line items which use the old style category 1 price rules
        Dim eachUnitPriceMod As PriceModContainer

        ' set certain price mods for each elevation/unit 
        ' this will vary significantly as work progresses, perhaps move to the GeneratedScript_Pricing.UnitScript_Common template
        For Each eachUnitPriceMod In m_lUnitPriceMods
            ' Assigning a New list replaces whatever the container held, so each unit gets its own
            ' list object instead of sharing one with the other units. The 93 passed here equals
            ' the number of Add calls that follow in this loop body, so it should be changed
            ' together with them when entries are added or removed.
            eachUnitPriceMod.lPriceMods = New NonCS_Pricing.ScriptPriceModList(93)
            ' Nothing in the loop body reads the container it is filling, so the entries and their
            ' order are the same for every unit; with an empty m_lUnitPriceMods the loop body
            ' never runs and only the shared list is built.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Base Price", False, PriceMods.PK_PriceMods.Base_Price, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Like the first entry, this one passes Single.MinValue, the most negative Single at
            ' about -3.4E+38 rather than the smallest positive value, so entries that pass 0 in
            ' this position are passing a very different number.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Footlock", False, PriceMods.PK_PriceMods.Footlock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Brickmould", False, PriceMods.PK_PriceMods.Brickmould, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Interior Capping", False, PriceMods.PK_PriceMods.Interior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Exterior Capping", False, PriceMods.PK_PriceMods.Exterior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Multipoint Hardware", False, PriceMods.PK_PriceMods.Multipoint_Hardware, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Keyed Alike Price", False, PriceMods.PK_PriceMods.Keyed_Alike_Price, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Sill Finish", False, PriceMods.PK_PriceMods.Sill_Finish, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Passes 999999 as the fifth argument, one more than the 999998 used by its
            ' neighbours; Shipping and Handling, the handle, mortise and frame-extension entries
            ' and Annodized Exterior further down also pass 999999.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Interior Frame Extension", False, PriceMods.PK_PriceMods.Interior_Frame_Extension, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite", False, PriceMods.PK_PriceMods.Modular_Sidelite, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Brickmould", False, PriceMods.PK_PriceMods.Paint___Brickmould, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Door", False, PriceMods.PK_PriceMods.Paint___Door, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            ' The trailing marker sits on this line, but Sill Extension is an ordinary entry with
            ' the usual arguments; the transom group itself begins with the next Add.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Sill Extension", False, PriceMods.PK_PriceMods.Sill_Extension, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, "")) ' "Transom Price Mods Start from Here

            ' Every transom entry maps its label to an identifier prefixed Transom_, for example
            ' "Transom Brickmould Upcharge" to Transom_Brickmould_Upcharge, and all seven use the
            ' default Single.MinValue, 999998 and -1.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping", False, PriceMods.PK_PriceMods.Transom_Exterior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Extension", False, PriceMods.PK_PriceMods.Transom_Exterior_Extension, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping", False, PriceMods.PK_PriceMods.Transom_Interior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Interior Extension", False, PriceMods.PK_PriceMods.Transom_Interior_Extension, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Brickmould Upcharge", False, PriceMods.PK_PriceMods.Transom_Brickmould_Upcharge, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Nailfin Upcharge", False, PriceMods.PK_PriceMods.Transom_Nailfin_Upcharge, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Transom Paint Charge", False, PriceMods.PK_PriceMods.Transom_Paint_Charge, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, "")) ' "Transom Price Mods end Here

            ' This first modular sidelite capping entry carries the group's opening marker; the
            ' group's closing marker is on Modular Sidelite Exterior Extension, and Modular
            ' Sidelite Paint is added later, outside the marked range.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Capping", False, PriceMods.PK_PriceMods.Modular_Sidelite_Exterior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, "")) ' "Modular Mull Price Mods Start from Here

            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Capping", False, PriceMods.PK_PriceMods.Modular_Sidelite_Interior_Capping, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Extension", False, PriceMods.PK_PriceMods.Modular_Sidelite_Interior_Extension, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Extension", False, PriceMods.PK_PriceMods.Modular_Sidelite_Exterior_Extension, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, "")) ' "Modular Mull Price Mods end Here
            ' The label spells "Grill" here, and the identifier follows it as Custom_Grill_Price,
            ' while the entry five lines further on uses "Grille Price" and Grille_Price; each
            ' label and identifier pair is taken exactly as written.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Custom Grill Price", False, PriceMods.PK_PriceMods.Custom_Grill_Price, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Garden Panel", False, PriceMods.PK_PriceMods.Garden_Panel, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Keylock", False, PriceMods.PK_PriceMods.Keylock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Security Bar", False, PriceMods.PK_PriceMods.Security_Bar, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Color Options", False, PriceMods.PK_PriceMods.Color_Options, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Grille Price", False, PriceMods.PK_PriceMods.Grille_Price, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Nail Fin", False, PriceMods.PK_PriceMods.Nail_Fin, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Modular Sidelite Paint keeps the default arguments even though the other paint
            ' entries added later pass Single.MaxValue as the fifth argument.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Paint", False, PriceMods.PK_PriceMods.Modular_Sidelite_Paint, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            'v 6.2 WD3
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Low E Argon Glass", False, PriceMods.PK_PriceMods.Low_E_Argon_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' The glass entries in this run all use Single.MinValue, 999998 and -1, the same
            ' arguments as the default entries above.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Bronze Glass", False, PriceMods.PK_PriceMods.Bronze_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Grey Glass", False, PriceMods.PK_PriceMods.Grey_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Triple Thermo", False, PriceMods.PK_PriceMods.Triple_Thermo, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Laminated Glass", False, PriceMods.PK_PriceMods.Laminated_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Internal Blinds", False, PriceMods.PK_PriceMods.Internal_Blinds, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Interior PVC J Trim", False, PriceMods.PK_PriceMods.Interior_PVC_J_Trim, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Paint - Grill is the first unit entry to pass Single.MaxValue as the fifth argument
            ' instead of 999998; the later paint, woodgrain staining, screen, mesh, Mortise 2 Pt
            ' and Annodized Interior entries do the same.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Grill", False, PriceMods.PK_PriceMods.Paint___Grill, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Custom Glass Price passes 9999998, which has one more digit than the 999998 on the
            ' entries around it, so its fifth argument is ten times larger.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Custom Glass Price", False, PriceMods.PK_PriceMods.Custom_Glass_Price, Single.MinValue, 9999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' The hyphen in "V-Groove" is dropped rather than turned into an underscore, giving
            ' VGroove_Glass, so identifiers cannot be built from labels by a single mechanical
            ' rule.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("V-Groove Glass", False, PriceMods.PK_PriceMods.VGroove_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("D No Keylock", False, PriceMods.PK_PriceMods.D_No_Keylock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Mortise No Keylock", False, PriceMods.PK_PriceMods.Mortise_No_Keylock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Mortise 2 Pt", False, PriceMods.PK_PriceMods.Mortise_2_Pt, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Screen", False, PriceMods.PK_PriceMods.Screen, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Aluminum Mesh", False, PriceMods.PK_PriceMods.Aluminum_Mesh, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Reinforcement", False, PriceMods.PK_PriceMods.Reinforcement, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("D With Keylock", False, PriceMods.PK_PriceMods.D_With_Keylock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Mortise With Keylock is the first unit entry to pass 0 instead of Single.MinValue as
            ' the fourth argument; Sandblast Glass, Lite Price, Part Price, Custom Template,
            ' Handle installation, Lift and Slide Handle and several mortise entries later in the
            ' list follow the same pattern.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Mortise With Keylock", False, PriceMods.PK_PriceMods.Mortise_With_Keylock, 0, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Embossed Garden Panel", False, PriceMods.PK_PriceMods.Embossed_Garden_Panel, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            'missed the following from Interface into WD4  version 6.3
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - 1 Side", False, PriceMods.PK_PriceMods.Paint___1_Side, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' The four paint entries here all pass Single.MinValue and Single.MaxValue, the widest
            ' pair of Single values, in the two numeric positions.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Exterior", False, PriceMods.PK_PriceMods.Paint___Exterior, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - 2 Sides", False, PriceMods.PK_PriceMods.Paint___2_Sides, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - 2 Different Colors", False, PriceMods.PK_PriceMods.Paint___2_Different_Colors, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Sandblast Glass combines 0 with 999999, a pairing that Handle installation and
            ' several mortise entries below also use.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Sandblast Glass", False, PriceMods.PK_PriceMods.Sandblast_Glass, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Glue Chip Glass", False, PriceMods.PK_PriceMods.Glue_Chip_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Pinhead Glass", False, PriceMods.PK_PriceMods.Pinhead_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Minimum quantity not met", False, PriceMods.PK_PriceMods.Minimum_quantity_not_met, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Interior Extension", False, PriceMods.PK_PriceMods.Paint___Interior_Extension, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Meeting Sash", False, PriceMods.PK_PriceMods.Paint___Meeting_Sash, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Lite Price passes 0 and 9999999, seven nines; Part Price below uses the same pair,
            ' and no other entry uses this fifth argument.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Lite Price", False, PriceMods.PK_PriceMods.Lite_Price, 0, 9999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Glass Thickness", False, PriceMods.PK_PriceMods.Glass_Thickness, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Half Door", False, PriceMods.PK_PriceMods.Half_Door, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Sash Lock", False, PriceMods.PK_PriceMods.Sash_Lock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' All six woodgrain staining entries pass Single.MinValue and Single.MaxValue,
            ' matching the paint entries for the same parts rather than the default 999998.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 1 Side", False, PriceMods.PK_PriceMods.Woodgrain_Staining___1_Side, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 2 Sides", False, PriceMods.PK_PriceMods.Woodgrain_Staining___2_Sides, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 2 Different Colors", False, PriceMods.PK_PriceMods.Woodgrain_Staining___2_Different_Colors, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Brickmould", False, PriceMods.PK_PriceMods.Woodgrain_Staining___Brickmould, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Interior Extension", False, PriceMods.PK_PriceMods.Woodgrain_Staining___Interior_Extension, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Meeting Sash", False, PriceMods.PK_PriceMods.Woodgrain_Staining___Meeting_Sash, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Same 0 and 9999999 pair as Lite Price, while Custom Template on the next line pairs
            ' 0 with the usual 999998.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Part Price", False, PriceMods.PK_PriceMods.Part_Price, 0, 9999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Custom Template", False, PriceMods.PK_PriceMods.Custom_Template, 0, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Shipping and Handling", False, PriceMods.PK_PriceMods.Shipping_and_Handling, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Handle installation", False, PriceMods.PK_PriceMods.Handle_installation, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Lift and Slide Handle", False, PriceMods.PK_PriceMods.Lift_and_Slide_Handle, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Paint - Handle", False, PriceMods.PK_PriceMods.Paint___Handle, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' The mortise variants differ in their fourth argument: this Contemporary No Keylock
            ' entry uses Single.MinValue and its With Keylock partner uses 0, both Metallic
            ' entries use 0, and both Contemporary Metallic entries use Single.MinValue.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Contemporary Mortise No Keylock", False, PriceMods.PK_PriceMods.Contemporary_Mortise_No_Keylock, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Contemporary Mortise With Keylock", False, PriceMods.PK_PriceMods.Contemporary_Mortise_With_Keylock, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Metallic Mortise No keylock", False, PriceMods.PK_PriceMods.Metallic_Mortise_No_keylock, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Metallic Mortise With keylock", False, PriceMods.PK_PriceMods.Metallic_Mortise_With_keylock, 0, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' NK and WK are used as they stand in both the labels and the identifiers; this pair
            ' keeps Single.MinValue with 999999.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Contemporary Metallic Mortise NK", False, PriceMods.PK_PriceMods.Contemporary_Metallic_Mortise_NK, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Contemporary Metallic Mortise WK", False, PriceMods.PK_PriceMods.Contemporary_Metallic_Mortise_WK, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Exterior Frame Extension", False, PriceMods.PK_PriceMods.Exterior_Frame_Extension, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("IGLOO Glass", False, PriceMods.PK_PriceMods.IGLOO_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))

            ' The exterior entry passes 999999 while the interior one on the next line passes
            ' Single.MaxValue, so the two entries with this prefix do not share a fifth argument.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Annodized Exterior", False, PriceMods.PK_PriceMods.Annodized_Exterior, Single.MinValue, 999999, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Annodized Interior", False, PriceMods.PK_PriceMods.Annodized_Interior, Single.MinValue, Single.MaxValue, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Here the " - " separator becomes a single underscore and the hyphen in "LowE-Plus"
            ' is dropped, giving LowEPlus_Glass_Stock, unlike the triple underscore in the paint
            ' identifiers; "Non-Stock" on the next line becomes Non_Stock.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("LowE-Plus Glass - Stock", False, PriceMods.PK_PriceMods.LowEPlus_Glass_Stock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("LowE-Plus Glass - Non-Stock", False, PriceMods.PK_PriceMods.LowEPlus_Glass_Non_Stock, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Cut Handle", False, PriceMods.PK_PriceMods.Cut_Handle, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' Black Promo is the only entry in this method that passes 0 instead of -1 as its
            ' sixth argument; its other arguments are Single.MinValue and 999999.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Black Promo", False, PriceMods.PK_PriceMods.Black_Promo, Single.MinValue, 999999, 0, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("Prime LowE Glass", False, PriceMods.PK_PriceMods.Prime_LowE_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
            ' This is the ninety-third Add in the loop body, which brings the count level with the
            ' 93 passed to the list constructor. LowE-Plus Glass has its own identifier, separate
            ' from the stock and non-stock LowE-Plus entries above.
            eachUnitPriceMod.lPriceMods.Add(New ScriptPriceMod("LowE-Plus Glass", False, PriceMods.PK_PriceMods.LowEPlus_Glass, Single.MinValue, 999998, -1, "", NonCS_Pricing.ScriptPriceModCategory.Misc, ""))
        Next



    End Sub


End Class
