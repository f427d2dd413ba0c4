#Region "Locations as enumerations"
''' <summary>specifies a location to be offset</summary>
Public Enum OffsetLocations As Integer
    ''' <summary>offsets all sides/heads</summary>
    Side  ' 0
    ''' <summary>
    ''' Implicit members count up by one from Side = 0, so LSide is 1, RSide 2, Head 3 and Sill 4.
    ''' Moving or inserting any line above LouverBottomOffset changes the value of every member
    ''' after it.
    ''' </summary>
    LSide
    RSide
    Head
    Sill

    ''' <summary>
    ''' Each block of five repeats the order Side, LSide, RSide, Head, Sill, so a block starting at
    ''' n has Head at n + 3. The Lower block starts at 5, which makes LowerHead 8.
    ''' </summary>
    LowerSide
    LowerLSide
    LowerRSide
    LowerHead
    LowerSill

    ''' <summary>
    ''' The Upper block runs from 10 to 14, so UpperSill is 14.
    ''' </summary>
    UpperSide
    UpperLSide
    UpperRSide
    UpperHead
    UpperSill

    ''' <summary>
    ''' The Left block runs from 15 to 19. LeftSide here is 15, a different value from the later
    ''' Left member, which is 154.
    ''' </summary>
    LeftSide
    LeftLSide
    LeftRSide
    LeftHead
    LeftSill

    ''' <summary>
    ''' The Center block runs from 20 to 24. CenterLSide is 21, while the later CenterLeftSide is a
    ''' separate member valued 112.
    ''' </summary>
    CenterSide
    CenterLSide
    CenterRSide
    CenterHead
    CenterSill

    ''' <summary>
    ''' The Right block runs from 25 to 29; the later Right member is 249, not any of these.
    ''' </summary>
    RightSide
    RightLSide
    RightRSide
    RightHead
    RightSill

    ''' <summary>
    ''' The Operating block runs from 30 to 34, so OperatingHead is 33.
    ''' </summary>
    OperatingSide
    OperatingLSide
    OperatingRSide
    OperatingHead
    OperatingSill

    ''' <summary>
    ''' The Fixed block runs from 35 to 39, so FixedSill is 39.
    ''' </summary>
    FixedSide
    FixedLSide
    FixedRSide
    FixedHead
    FixedSill

    ''' <summary>
    ''' The glass spacing members take 40 to 44. DistanceBetweenLeftGlass is 41, while the similarly
    ''' named DistBetweenLeftGlass further down is 120.
    ''' </summary>
    DistanceBetweenGlass
    DistanceBetweenLeftGlass
    DistanceBetweenRightGlass
    DistanceBetweenUpperCenterGlass
    DistanceBetweenCenterLowerGlass

    ''' <summary>
    ''' Seven interlock and astragal members follow at 45 to 51, ending with OperatingAstrigal at
    ''' 51.
    ''' </summary>
    FixedInterlock
    OperatingInterlock
    LeftInterlock
    RightInterlock
    CenterLeftInterlock
    CenterRightInterlock
    OperatingAstrigal

    ''' <summary>
    ''' The LeftCenter members take 52 to 55, so LeftCenterHead is 54; the later LeftCenterGlassHead
    ''' is 155.
    ''' </summary>
    LeftCenterLeftInterlock
    LeftCenterRightInterlock
    LeftCenterHead
    LeftCenterSill

    ''' <summary>
    ''' The RightCenter members take 56 to 59.
    ''' </summary>
    RightCenterLeftInterlock
    RightCenterRightInterlock
    RightCenterHead
    RightCenterSill

    ''' <summary>
    ''' The louver members take 60 to 63, the last of the implicit values.
    ''' </summary>
    LouverTopOffset
    LouverOverlap
    LouverHeight
    LouverBottomOffset

    ' Members the PK libraries name (appended).
    ALL_Slab_Bottom = 65
    ''' <summary>
    ''' The explicit block began at 65 on the line above, so no member holds 64. An integer 64 cast
    ''' to this enum still converts but matches no name.
    ''' </summary>
    ALL_Slab_Left = 66
    ALL_Slab_Right = 67
    ALL_Slab_Top = 68
    All_Slab_Left_No_Reveal = 69
    BKOpAFrameEastBrkHeight = 70
    BKOpAFrameHeight = 71
    BKOpAFrameWestBrkHeight = 72
    BottomHead = 73
    BottomLeftSide = 74
    BottomLeftWidth = 75
    BottomMullion1L = 76
    BottomMullionR = 77
    BottomRightSide = 78
    BottomRightWidth = 79
    BottomSide = 80
    BottomSill = 81
    BottomWidth = 82
    BrakeHeight = 83
    BrakeWidth = 84
    ''' <summary>
    ''' From 65 on, each value is one more than the last, and the names run in case-sensitive
    ''' ordinal order. That is why the CO_ names come before CenterGlass and the MULL names before
    ''' MidHead. A new member needs an unused value, since a repeated value makes two names equal.
    ''' </summary>
    CO_LeftSash_Bottom_XO_OX = 85
    CO_LeftSash_Left_XO_OX = 86
    CO_LeftSash_Top_XO_OX = 87
    CO_LeftSlab_Bottom_XO_OX = 88
    CO_LeftSlab_Left_XO_OX = 89
    CO_LeftSlab_Right_XO_OX = 90
    CO_LeftSlab_Top_XO_OX = 91
    CO_RightSash_Bottom_XO_OX = 92
    CO_RightSash_Left_XO_OX = 93
    CO_RightSash_Top_XO_OX = 94
    CO_RightSlab_Bottom_XO_OX = 95
    CO_RightSlab_Left_XO_OX = 96
    CO_RightSlab_Right_XO_OX = 97
    CO_RightSlab_Top_XO_OX = 98
    CenterGlassHead = 99
    CenterGlassHeadOffset = 100
    CenterGlassInterlockLeft = 101
    CenterGlassInterlockRight = 102
    CenterGlassLeftDLOInterlockOffset = 103
    CenterGlassLeftInterlock = 104
    CenterGlassLeftSide = 105
    CenterGlassRightDLOInterlockOffset = 106
    CenterGlassRightInterlock = 107
    CenterGlassRightSide = 108
    CenterGlassSill = 109
    CenterGlassSillOffset = 110
    CenterLeftGlassInterlockOffset = 111
    CenterLeftSide = 112
    CenterRightGlassHeadOffset = 113
    CenterRightGlassInterlockOffset = 114
    CenterRightGlassSillOffset = 115
    CenterRightSide = 116
    DOAstragalLength = 117
    ''' <summary>
    ''' Default is a Visual Basic keyword, so the name is bracketed where it is declared. After a
    ''' qualifying dot, as in OffsetLocations.Default, no brackets are needed.
    ''' </summary>
    [Default] = 118
    DistBetweenLeftCenterAndRightCenterGlass = 119
    DistBetweenLeftGlass = 120
    DistBetweenLowerCenterGlass = 121
    DistBetweenRightGlass = 122
    DistBetweenUpperCenterGlass = 123
    FixedGlass = 124
    FixedGlassHead = 125
    FixedGlassHeadOffset = 126
    FixedGlassInterlock = 127
    FixedGlassLeftSideOffset = 128
    FixedGlassSide = 129
    FixedGlassSill = 130
    FixedGlassSillOffset = 131
    FixedOrInactiveHead = 132
    FixedOrInactiveInterlock = 133
    FixedOrInactiveSide = 134
    FixedOrInactiveSill = 135
    FrameHeight = 136
    Glass = 137
    GlassHead = 138
    GlassInterlockOffset = 139
    GlassLeftSide = 140
    GlassRightSide = 141
    GlassSill = 142
    Glass_LowerGlass_Bottom = 143
    Glass_LowerGlass_Left = 144
    Glass_LowerGlass_Right = 145
    Glass_LowerGlass_Top = 146
    Glass_UpperGlass_Bottom = 147
    Glass_UpperGlass_Left = 148
    Glass_UpperGlass_Right = 149
    Glass_UpperGlass_Top = 150
    HeadOffset = 151
    Header = 152
    InterlockHeight = 153
    ''' <summary>
    ''' Left is 154 and sits among the L names in ordinal order, apart from the implicit LeftSide
    ''' group at 15 to 19.
    ''' </summary>
    Left = 154
    LeftCenterGlassHead = 155
    LeftCenterGlassLeftInterlock = 156
    LeftCenterGlassLeftSide = 157
    LeftCenterGlassRightSide = 158
    LeftCenterGlassSideOffset = 159
    LeftCenterGlassSill = 160
    LeftGlassHead = 161
    LeftGlassHeadOffset = 162
    LeftGlassInterlock = 163
    LeftGlassInterlockOffset = 164
    LeftGlassLeftDLOInterlockOffset = 165
    LeftGlassLeftSideOffset = 166
    LeftGlassSide = 167
    LeftGlassSill = 168
    LeftGlassSillOffset = 169
    LeftOrLeftCenterHead = 170
    LeftOrLeftCenterInterlock = 171
    LeftOrLeftCenterSide = 172
    LeftOrLeftCenterSill = 173
    LeftStile = 174
    LeftWidth = 175
    LowerGlass = 176
    LowerGlassHead = 177
    LowerGlassLeftSide = 178
    LowerGlassRightSide = 179
    LowerGlassSide = 180
    LowerGlassSill = 181
    ''' <summary>
    ''' The MULL-prefixed members run from 182 to 218.
    ''' </summary>
    MULL2V_LHT_subFM = 182
    MULL3H_CenterSash_Bottom = 183
    MULL3H_CenterSash_Left = 184
    MULL3H_CenterSash_Right = 185
    MULL3H_CenterSash_Top = 186
    MULL3H_LeftSash_Bottom = 187
    MULL3H_LeftSash_Left = 188
    MULL3H_LeftSash_Top = 189
    MULL3H_RightSash_Bottom = 190
    MULL3H_RightSash_Left = 191
    MULL3H_RightSash_Top = 192
    MULL3V_CenterSlab_Bottom = 193
    MULL3V_CenterSlab_Left = 194
    MULL3V_CenterSlab_Right = 195
    MULL3V_CenterSlab_Top = 196
    MULL3V_LeftSlab_Bottom = 197
    MULL3V_LeftSlab_Left = 198
    MULL3V_LeftSlab_Top = 199
    MULL3V_RightSlab_Bottom = 200
    MULL3V_RightSlab_Left = 201
    MULL3V_RightSlab_Top = 202
    MULL4H_LeftCenterKit_Bottom = 203
    MULL4H_LeftCenterKit_Left = 204
    MULL4H_LeftCenterKit_Right = 205
    MULL4H_LeftCenterKit_Top = 206
    MULL4H_RightCenterKit_Bottom = 207
    MULL4H_RightCenterKit_Left = 208
    MULL4H_RightCenterKit_Right = 209
    MULL4H_RightCenterKit_Top = 210
    MULL4V_LeftCenterSlab_Bottom = 211
    MULL4V_LeftCenterSlab_Left = 212
    MULL4V_LeftCenterSlab_Right = 213
    MULL4V_LeftCenterSlab_Top = 214
    MULL4V_RightCenterSlab_Bottom = 215
    MULL4V_RightCenterSlab_Left = 216
    MULL4V_RightCenterSlab_Right = 217
    MULL4V_RightCenterSlab_Top = 218
    MidHead = 219
    MidSill = 220
    MiscHeight = 221
    MiscWidth = 222
    ORHead = 223
    ORSill = 224
    ORWidth = 225
    OpGlass = 226
    OpGlassHead = 227
    OpGlassInterlock = 228
    OpGlassSill = 229
    OpHead = 230
    OpSashHead = 231
    OpSashSill = 232
    OpSill = 233
    OpWidth = 234
    OperableGlassHead = 235
    OperableGlassInterlock = 236
    OperableGlassSide = 237
    OperableGlassSill = 238
    OperatingOrLeftCenterAstragal = 239
    OperatingOrLeftCenterHead = 240
    OperatingOrLeftCenterInterlock = 241
    OperatingOrLeftCenterSill = 242
    OperatingSideOffset = 243
    OverallHead = 244
    OverallLeftSide = 245
    OverallRightSide = 246
    OverallSide = 247
    OverallSill = 248
    ''' <summary>
    ''' Right is 249; as with Left, it does not equal RightSide, which is 25.
    ''' </summary>
    Right = 249
    RightCenterGlassHead = 250
    RightCenterGlassLeftSide = 251
    RightCenterGlassRightInterlock = 252
    RightCenterGlassRightSide = 253
    RightCenterGlassSideOffset = 254
    RightCenterGlassSill = 255
    RightDLOInterlockOffset = 256
    RightGlassHead = 257
    RightGlassHeadOffset = 258
    RightGlassInterlock = 259
    RightGlassInterlockOffset = 260
    RightGlassLeftSideOffset = 261
    RightGlassSide = 262
    RightGlassSill = 263
    RightGlassSillOffset = 264
    RightOrRightCenterHead = 265
    RightOrRightCenterInterlock = 266
    RightOrRightCenterSide = 267
    RightOrRightCenterSill = 268
    RightStile = 269
    RightWidth = 270
    SCStragalWidth = 271
    Sash_Bottom = 272
    Sash_Left = 273
    Sash_LowerSash_Bottom = 274
    Sash_LowerSash_Left = 275
    Sash_LowerSash_Top = 276
    Sash_Right = 277
    Sash_Top = 278
    Sash_UpperSash_Bottom = 279
    Sash_UpperSash_Left = 280
    Sash_UpperSash_Top = 281
    SideGlassLeftDLOInterlockOffset = 282
    SideGlassRightDLOInterlockOffset = 283
    SillOffset = 284
    SlabCenterMullion = 285
    SlabLeftStile = 286
    SlabMullion = 287
    SlabRightStile = 288
    TBInterlockHeight = 289
    TC = 290
    TopHead = 291
    TopLeftSide = 292
    TopRightSide = 293
    TopSide = 294
    TopSill = 295
    TopWidth = 296
    UpperGlass = 297
    UpperGlassHead = 298
    UpperGlassLeftSide = 299
    UpperGlassRightSide = 300
    UpperGlassSide = 301
    ''' <summary>
    ''' UpperGlassSill, at 302, is the highest value, so the enum spans 0 to 302 with only 64 left
    ''' unnamed.
    ''' </summary>
    UpperGlassSill = 302
End Enum
#End Region
