' Decides whether a given assembly passes filtering for a bill-of-materials window by routing the
' request to a dedicated helper for that assembly. The single override below turns the numeric
' AssemblyID into a call to the matching CSAssemblyFiltering_CaseN helper, passing on the same
' window and ID, and returns that helper's Boolean unchanged. Two paths skip the helpers entirely:
' a missing source window, and any ID that has no case. Both return True, so an assembly is
' rejected only when its own helper says so. No fields are read or written here, so results depend
' only on the arguments and on what each helper does.
Option Explicit On 
Imports System
Imports System.Windows.Forms
Imports ZALDETIA.Framework.EnterpriseServices
Imports WeltaRia.Configuration
Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials
#Region " CS Assembly Filtering Methods "


    ''' <summary>
    ''' Replaces the inherited filtering decision for every AssemblyID. MyBase is never called, so
    ''' whatever the base type would have decided is discarded, including for IDs that have no case
    ''' below. True is the default answer and False can only come from a per-ID helper. For example,
    ''' AssemblyID 12 with a live window returns whatever CSAssemblyFiltering_Case12 returns, while
    ''' AssemblyID 23 returns True without calling anything.
    ''' </summary>
    Public Overrides Function CSAssemblyFiltering(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Int32) As Boolean
        ' Starting at True makes an ID with no case count as passing, because the Select block
        ' then leaves this value untouched. If the default were changed to False, every unlisted
        ' ID would start being rejected, for example IDs 0 to 11, 23, 25 to 28, 33 to 35, 40, 41,
        ' 50, 51, 53 to 60 and 163.
        Dim CSAssemblyFilteringResult As Boolean = True
        ' This guard runs before any dispatch, so no helper is ever called with a Nothing window
        ' and the helpers do not need their own null checks. A caller that passes Nothing gets
        ' True for every ID, including one whose helper would have returned False with a real
        ' window.
        If SourceWindow Is Nothing Then Return CSAssemblyFilteringResult
        ' The Select matches exact constants only. There are no ranges or Case Else, so the cases
        ' can appear in any order without changing the result. Each case assigns the result and
        ' nothing runs after the Select except the return, so exactly one helper runs for a listed
        ' ID. A new assembly needs both a new case here and a helper with the matching name; a
        ' helper alone is never reached.
        Select Case AssemblyID
            ' The helper's suffix always matches its case constant, and this naming convention is
            ' how a maintainer finds the logic for a given ID. AssemblyID is passed along even
            ' though the case already fixes its value, so each helper receives the same pair of
            ' arguments this method received. For example, Case12 is always called with AssemblyID
            ' 12.
            Case 12
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case12(SourceWindow, AssemblyID)
            Case 13
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case13(SourceWindow, AssemblyID)
            Case 14
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case14(SourceWindow, AssemblyID)
            Case 15
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case15(SourceWindow, AssemblyID)
            Case 16
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case16(SourceWindow, AssemblyID)
            Case 17
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case17(SourceWindow, AssemblyID)
            ' From here the IDs no longer follow numeric order: 385 comes before 380 to 384, and
            ' 386 sits between 382 and 383. Lookup does not depend on where a case sits in the
            ' list, so a new case can go anywhere as long as its constant is not already present.
            Case 385
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case385(SourceWindow, AssemblyID)
            Case 380
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case380(SourceWindow, AssemblyID)
            Case 381
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case381(SourceWindow, AssemblyID)
            Case 382
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case382(SourceWindow, AssemblyID)
            Case 386
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case386(SourceWindow, AssemblyID)
            Case 383
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case383(SourceWindow, AssemblyID)
            Case 384
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case384(SourceWindow, AssemblyID)
            Case 374
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case374(SourceWindow, AssemblyID)
            Case 375
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case375(SourceWindow, AssemblyID)
            Case 376
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case376(SourceWindow, AssemblyID)
            Case 378
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case378(SourceWindow, AssemblyID)
            Case 377
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case377(SourceWindow, AssemblyID)
            Case 379
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case379(SourceWindow, AssemblyID)
            Case 370
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case370(SourceWindow, AssemblyID)
            Case 371
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case371(SourceWindow, AssemblyID)
            Case 372
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case372(SourceWindow, AssemblyID)
            Case 373
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case373(SourceWindow, AssemblyID)
            ' IDs 275 to 279 are listed in descending order. As with every other block, the order
            ' of the cases has no effect on which helper runs.
            Case 279
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case279(SourceWindow, AssemblyID)
            Case 278
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case278(SourceWindow, AssemblyID)
            Case 277
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case277(SourceWindow, AssemblyID)
            Case 276
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case276(SourceWindow, AssemblyID)
            Case 275
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case275(SourceWindow, AssemblyID)
            Case 365
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case365(SourceWindow, AssemblyID)
            Case 366
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case366(SourceWindow, AssemblyID)
            Case 367
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case367(SourceWindow, AssemblyID)
            Case 368
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case368(SourceWindow, AssemblyID)
            ' ID 333 is listed apart from its neighbours 326 to 332, and 330 appears further down.
            ' A search for a particular ID has to scan the whole list rather than rely on it being
            ' sorted.
            Case 333
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case333(SourceWindow, AssemblyID)
            Case 232
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case232(SourceWindow, AssemblyID)
            Case 361
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case361(SourceWindow, AssemblyID)
            Case 362
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case362(SourceWindow, AssemblyID)
            Case 363
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case363(SourceWindow, AssemblyID)
            Case 364
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case364(SourceWindow, AssemblyID)
            Case 326
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case326(SourceWindow, AssemblyID)
            Case 327
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case327(SourceWindow, AssemblyID)
            Case 328
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case328(SourceWindow, AssemblyID)
            Case 329
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case329(SourceWindow, AssemblyID)
            Case 331
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case331(SourceWindow, AssemblyID)
            Case 332
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case332(SourceWindow, AssemblyID)
            Case 281
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case281(SourceWindow, AssemblyID)
            Case 280
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case280(SourceWindow, AssemblyID)
            ' The constants 223, 228, 225, 226, 227, 224, 229, 230 and 231 are spread across this
            ' part of the list between much higher IDs. Each is still a separate exact match with
            ' its own helper.
            Case 223
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case223(SourceWindow, AssemblyID)
            Case 330
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case330(SourceWindow, AssemblyID)
            Case 228
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case228(SourceWindow, AssemblyID)
            Case 325
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case325(SourceWindow, AssemblyID)
            Case 287
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case287(SourceWindow, AssemblyID)
            Case 286
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case286(SourceWindow, AssemblyID)
            Case 285
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case285(SourceWindow, AssemblyID)
            Case 284
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case284(SourceWindow, AssemblyID)
            Case 282
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case282(SourceWindow, AssemblyID)
            Case 283
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case283(SourceWindow, AssemblyID)
            Case 302
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case302(SourceWindow, AssemblyID)
            Case 301
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case301(SourceWindow, AssemblyID)
            Case 300
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case300(SourceWindow, AssemblyID)
            Case 298
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case298(SourceWindow, AssemblyID)
            Case 299
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case299(SourceWindow, AssemblyID)
            Case 225
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case225(SourceWindow, AssemblyID)
            Case 308
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case308(SourceWindow, AssemblyID)
            Case 307
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case307(SourceWindow, AssemblyID)
            Case 226
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case226(SourceWindow, AssemblyID)
            Case 305
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case305(SourceWindow, AssemblyID)
            Case 304
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case304(SourceWindow, AssemblyID)
            Case 303
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case303(SourceWindow, AssemblyID)
            ' IDs 309 to 314 run in descending order. Because every case assigns the result and
            ' then leaves the Select, the direction of the sequence does not matter.
            Case 314
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case314(SourceWindow, AssemblyID)
            Case 313
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case313(SourceWindow, AssemblyID)
            Case 312
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case312(SourceWindow, AssemblyID)
            Case 311
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case311(SourceWindow, AssemblyID)
            Case 310
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case310(SourceWindow, AssemblyID)
            Case 309
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case309(SourceWindow, AssemblyID)
            Case 320
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case320(SourceWindow, AssemblyID)
            Case 318
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case318(SourceWindow, AssemblyID)
            Case 319
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case319(SourceWindow, AssemblyID)
            Case 317
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case317(SourceWindow, AssemblyID)
            Case 227
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case227(SourceWindow, AssemblyID)
            Case 316
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case316(SourceWindow, AssemblyID)
            Case 290
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case290(SourceWindow, AssemblyID)
            Case 289
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case289(SourceWindow, AssemblyID)
            Case 224
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case224(SourceWindow, AssemblyID)
            Case 323
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case323(SourceWindow, AssemblyID)
            Case 322
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case322(SourceWindow, AssemblyID)
            Case 321
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case321(SourceWindow, AssemblyID)
            Case 296
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case296(SourceWindow, AssemblyID)
            Case 295
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case295(SourceWindow, AssemblyID)
            Case 294
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case294(SourceWindow, AssemblyID)
            Case 293
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case293(SourceWindow, AssemblyID)
            Case 292
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case292(SourceWindow, AssemblyID)
            Case 291
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case291(SourceWindow, AssemblyID)
            Case 338
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case338(SourceWindow, AssemblyID)
            Case 336
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case336(SourceWindow, AssemblyID)
            Case 337
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case337(SourceWindow, AssemblyID)
            Case 335
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case335(SourceWindow, AssemblyID)
            Case 334
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case334(SourceWindow, AssemblyID)
            Case 229
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case229(SourceWindow, AssemblyID)
            Case 344
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case344(SourceWindow, AssemblyID)
            Case 343
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case343(SourceWindow, AssemblyID)
            Case 230
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case230(SourceWindow, AssemblyID)
            Case 341
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case341(SourceWindow, AssemblyID)
            Case 340
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case340(SourceWindow, AssemblyID)
            Case 339
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case339(SourceWindow, AssemblyID)
            Case 350
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case350(SourceWindow, AssemblyID)
            Case 349
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case349(SourceWindow, AssemblyID)
            Case 348
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case348(SourceWindow, AssemblyID)
            Case 347
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case347(SourceWindow, AssemblyID)
            Case 346
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case346(SourceWindow, AssemblyID)
            Case 345
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case345(SourceWindow, AssemblyID)
            Case 356
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case356(SourceWindow, AssemblyID)
            Case 353
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case353(SourceWindow, AssemblyID)
            Case 355
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case355(SourceWindow, AssemblyID)
            Case 354
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case354(SourceWindow, AssemblyID)
            Case 352
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case352(SourceWindow, AssemblyID)
            Case 231
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case231(SourceWindow, AssemblyID)
            ' 315, 306 and 288 fall here, far from their numeric neighbours. They dispatch like
            ' any other case: the result of the matching helper is kept and returned directly.
            Case 315
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case315(SourceWindow, AssemblyID)
            Case 306
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case306(SourceWindow, AssemblyID)
            Case 288
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case288(SourceWindow, AssemblyID)
            Case 359
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case359(SourceWindow, AssemblyID)
            Case 358
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case358(SourceWindow, AssemblyID)
            Case 357
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case357(SourceWindow, AssemblyID)
            Case 360
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case360(SourceWindow, AssemblyID)
            Case 369
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case369(SourceWindow, AssemblyID)
            Case 351
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case351(SourceWindow, AssemblyID)
            Case 342
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case342(SourceWindow, AssemblyID)
            Case 297
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case297(SourceWindow, AssemblyID)
            ' 324 appears here, away from 321 to 323, and 268 begins a group in which 274 and 269
            ' break the ascending order. The group runs down to the lower IDs.
            Case 324
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case324(SourceWindow, AssemblyID)
            Case 268
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case268(SourceWindow, AssemblyID)
            Case 274
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case274(SourceWindow, AssemblyID)
            Case 270
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case270(SourceWindow, AssemblyID)
            Case 271
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case271(SourceWindow, AssemblyID)
            Case 272
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case272(SourceWindow, AssemblyID)
            Case 273
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case273(SourceWindow, AssemblyID)
            Case 262
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case262(SourceWindow, AssemblyID)
            Case 263
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case263(SourceWindow, AssemblyID)
            Case 269
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case269(SourceWindow, AssemblyID)
            Case 265
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case265(SourceWindow, AssemblyID)
            Case 266
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case266(SourceWindow, AssemblyID)
            Case 267
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case267(SourceWindow, AssemblyID)
            ' 257 to 264 are not in order, because 264 sits between 259 and 260. None of these
            ' cases has a fallback; if a helper throws, the exception leaves this method and no
            ' default True is returned.
            Case 257
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case257(SourceWindow, AssemblyID)
            Case 258
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case258(SourceWindow, AssemblyID)
            Case 259
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case259(SourceWindow, AssemblyID)
            Case 264
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case264(SourceWindow, AssemblyID)
            Case 260
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case260(SourceWindow, AssemblyID)
            Case 261
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case261(SourceWindow, AssemblyID)
            Case 251
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case251(SourceWindow, AssemblyID)
            Case 252
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case252(SourceWindow, AssemblyID)
            Case 253
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case253(SourceWindow, AssemblyID)
            Case 254
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case254(SourceWindow, AssemblyID)
            Case 255
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case255(SourceWindow, AssemblyID)
            Case 256
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case256(SourceWindow, AssemblyID)
            Case 245
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case245(SourceWindow, AssemblyID)
            Case 246
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case246(SourceWindow, AssemblyID)
            Case 247
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case247(SourceWindow, AssemblyID)
            Case 248
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case248(SourceWindow, AssemblyID)
            Case 249
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case249(SourceWindow, AssemblyID)
            Case 250
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case250(SourceWindow, AssemblyID)
            Case 239
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case239(SourceWindow, AssemblyID)
            Case 240
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case240(SourceWindow, AssemblyID)
            Case 241
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case241(SourceWindow, AssemblyID)
            Case 242
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case242(SourceWindow, AssemblyID)
            Case 243
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case243(SourceWindow, AssemblyID)
            Case 244
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case244(SourceWindow, AssemblyID)
            ' 221 and 222 are listed next to 235 to 238 rather than next to 216 to 220, which come
            ' right after. Both groups use the same one-to-one dispatch.
            Case 221
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case221(SourceWindow, AssemblyID)
            Case 222
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case222(SourceWindow, AssemblyID)
            Case 235
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case235(SourceWindow, AssemblyID)
            Case 236
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case236(SourceWindow, AssemblyID)
            Case 237
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case237(SourceWindow, AssemblyID)
            Case 238
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case238(SourceWindow, AssemblyID)
            Case 216
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case216(SourceWindow, AssemblyID)
            Case 217
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case217(SourceWindow, AssemblyID)
            Case 218
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case218(SourceWindow, AssemblyID)
            Case 219
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case219(SourceWindow, AssemblyID)
            Case 220
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case220(SourceWindow, AssemblyID)
            ' This block covers IDs 199 to 215 in scattered order. None of them is missing from
            ' 199 to 215, so an ID in that range always reaches its own helper.
            Case 203
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case203(SourceWindow, AssemblyID)
            Case 202
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case202(SourceWindow, AssemblyID)
            Case 204
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case204(SourceWindow, AssemblyID)
            Case 200
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case200(SourceWindow, AssemblyID)
            Case 214
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case214(SourceWindow, AssemblyID)
            Case 215
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case215(SourceWindow, AssemblyID)
            Case 207
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case207(SourceWindow, AssemblyID)
            Case 208
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case208(SourceWindow, AssemblyID)
            Case 209
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case209(SourceWindow, AssemblyID)
            Case 211
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case211(SourceWindow, AssemblyID)
            Case 213
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case213(SourceWindow, AssemblyID)
            Case 199
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case199(SourceWindow, AssemblyID)
            Case 210
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case210(SourceWindow, AssemblyID)
            Case 212
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case212(SourceWindow, AssemblyID)
            Case 201
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case201(SourceWindow, AssemblyID)
            Case 205
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case205(SourceWindow, AssemblyID)
            Case 206
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case206(SourceWindow, AssemblyID)
            Case 196
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case196(SourceWindow, AssemblyID)
            Case 195
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case195(SourceWindow, AssemblyID)
            Case 197
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case197(SourceWindow, AssemblyID)
            Case 193
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case193(SourceWindow, AssemblyID)
            Case 194
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case194(SourceWindow, AssemblyID)
            Case 198
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case198(SourceWindow, AssemblyID)
            ' 172 to 175, 183 to 192 and 165 to 171 are interleaved here. 167 and 168 have no
            ' case, so those IDs take the default True path when the window is present.
            Case 173
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case173(SourceWindow, AssemblyID)
            Case 172
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case172(SourceWindow, AssemblyID)
            Case 186
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case186(SourceWindow, AssemblyID)
            Case 188
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case188(SourceWindow, AssemblyID)
            Case 189
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case189(SourceWindow, AssemblyID)
            Case 191
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case191(SourceWindow, AssemblyID)
            Case 190
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case190(SourceWindow, AssemblyID)
            Case 192
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case192(SourceWindow, AssemblyID)
            Case 169
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case169(SourceWindow, AssemblyID)
            Case 170
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case170(SourceWindow, AssemblyID)
            Case 185
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case185(SourceWindow, AssemblyID)
            Case 184
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case184(SourceWindow, AssemblyID)
            Case 187
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case187(SourceWindow, AssemblyID)
            Case 183
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case183(SourceWindow, AssemblyID)
            Case 165
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case165(SourceWindow, AssemblyID)
            Case 166
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case166(SourceWindow, AssemblyID)
            Case 174
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case174(SourceWindow, AssemblyID)
            Case 171
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case171(SourceWindow, AssemblyID)
            Case 175
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case175(SourceWindow, AssemblyID)
            ' ID 83 is placed among the 160s, not with 84 to 87 further down. 81 and 82 have no
            ' case, so they return True without any helper being called.
            Case 83
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case83(SourceWindow, AssemblyID)
            ' 163 has no case between 162 and 164. An AssemblyID of 163 therefore falls through
            ' the Select and returns the initial True.
            Case 162
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case162(SourceWindow, AssemblyID)
            Case 164
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case164(SourceWindow, AssemblyID)
            ' IDs 125 to 158 appear in an interleaved pattern rather than in sequence; for
            ' instance 146, 150, 154 and 158 come before 141, 145, 149, 153 and 157. 133 to 137
            ' and 159 to 161 have no case and default to True.
            Case 127
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case127(SourceWindow, AssemblyID)
            Case 130
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case130(SourceWindow, AssemblyID)
            Case 128
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case128(SourceWindow, AssemblyID)
            Case 131
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case131(SourceWindow, AssemblyID)
            Case 129
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case129(SourceWindow, AssemblyID)
            Case 132
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case132(SourceWindow, AssemblyID)
            Case 126
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case126(SourceWindow, AssemblyID)
            Case 146
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case146(SourceWindow, AssemblyID)
            Case 150
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case150(SourceWindow, AssemblyID)
            Case 154
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case154(SourceWindow, AssemblyID)
            Case 158
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case158(SourceWindow, AssemblyID)
            Case 141
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case141(SourceWindow, AssemblyID)
            Case 145
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case145(SourceWindow, AssemblyID)
            Case 149
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case149(SourceWindow, AssemblyID)
            Case 153
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case153(SourceWindow, AssemblyID)
            Case 157
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case157(SourceWindow, AssemblyID)
            Case 142
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case142(SourceWindow, AssemblyID)
            Case 155
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case155(SourceWindow, AssemblyID)
            Case 140
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case140(SourceWindow, AssemblyID)
            Case 144
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case144(SourceWindow, AssemblyID)
            Case 148
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case148(SourceWindow, AssemblyID)
            Case 152
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case152(SourceWindow, AssemblyID)
            Case 156
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case156(SourceWindow, AssemblyID)
            Case 125
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case125(SourceWindow, AssemblyID)
            Case 138
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case138(SourceWindow, AssemblyID)
            Case 139
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case139(SourceWindow, AssemblyID)
            Case 143
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case143(SourceWindow, AssemblyID)
            Case 147
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case147(SourceWindow, AssemblyID)
            Case 151
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case151(SourceWindow, AssemblyID)
            ' 109 and 110 are followed directly by 121 to 124. IDs 111 to 120 have no case and
            ' pass through with the default True.
            Case 109
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case109(SourceWindow, AssemblyID)
            Case 110
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case110(SourceWindow, AssemblyID)
            Case 121
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case121(SourceWindow, AssemblyID)
            Case 122
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case122(SourceWindow, AssemblyID)
            Case 123
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case123(SourceWindow, AssemblyID)
            Case 124
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case124(SourceWindow, AssemblyID)
            Case 103
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case103(SourceWindow, AssemblyID)
            Case 104
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case104(SourceWindow, AssemblyID)
            Case 105
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case105(SourceWindow, AssemblyID)
            Case 106
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case106(SourceWindow, AssemblyID)
            Case 107
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case107(SourceWindow, AssemblyID)
            Case 108
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case108(SourceWindow, AssemblyID)
            ' 97 to 102 and 84 to 87 each call their own helper. 88 to 90 and 92 to 95 have no
            ' case, so only 91 and 96 between 88 and 96 reach a helper.
            Case 97
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case97(SourceWindow, AssemblyID)
            Case 98
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case98(SourceWindow, AssemblyID)
            Case 99
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case99(SourceWindow, AssemblyID)
            Case 100
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case100(SourceWindow, AssemblyID)
            Case 101
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case101(SourceWindow, AssemblyID)
            Case 102
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case102(SourceWindow, AssemblyID)
            Case 84
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case84(SourceWindow, AssemblyID)
            Case 85
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case85(SourceWindow, AssemblyID)
            Case 86
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case86(SourceWindow, AssemblyID)
            Case 87
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case87(SourceWindow, AssemblyID)
            Case 91
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case91(SourceWindow, AssemblyID)
            Case 96
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case96(SourceWindow, AssemblyID)
            ' Only 63, 66, 72, 73, 79 and 80 have cases between 62 and 82. Any other ID in that
            ' span returns True unchanged.
            Case 63
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case63(SourceWindow, AssemblyID)
            Case 66
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case66(SourceWindow, AssemblyID)
            Case 72
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case72(SourceWindow, AssemblyID)
            Case 73
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case73(SourceWindow, AssemblyID)
            Case 79
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case79(SourceWindow, AssemblyID)
            Case 80
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case80(SourceWindow, AssemblyID)
            ' 46 to 49, 52 and 61 have cases. 50, 51 and 53 to 60 do not, so those IDs skip
            ' filtering logic and pass.
            Case 46
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case46(SourceWindow, AssemblyID)
            Case 47
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case47(SourceWindow, AssemblyID)
            Case 48
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case48(SourceWindow, AssemblyID)
            Case 49
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case49(SourceWindow, AssemblyID)
            Case 52
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case52(SourceWindow, AssemblyID)
            Case 61
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case61(SourceWindow, AssemblyID)
            ' 38, 39 and 42 to 45 have cases. 40 and 41 are absent, so they fall through to the
            ' default result.
            Case 38
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case38(SourceWindow, AssemblyID)
            Case 39
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case39(SourceWindow, AssemblyID)
            Case 42
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case42(SourceWindow, AssemblyID)
            Case 43
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case43(SourceWindow, AssemblyID)
            Case 44
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case44(SourceWindow, AssemblyID)
            Case 45
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case45(SourceWindow, AssemblyID)
            ' 29 to 32, 36 and 37 have cases. 33 to 35 do not, and those IDs are treated as
            ' passing.
            Case 29
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case29(SourceWindow, AssemblyID)
            Case 30
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case30(SourceWindow, AssemblyID)
            Case 31
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case31(SourceWindow, AssemblyID)
            Case 32
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case32(SourceWindow, AssemblyID)
            Case 36
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case36(SourceWindow, AssemblyID)
            Case 37
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case37(SourceWindow, AssemblyID)
            ' The lowest IDs come last, after the block that opened with 12 to 17. Together they
            ' cover 12 to 22 without a gap, while anything below 12 has no case and returns True.
            Case 18
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case18(SourceWindow, AssemblyID)
            Case 19
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case19(SourceWindow, AssemblyID)
            Case 20
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case20(SourceWindow, AssemblyID)
            Case 21
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case21(SourceWindow, AssemblyID)
            Case 22
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case22(SourceWindow, AssemblyID)
            ' 24 has a case but 23 does not. An AssemblyID of 23 leaves the Select with the
            ' initial True, while 24 gets whatever CSAssemblyFiltering_Case24 returns.
            Case 24
                CSAssemblyFilteringResult = CSAssemblyFiltering_Case24(SourceWindow, AssemblyID)
        End Select
        ' A single exit point returns either the True default or the value set by the one helper
        ' that ran. Because helpers' results are not combined or adjusted, changing a helper's
        ' return value changes this method's answer for that ID directly.
        Return CSAssemblyFilteringResult
    End Function
#End Region

End Class
