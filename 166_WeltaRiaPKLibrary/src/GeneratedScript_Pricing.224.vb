' Builds the price-modifier lists used by this pricing class: one shared list of three entries on
' m_CommonPriceMods, and a separate list of 91 entries for each container in m_lUnitPriceMods.
' Each entry is a ScriptPriceMod. Across all 94 entries only the name, the numeric code and the
' fourth and fifth arguments differ; the other arguments are always False, -1, "",
' ScriptPriceModCategory.None and "". The shared list and the per-unit lists draw their codes from
' one block and never reuse a code between them. Both kinds of list are replaced outright on each
' call, so nothing is appended to earlier contents.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Assigns new list objects rather than clearing existing ones, so calling it twice leaves each
    ''' list with one copy of every entry. Containers added to m_lUnitPriceMods after the call are
    ''' not touched and keep whatever lPriceMods they already had.
    ''' </summary>
    Public Sub SetupPriceRules_PB9()
        ' The shared list is built once, outside the loop, so every unit container is paired with
        ' the same three common entries. The constructor argument 3 equals the number of Add calls
        ' that follow.
        m_CommonPriceMods.lPriceMods = New ScriptPriceModList(3)
        ' The constructor arguments repeat the same pattern on every line: the name, then False,
        ' then the code, then two Single values, then -1, "", ScriptPriceModCategory.None and "".
        ' Here the two Single values are Single.MinValue and 999998.0F, the most common pairing in
        ' this method.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Match", False, 843, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Paint - Color Reproduction", False, 844, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
        ' Codes 843, 844 and 846 are the only values between 831 and 847 that are missing from the
        ' per-unit list below. Each code therefore belongs to exactly one list, and a code moved
        ' between lists must be removed from the other.
        m_CommonPriceMods.lPriceMods.Add(New ScriptPriceMod("Multicolor Door Charge", False, 846, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
        ' If m_lUnitPriceMods holds no containers, only the shared list is rebuilt. Assigning
        ' lPriceMods on each element does not change the collection itself, so the enumeration
        ' stays valid. If m_lUnitPriceMods is Nothing, For Each throws a NullReferenceException
        ' before any container is touched, but m_CommonPriceMods has already been replaced by
        ' then.
        For Each unitPrice As PriceModContainer In m_lUnitPriceMods
            ' A new list and new ScriptPriceMod objects are created for every container, so the
            ' containers share no list or entry instance. Changing an entry for one unit leaves
            ' the others unchanged. The argument 91 equals the number of Add calls in the loop
            ' body, which must be kept in step if an entry is added or removed.
            unitPrice.lPriceMods = New ScriptPriceModList(91)
            ' Entries are added in strictly ascending code order, from 831 here to 949 at the end,
            ' so a list position and a code can be matched by reading down the lines.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Base Price", False, 831, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Footlock", False, 832, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Brickmould", False, 833, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Interior Capping", False, 834, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Exterior Capping", False, 835, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Multipoint Hardware", False, 836, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Keyed Alike Price", False, 837, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Sill Finish", False, 838, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 839 pairs Single.MinValue with 999999.0F instead of 999998.0F. The fifth
            ' argument takes five values in this method: 999998.0F, 999999.0F, 9999998.0F,
            ' 9999999.0F and Single.MaxValue.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Interior Frame Extension", False, 839, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite", False, 840, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Brickmould", False, 841, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Door", False, 842, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' The codes jump from 842 to 845 here because 843 and 844 sit in the shared list.
            ' Likewise 846 is skipped between this line and the next.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Sill Extension", False, 845, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Capping", False, 847, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Exterior Extension", False, 848, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Interior Capping", False, 849, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Interior Extension", False, 850, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Brickmould Upcharge", False, 851, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Nailfin Upcharge", False, 852, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Transom Paint Charge", False, 853, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Capping", False, 854, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Capping", False, 855, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Interior Extension", False, 856, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Exterior Extension", False, 857, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Custom Grill Price", False, 858, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Garden Panel", False, 859, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Keylock", False, 860, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Security Bar", False, 861, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Color Options", False, 862, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Grille Price", False, 863, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Nail Fin", False, 864, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Modular Sidelite Paint", False, 865, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Low E Argon Glass", False, 866, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Bronze Glass", False, 867, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Grey Glass", False, 868, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Triple Thermo", False, 869, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Laminated Glass", False, 870, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Internal Blinds", False, 871, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Interior PVC J Trim", False, 872, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' This is the first per-unit entry whose fifth argument is Single.MaxValue. The same
            ' pairing appears on the screen, mesh and Mortise 2 Pt entries, and on every paint and
            ' woodgrain-staining entry from 885 onward, though not on the earlier paint entries.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Grill", False, 873, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 874 is the only entry in the method that passes 9999998.0F as its fifth
            ' argument.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Custom Glass Price", False, 874, Single.MinValue, 9999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("V-Groove Glass", False, 875, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("D No Keylock", False, 876, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Mortise No Keylock", False, 877, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Mortise 2 Pt, Screen and Aluminum Mesh (878 to 880) also use Single.MaxValue as the
            ' fifth argument, while the keylock variants around them keep 999998.0F.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Mortise 2 Pt", False, 878, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Screen", False, 879, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Aluminum Mesh", False, 880, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Reinforcement", False, 881, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("D With Keylock", False, 882, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' This is the first of six per-unit entries whose fourth argument is 0.0F instead of
            ' Single.MinValue. The six codes are 883, 889, 895, 905, 906 and 908, each paired with
            ' a different fifth value as written on its line.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Mortise With Keylock", False, 883, 0.0F, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Embossed Garden Panel", False, 884, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - 1 Side", False, 885, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Exterior", False, 886, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - 2 Sides", False, 887, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - 2 Different Colors", False, 888, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 889 pairs 0.0F with 999999.0F. Among the six 0.0F entries, 908 uses the same
            ' pair.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Sandblast Glass", False, 889, 0.0F, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Glue Chip Glass", False, 890, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Pinhead Glass", False, 891, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Minimum quantity not met", False, 892, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Interior Extension", False, 893, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Meeting Sash", False, 894, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 895 pairs 0.0F with 9999999.0F, the largest finite fifth value in the method.
            ' Only 905 uses the same pair.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Lite Price", False, 895, 0.0F, 9999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Glass Thickness", False, 896, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Half Door", False, 897, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Sash Lock", False, 898, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Codes 899 to 904 form a run of woodgrain-staining entries that all use
            ' Single.MinValue with Single.MaxValue. This matches the paint entries 885 to 888, 893
            ' and 894.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 1 Side", False, 899, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 2 Sides", False, 900, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - 2 Different Colors", False, 901, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Brickmould", False, 902, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Interior Extension", False, 903, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Woodgrain Staining - Meeting Sash", False, 904, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 905 repeats the 0.0F and 9999999.0F pairing used by 895.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Part Price", False, 905, 0.0F, 9999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 906 pairs 0.0F with the common 999998.0F, so it differs from most entries only
            ' in its fourth argument.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Custom Template", False, 906, 0.0F, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Shipping and Handling", False, 907, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 908 pairs 0.0F with 999999.0F, as 889 does. Code 907 on the line above keeps
            ' Single.MinValue with that same fifth value.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Handle installation", False, 908, 0.0F, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Clear Glass", False, 909, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 910 is absent, so 909 is followed by 911. Code 912 is likewise absent before
            ' 913.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Lift and Slide Handle", False, 911, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Paint - Mortaise Handle", False, 913, Single.MinValue, Single.MaxValue, -1, "", ScriptPriceModCategory.None, ""))
            ' No entries are added for codes 914 to 919. The six contemporary and metallic mortise
            ' entries (920 to 925) that follow all use Single.MinValue with 999999.0F.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Contemporary Metallic Mortise NK", False, 920, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Contemporary Metallic Mortise WK", False, 921, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Contemporary Mortise No Keylock", False, 922, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Contemporary Mortise With Keylock", False, 923, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Metallic Mortise No keylock", False, 924, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Metallic Mortise With keylock", False, 925, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 927 continues the 999999.0F pairing. Codes 926 and 928 are not added in this
            ' method.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Exterior Frame Extension", False, 927, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("IGLOO Glass", False, 929, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' The two entries 937 and 938 share Single.MinValue with 999999.0F. Codes 930 to 936
            ' are not used, so 929 on the previous line is followed directly by 937.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Annodized Exterior", False, 937, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Annodized Interior", False, 938, Single.MinValue, 999999.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Codes 941 and 942 return to the 999998.0F pairing. Codes 939 and 940 are not used.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("LowE-Plus Glass - Non-Stock", False, 941, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            unitPrice.lPriceMods.Add(New ScriptPriceMod("LowE-Plus Glass - Stock", False, 942, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
            ' Code 949 is the highest code and the 91st Add, which fills the list to the size
            ' passed at its construction. Codes 943 to 948 are not used. The loop then moves to
            ' the next container, which receives its own identical set.
            unitPrice.lPriceMods.Add(New ScriptPriceMod("Prime LowE Glass", False, 949, Single.MinValue, 999998.0F, -1, "", ScriptPriceModCategory.None, ""))
        Next
    End Sub
End Class
