' Builds the tables of price modifiers that this pricing class works from: one list shared by
' common parts, one list for each unit container, and a one-entry list for each grill subunit
' under every unit. Each entry is a ScriptPriceMod made from a display name, a Boolean flag, an
' integer code and further numeric, string and category arguments. Within every list, entries are
' appended in ascending order of that integer code. Control runs in a single pass: first the
' common list, then, for each unit in m_lUnitPriceMods, its own list, its subunit hierarchy and
' its grill subunits' lists. The grill step relies on SetupSubunitHierarchy having run for that
' unit before lSubUnits(SubUnitTypes.Grill) is read.
Imports System
Imports System.Collections.Generic

Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

#Region "Generated Rules"
  ''' <summary>
  ''' Takes no arguments and returns nothing. Its whole effect is to replace lPriceMods on
  ''' m_CommonPriceMods, on every container in m_lUnitPriceMods, and on each grill subunit those
  ''' containers expose. Each lPriceMods is reassigned to a new list before any Add, so calling the
  ''' method again builds fresh lists and ScriptPriceMod objects instead of appending to the earlier
  ''' ones.
  ''' </summary>
  Public Sub SetupPriceRules_PB1()

    ' Add Price Mods to Common Parts
    m_CommonPriceMods.lPriceMods = New ScriptPriceModList(46)
    ' The 46 passed to ScriptPriceModList above equals the number of Add calls in this block, so
    ' adding or removing a common entry means changing that number too. Every common entry passes
    ' False as the second argument, -1.0 as the sixth, and two empty strings around
    ' ScriptPriceModCategory.None. The integer codes climb from 17 to 825, and none of them
    ' reappears in the unit or grill lists further down.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Slab, Glass Moulding and Sweep", False, 17, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Brickmould or Nail Fin Price", False, 19, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Frame Thickness", False, 23, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Interior Capping", False, 25, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("PVC Exterior Capping", False, 26, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Type Price", False, 27, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' This is the only common entry whose fourth argument is 0.0 rather than Single.MinValue. Its
    ' other arguments follow the common pattern.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Finish", False, 39, 0.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Nail Fin Price", False, 40, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' Differs from its neighbours only in the fifth argument, which is 999999.0 where the rest of
    ' the common list mostly uses 999998.0.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Interior Frame Extension", False, 41, Single.MinValue, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Exterior Frame Extension", False, 42, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Frame Prep for Brick", False, 45, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Custom Height Astragal Or Post", False, 48, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Prep for Door Closer or Panic Bar", False, 53, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Astragal Charge", False, 55, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Exterior Capping", False, 60, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Brickmould", False, 62, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint Charge", False, 63, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Screen ", False, 64, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Match", False, 65, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Reproduction", False, 66, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Reproduction of Color Charge", False, 67, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("PVC Multipurpose Moulding", False, 70, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Sill Extension", False, 71, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Mailbox", False, 72, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Multicolor Door Charge", False, 74, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Outswing Charge", False, 91, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Capping Clip", False, 118, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Post", False, 120, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' Passes 9999998.0 as its fifth argument, the only value of that size anywhere in the method.
    ' Every other argument matches the common pattern.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Door Stopper", False, 121, Single.MinValue, 9999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Interior Capping", False, 122, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' The codes jump here from 122 to 238. The codes in between, such as 235 to 237 and 239 to
    ' 272, belong to unit entries, so common and unit codes interleave without any overlap.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Level 40 Security Package", False, 238, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Aluminum Exterior Capping", False, 273, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Outswing Sill Extension", False, 401, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Kick Panel", False, 561, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Brickmould", False, 790, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Post", False, 791, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Screen", False, 792, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Kick Panel", False, 793, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Exterior Capping", False, 794, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Interior Capping", False, 795, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Door Stopper", False, 796, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Slab, Glass Moulding, Sweep", False, 799, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' Codes 790 to 796 and 799 to 800 stay in the common list, while 797 and 798 in the same run
    ' belong to unit entries. A contiguous run of codes can therefore be split across the two
    ' lists.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining Charges", False, 800, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Mastergrain Frame", False, 821, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Staining - Frame", False, 824, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
    ' The last and highest common code is 825. The unit list's 823 and 826 fall on either side of
    ' it.
    m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Staining - Brickmould", False, 825, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))

    ' Setup Subunit Hierarchies for all Components
    Dim blah As New List(Of SubUnitTypes)(8)
    ' blah is built once, before the unit loop, and passed unchanged to SetupSubunitHierarchy for
    ' every unit, so all units receive the same list instance. That instance holds only
    ' SubUnitTypes.Grill. The 8 given to the List constructor is just an initial capacity; Count
    ' is 1.
    blah.Add(SubUnitTypes.Grill)
    ' If m_lUnitPriceMods is empty, this body never runs and only the common list is rebuilt. For
    ' each unit the order is fixed: its own lPriceMods, then its hierarchy, then its grill
    ' subunits' lists.
    For Each pcUnit As PriceModContainer In m_lUnitPriceMods
      ' The 115 here equals the 115 Add calls that follow. The list and every ScriptPriceMod are
      ' created inside the loop, so each unit gets its own instances and none are shared with
      ' other units or with the common list.
      pcUnit.lPriceMods = New ScriptPriceModList(115)
      ' Base Price carries the lowest unit code, 12. Entries then run in ascending code order up
      ' to 944, whatever their names.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Base Price", False, 12, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Slab Finish Upcharge", False, 18, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Hinge Price", False, 20, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Hinge Quantity is the only entry that passes True as the second argument without a colon
      ' in its name. Every other True entry is named "Group:Variant"; for example, "Strike Prep
      ' Discount:Strike Prep Free" at 111 pairs with the False entry "Strike Prep Discount" at
      ' 112.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Hinge Quantity", True, 21, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Multipoint Hardware Price", False, 29, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Finial Price", False, 30, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Keyed Alike Price", False, 31, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Security Plate Price", False, 32, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' One of five unit entries whose fifth argument is Single.MaxValue instead of a fixed
      ' number. The others are Commodity Discount, Custom Brickmould Size, Thermal Break Color and
      ' Staining Kit(s).
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Strike Prep", False, 33, Single.MinValue, Single.MaxValue, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Door Knocker Price", False, 34, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Peep Site Price", False, 35, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Mail Slot Price", False, 36, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Screen", False, 43, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Cut Out No Glass", False, 44, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Frame Prep for Storm Door", False, 46, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Door Height", False, 47, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Height Screen", False, 49, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Noble Panel", False, 51, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("42in Slab Charge", False, 52, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Fire Rated", False, 54, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Slab Width", False, 56, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Aluminum Glass Moulding", False, 58, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite", False, 59, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Boring", False, 68, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Sidelite Standard Glass Upcharge", False, 69, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Glass Moulding", False, 73, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping", False, 75, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Extension", False, 76, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping", False, 77, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Interior Extension", False, 78, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Brickmould or Nail Fin", False, 79, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Nailfin Upcharge", False, 80, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Paint Charge", False, 81, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Capping", False, 82, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Capping", False, 83, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Extension", False, 84, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Extension", False, 85, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' The only entry in the method with -10000.0 as its fourth argument. Its colon variant at
      ' code 270 uses Single.MinValue like almost everything else.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Pref. Selection Disc.", False, 89, -10000.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Lite Price", False, 90, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Passes 99998.0 as its fifth argument. The only other entry with that value is Panel Size
      ' Upcharge at code 114.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Latch with plate preparation charge", False, 92, Single.MinValue, 99998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Frame prepared to receive keepers charge", False, 93, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Interior Moulding", False, 95, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Commodity Discount", False, 108, Single.MinValue, Single.MaxValue, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Because entries follow code order and not name grouping, this variant (111) comes before
      ' its base entry (112). The same happens with the deadbolt pair at 243 and 244, while the
      ' hinge, edge cap and other pairs list the base entry first.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Strike Prep Discount:Strike Prep Free", True, 111, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Strike Prep Discount", False, 112, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Edge Cap and 18in. lock block", False, 113, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Panel Size Upcharge", False, 114, Single.MinValue, 99998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Deadbolt Boring", False, 115, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Non-Stock Slab Upcharge", False, 117, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Paint - Glass Moulding", False, 119, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Paint", False, 123, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Paint Capping Clip", False, 235, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping Paint", False, 236, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping Paint", False, 237, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Hinge Type Discount", False, 239, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' From 239 to 256 the codes alternate, in most cases, between a False group entry and a True
      ' "Group:Variant" entry carrying the same prefix. The deadbolt pair reverses this order.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Hinge Type Discount:Ball Bearing Free", True, 240, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Edge Cap Discount", False, 241, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Edge Cap Discount:Edge Cap Free", True, 242, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Deadbolt Discount:Deadbolt included", True, 243, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Deadbolt Discount", False, 244, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Security Package Discount", False, 245, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Security Package Discount:Security Package 29", True, 246, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Capping Clip Discount", False, 247, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Capping Clip Discount:STP1 Included", True, 248, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Sill Finish Discount", False, 249, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Sill Finish Discount:Free Clear Annodizing", True, 250, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Door Viewer Discount", False, 251, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Door Viewer Discount:Free Door Viewer", True, 252, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Slab Finish Discount", False, 253, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Slab Finish Discount:Free Polytex", True, 254, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Frame Thickness Discount", False, 255, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Frame Thickness Discount:Free Thickness Upcharge", True, 256, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Lite Discount", False, 257, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' The prefix before the colon can name an entry far away in the list. This variant at 258
      ' belongs with "Lite Price" at code 90, not with the neighbouring "Lite Discount" at 257.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Lite Price:Preferred QC pricing in ON", True, 258, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Codes 259 to 267 repeat earlier variants with "Preferred Only" or "Pref Only" wording
      ' under the same group prefixes. For example, 243 "Deadbolt Discount:Deadbolt included" is
      ' matched here by 259 "Deadbolt Discount:Deadbolt Included Preferred Only".
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Deadbolt Discount:Deadbolt Included Preferred Only", True, 259, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Capping Clip Discount:STP1 Included Preferred Only", True, 260, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Edge Cap Discount:Edge Cap Free Preferred Only", True, 261, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Frame Thickness Discount:Free Thickness Pref Only", True, 262, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Hinge Type Discount:Ball Bearing Free Pref Only", True, 263, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Security Package Discount:Sec Pack 29 Pref Only", True, 264, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Sill Finish Discount:Free Clear Anno Pref Only", True, 265, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Strike Prep Discount:Strike Prep Free Pref Only", True, 266, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Slab Finish Discount:Free Polytex Preferred Only", True, 267, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Codes 268 to 270 attach True variants to entries declared much earlier: Base Price at 12,
      ' Lite Price at 90 and Pref. Selection Disc. at 89.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Base Price:Base price 15 pct off", True, 268, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Lite Price:Lite Price 15 pct off", True, 269, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Pref. Selection Disc.:Preferred QC pricing in ON", True, 270, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' From code 271 to the end of the unit list, every entry passes False as the second
      ' argument.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Base Jamb Depth", False, 271, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Contour Glass Moulding", False, 272, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' One of seven unit entries whose fourth argument is 0.0 instead of Single.MinValue. The
      ' others are Dynastie Moulding, Decorative Shelf, Prestige Moulding, Part Price, Mastergrain
      ' slab upcharge and Slab Style Upcharge.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Post Interior Capping", False, 274, 0.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Spring Or Stainless Hinge Price", False, 275, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Dynastie Moulding", False, 399, 0.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Special Commodity Panel", False, 400, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Decorative Shelf", False, 402, 0.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Brickmould Size", False, 530, Single.MinValue, Single.MaxValue, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Thermal Break Color", False, 550, Single.MinValue, Single.MaxValue, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Fiberglass Charge", False, 551, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Anti-Warp Reinforcing", False, 552, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Stain Charges", False, 553, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Staining Kit(s)", False, 559, Single.MinValue, Single.MaxValue, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Polyflex Strip", False, 560, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' One of six unit entries whose fifth argument is 999999.0 instead of 999998.0. The others
      ' are Prestige Moulding, Mastergrain slab upcharge, Contemporary Glass Moulding, Pull Bar
      ' and Slab Style Upcharge.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Shipping and Handling", False, 632, Single.MinValue, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Dynastie Moulding", False, 797, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Glass Moulding", False, 798, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Prestige Moulding is the only entry in the method with 1.0 as its sixth argument; every
      ' other entry passes -1.0. It also uses 0.0 and 999999.0 for the fourth and fifth arguments.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Prestige Moulding", False, 801, 0.0, 999999.0, 1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Paint - Prestige Moulding", False, 804, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Paint - Slab, Glass Moulding and Sweep (U)", False, 805, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Template", False, 808, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Part Price", False, 813, 0.0, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Mastergrain slab upcharge", False, 816, 0.0, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Contemporary Glass Moulding", False, 818, Single.MinValue, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Staining - Slab", False, 823, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Staining - Glass Moulding", False, 826, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Custom Hinge Preparation", False, 932, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Pull Bar", False, 933, Single.MinValue, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' This 115th entry has the highest code in the method, 944. A new unit entry should be
      ' placed by its code to keep the list in ascending order.
      pcUnit.lPriceMods.Add(New ScriptPriceMod("Slab Style Upcharge", False, 944, 0.0, 999999.0, -1.0, "", ScriptPriceModCategory.None, ""))
      ' Runs only after the unit's lPriceMods is filled and immediately before the grill loop,
      ' because that loop reads lSubUnits(SubUnitTypes.Grill). Moving this call below the loop
      ' would leave the loop reading subunits that have not been set up for this unit.
      pcUnit.SetupSubunitHierarchy(blah)

      ' Walks the containers stored under the Grill key for this unit, and the body runs once for
      ' each. Grill is the only subunit type given to the hierarchy, so no other subunit type
      ' receives a list here.
      For Each pcSubUnit As PriceModContainer In pcUnit.lSubUnits(SubUnitTypes.Grill)
        ' Every grill subunit gets a new one-entry list of its own. The 1 matches the single Add
        ' below.
        pcSubUnit.lPriceMods = New ScriptPriceModList(1)
        ' Grille Price uses code 14, which appears in neither the common nor the unit list. Its
        ' remaining arguments match the usual pattern: False, Single.MinValue, 999998.0 and -1.0.
        pcSubUnit.lPriceMods.Add(New ScriptPriceMod("Grille Price", False, 14, Single.MinValue, 999998.0, -1.0, "", ScriptPriceModCategory.None, ""))
      Next
    Next
  End Sub

#End Region ' Generated Rules


End Class
