' Builds the price-modifier lists for this pricing class in one pass: one shared list on
' m_CommonPriceMods, a separate list for every container in m_lUnitPriceMods, and a two-entry list
' for each Slider sub-unit of those containers. Each list is a new ScriptPriceModList assigned
' over whatever the container held before, so calling the method again rebuilds everything from
' scratch. The common list is filled once, while the per-unit list is created inside the loop, so
' unit containers never share a list or an entry. Each unit container gets its sub-unit hierarchy,
' with Slider as the only type, before its Slider sub-units receive their lists.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Fills three tiers of containers in order: common first, then each unit, then each unit's
    ''' Slider sub-units. The common tier does not depend on m_lUnitPriceMods, so it is filled even
    ''' when that collection is empty; in that case no unit or sub-unit lists are built. In every
    ''' entry the third argument is a number that is unique across all three tiers, and within each
    ''' tier entries are added in ascending order of it.
    ''' </summary>
    Public Sub SetupPriceRules_PB8()
        ' Loop variable for the outer loop; it is declared here rather than in the For Each
        ' header, so it still holds the last unit container after the loop ends.
        Dim modContainer As PriceModContainer
        ' Holds the sub-unit types handed to SetupSubunitHierarchy for every unit. The capacity of
        ' 8 is only a starting size; the list ends up with one item, Slider. It is built once and
        ' passed to each container, so adding a type here changes the hierarchy for all units.
        Dim validSubUnitTypes As New List(Of SubUnitTypes)(8)

        ' The argument 47 equals the number of Add calls that follow for this list. If entries are
        ' added or removed, keeping the two in step avoids a mismatch between the declared size
        ' and the real count.
        m_CommonPriceMods.lPriceMods = New ScriptPriceModList(47)
        ' Every entry in this method passes False or True second, a unique number third, three
        ' numeric values, two empty strings and ScriptPriceModCategory.None. In this common list
        ' the second argument is False for all 47 entries, and most use Single.MinValue, 999998.0
        ' and -1.0 for the numeric arguments.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Slab, Glass Moulding and Sweep", False, 637, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Brickmould or Nail Fin Price", False, 639, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Frame Thickness", False, 642, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Interior Capping", False, 643, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("PVC Exterior Capping", False, 644, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Type Price", False, 645, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Unlike its neighbours, Sill Finish passes 0.0 rather than Single.MinValue as the fourth
        ' argument; Paint - Installation Moulding is the only other common entry that does so.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Finish", False, 654, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Nail Fin Price", False, 655, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Interior Frame Extension passes 999999.0 as the fifth argument, where the other common
        ' entries use 999998.0, apart from Paint - Door Stopper below.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Interior Frame Extension", False, 656, Single.MinValue, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Exterior Frame Extension", False, 657, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Frame Prep for Brick", False, 660, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Custom Height Astragal Or Post", False, 663, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Prep for Door Closer or Panic Bar", False, 667, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Astragal Charge", False, 669, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Exterior Capping", False, 673, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Brickmould", False, 674, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint Charge", False, 675, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Screen ", False, 676, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Match", False, 677, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Reproduction", False, 678, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Reproduction of Color Charge", False, 679, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("PVC Multipurpose Moulding", False, 682, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Extension", False, 683, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Mailbox", False, 684, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Multicolor Door Charge", False, 686, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Outswing Charge", False, 700, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Capping Clip", False, 711, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Post", False, 713, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Paint - Door Stopper passes 9999998.0 as the fifth argument, one more digit than the
        ' 999998.0 used by the rest of the common list.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Door Stopper", False, 714, Single.MinValue, 9999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Interior Capping", False, 715, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Aluminum Exterior Capping", False, 755, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Outswing Sill Extension", False, 760, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Kick Panel", False, 769, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Brickmould", False, 779, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Interior Capping", False, 780, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Exterior Capping", False, 781, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Screen", False, 782, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Post", False, 783, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Door Stopper", False, 784, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Kick Panel", False, 787, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Slab, Glass Moulding, Sweep", False, 788, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining Charges", False, 789, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Passes 0.0 as the fourth argument, the second common entry to do so after Sill Finish.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Installation Moulding", False, 811, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Mastergrain Frame", False, 822, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Staining - Brickmould", False, 827, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Staining - Frame", False, 828, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Last common entry, with the highest number in this list (930). Entries are kept in
        ' ascending order, so a new entry with a higher number would go after this line.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Aluminum Capping Clip", False, 930, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
        ' Slider is the only type added, so SetupSubunitHierarchy receives a one-item list, and
        ' only lSubUnits(SubUnitTypes.Slider) is read below. Adding another type here would also
        ' need a matching loop to give that type's sub-units their own lists.
        validSubUnitTypes.Add(SubUnitTypes.Slider)
        ' Runs once per unit container. The body assigns a fresh list each time, so every unit
        ' gets its own 98 ScriptPriceMod objects rather than references to a shared set.
        For Each modContainer In m_lUnitPriceMods
            ' The argument 98 equals the number of Add calls that follow. As an example, a unit
            ' with three Slider sub-units ends up holding 98 entries of its own plus 3 × 2 = 6 in
            ' its sub-units, while the 47 common entries stay on m_CommonPriceMods and are not
            ' copied into it.
            modContainer.lPriceMods = New ScriptPriceModList(98)
            ' Base Price has the lowest number in the unit list (635). Its name reappears below as
            ' the prefix of Base Price:Base price 15 pct off.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Base Price", False, 635, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Slab Finish Upcharge", False, 638, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Hinge Price", False, 640, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Hinge Quantity is the only plain-named entry in any list that passes True as the
            ' second argument. The other True entries in this list all have names of the form
            ' prefix:suffix.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Hinge Quantity", True, 641, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Multipoint Hardware Price", False, 646, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Finial Price", False, 647, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Keyed Alike Price", False, 648, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Security Plate Price", False, 649, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Strike Prep passes Single.MaxValue as the fifth argument instead of 999998.0.
            ' Commodity Discount, Custom Brickmould Size, Thermal Break Color and Staining Kit(s)
            ' do the same.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Strike Prep", False, 650, Single.MinValue, Single.MaxValue, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Door Knocker Price", False, 651, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Peep Site Price", False, 652, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Mail Slot Price", False, 653, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Screen", False, 658, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Cut Out No Glass", False, 659, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Frame Prep for Storm Door", False, 661, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Door Height", False, 662, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Height Screen", False, 664, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Noble Panel", False, 665, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("42in Slab Charge", False, 666, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Fire Rated", False, 668, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Slab Width", False, 670, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Aluminum Glass Moulding", False, 671, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite", False, 672, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Boring", False, 680, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Sidelite Standard Glass Upcharge", False, 681, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Glass Moulding", False, 685, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping", False, 687, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Extension", False, 688, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping", False, 689, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Interior Extension", False, 690, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Brickmould or Nail Fin", False, 691, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Nailfin Upcharge", False, 692, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Paint Charge", False, 693, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Capping", False, 694, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Capping", False, 695, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Extension", False, 696, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Extension", False, 697, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Pref. Selection Disc. is the only entry that passes -10000.0 as the fourth argument
            ' rather than Single.MinValue or 0.0. Its name also reappears later as the prefix of a
            ' True entry.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Pref. Selection Disc.", False, 698, -10000.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Lite Price", False, 699, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Passes 99998.0 as the fifth argument, one digit shorter than the 999998.0 used by
            ' most entries. Panel Size Upcharge is the only other entry that does so.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Latch with plate preparation charge", False, 701, Single.MinValue, 99998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Frame prepared to receive keepers charge", False, 702, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Interior Moulding", False, 703, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Passes Single.MaxValue as the fifth argument, like Strike Prep above.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Commodity Discount", False, 704, Single.MinValue, Single.MaxValue, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Strike Prep Discount", False, 706, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Edge Cap", False, 707, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' The second entry with 99998.0 as the fifth argument.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Panel Size Upcharge", False, 708, Single.MinValue, 99998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Deadbolt Boring", False, 709, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Non-Stock Slab Upcharge", False, 710, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Paint - Glass Moulding", False, 712, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Paint", False, 716, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Paint Capping Clip", False, 717, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping Paint", False, 718, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping Paint", False, 719, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Level 40 Security Package", False, 720, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Hinge Type Discount", False, 721, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Edge Cap Discount", False, 723, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Deadbolt Discount", False, 726, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Security Package Discount", False, 727, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Capping Clip Discount", False, 729, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Sill Finish Discount", False, 731, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Slab Finish Discount", False, 735, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Frame Thickness Discount", False, 737, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Lite Discount", False, 739, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Entries from here to 752 use names of the form existing-entry-name:suffix, where the
            ' prefix matches the name of an entry in this list (Lite Price, Base Price, Pref.
            ' Selection Disc.). They pass True as the second argument, as Hinge Quantity does.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Lite Price:Preferred QC pricing in ON", True, 740, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Base price 15 pct off is a second entry whose name starts with Base Price, so Base
            ' Price now appears both alone (635) and as a prefix (750) with different numbers and
            ' flags.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Base Price:Base price 15 pct off", True, 750, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Lite Price:Lite Price 15 pct off", True, 751, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Pref. Selection Disc.:Preferred QC pricing in ON", True, 752, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Base Jamb Depth", False, 753, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Contour Glass Moulding", False, 754, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Post Interior Capping starts a run of unit entries (with Dynastie Moulding,
            ' Decorative Shelf, Prestige Moulding, Custom Template, Part Price and others) that
            ' pass 0.0 rather than Single.MinValue as the fourth argument.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Post Interior Capping", False, 756, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Spring Or Stainless Hinge Price", False, 757, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Dynastie Moulding", False, 758, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Special Commodity Panel", False, 759, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Decorative Shelf", False, 761, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Custom Brickmould Size, Thermal Break Color and, below, Staining Kit(s) pass
            ' Single.MaxValue as the fifth argument.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Brickmould Size", False, 762, Single.MinValue, Single.MaxValue, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Thermal Break Color", False, 763, Single.MinValue, Single.MaxValue, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Fiberglass Charge", False, 764, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Anti-Warp Reinforcing", False, 765, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Stain Charges", False, 766, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Staining Kit(s)", False, 767, Single.MinValue, Single.MaxValue, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Polyflex Strip", False, 768, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Shipping and Handling passes 999999.0 as the fifth argument. Mastergrain slab
            ' upcharge, Contemporary Glass Moulding, Pull Bar, Slab Style Upcharge and
            ' Contemporary Aluminum Moulding do the same.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Shipping and Handling", False, 770, Single.MinValue, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' One of three entries, with Prestige Moulding and Slab Style Upcharge, that pass 1.0
            ' rather than -1.0 as the sixth argument. It also passes 9999998.0 as the fifth
            ' argument, like Paint - Door Stopper in the common list.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Paint - Dynastie Moulding", False, 772, Single.MinValue, 9999998.0!, 1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Dynastie Moulding", False, 785, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Glass Moulding", False, 786, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Passes 0.0 as the fourth argument and 1.0 as the sixth, a combination shared only
            ' with Slab Style Upcharge.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Prestige Moulding", False, 802, 0.0!, 999998.0!, 1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Paint - Prestige Moulding", False, 803, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Paint - Slab, Glass Moulding and Sweep (U)", False, 806, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Template", False, 810, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Part Price", False, 814, 0.0!, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Mastergrain slab upcharge", False, 817, 0.0!, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Contemporary Glass Moulding", False, 819, Single.MinValue, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Staining - Glass Moulding", False, 829, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Staining - Slab", False, 830, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Custom Hinge Preparation", False, 931, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            modContainer.lPriceMods.Add(New ScriptPriceMod("Pull Bar", False, 934, Single.MinValue, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Second entry combining 0.0 as the fourth argument with 1.0 as the sixth. It also
            ' uses 999999.0 as the fifth.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Slab Style Upcharge", False, 943, 0.0!, 999999.0!, 1.0!, "", ScriptPriceModCategory.None, ""))
            ' Last unit entry, with the highest number in this list (945). It is the 98th Add,
            ' matching the size passed when the list was created.
            modContainer.lPriceMods.Add(New ScriptPriceMod("Contemporary Aluminum Moulding", False, 945, 0.0!, 999999.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            ' Called after the container's own list is assigned and before the Slider loop, which
            ' reads modContainer.lSubUnits(SubUnitTypes.Slider) for the same container. The shared
            ' validSubUnitTypes list passed here holds only Slider.
            modContainer.SetupSubunitHierarchy(validSubUnitTypes)
            ' Walks the Slider sub-units of the current unit only. modContainer2 is scoped to this
            ' loop, so each unit's sub-units are handled once, inside that unit's iteration of the
            ' outer loop.
            For Each modContainer2 As PriceModContainer In modContainer.lSubUnits(SubUnitTypes.Slider)
                ' The argument 2 equals the two Add calls below. A new list is created for each
                ' sub-unit, so sub-units of the same unit do not share entries.
                modContainer2.lPriceMods = New ScriptPriceModList(2)
                ' Grille Price (636) falls between the unit numbers 635 and 638 but belongs only
                ' to Slider sub-units. It appears in no unit or common list.
                modContainer2.lPriceMods.Add(New ScriptPriceMod("Grille Price", False, 636, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
                ' Paint - Grilles (812) is likewise used only at the sub-unit level. The unit list
                ' goes from 810 to 814 without it, and the common list has 811.
                modContainer2.lPriceMods.Add(New ScriptPriceMod("Paint - Grilles", False, 812, Single.MinValue, 999998.0!, -1.0!, "", ScriptPriceModCategory.None, ""))
            Next
        Next
    End Sub

End Class
