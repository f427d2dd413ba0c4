' Returns the text value of one numbered part for a given window and assembly, replacing the
' lookup inherited from NonCS_BillOfMaterials. GetPartValue first returns an empty string when no
' window is supplied. Otherwise one Select Case on PartID picks a GetWindowPartValue_CaseN
' function and passes it the window, the assembly identifier and the part identifier unchanged.
' That function's string is returned as it is, and an identifier with no matching Case gives an
' empty string. GetPartValue reads and writes no fields, so callers need no particular call order.
Imports WeltaRia.Library
Imports PK.NWBS.NWBS
Imports PK3._591.NWBS
Imports PK1._591.NWBS
Imports PK40._591.NWBS



Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Properties"
#End Region

#Region "Methods"

#End Region

#Region "GetPartValue"

   ''' <summary>
   ''' Because this member overrides the base one, a caller holding a NonCS_BillOfMaterials
   ''' reference to this object runs this body. The result comes from three steps: start with
   ''' String.Empty, return early when there is no window, then let one dispatch on PartID pick the
   ''' helper whose string becomes the result. AssemblyID is never inspected here and is only passed
   ''' on, so any handling by assembly happens inside the chosen helper. All three parameters are
   ''' ByVal, so no assignment made in this method reaches the caller's variables.
   ''' </summary>
   Public Overrides Function GetPartValue(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
       ' String.Empty is the return value for two paths: the missing-window guard below, and any
       ' PartID that matches no Case and leaves the Select without assigning. A String local with
       ' no initializer starts as Nothing, so removing this initializer would make unlisted parts
       ' return Nothing instead of an empty string. Callers that call Length on the result would
       ' then fail.
       Dim myReturnValue As String = String.Empty
       ' This guard runs before the Select, so no GetWindowPartValue_CaseN helper is called from
       ' here with a Nothing window. It only checks that a reference exists, so any existing
       ' window passes whatever its state. A missing window and an unknown PartID both give an
       ' empty string, so the return value alone cannot tell the caller which case occurred.
       If SourceWindow Is Nothing Then
         ' The early return skips the dispatch even for a listed identifier. For example,
         ' SourceWindow = Nothing with PartID = 7 returns String.Empty without calling the Case 7
         ' helper.
         Return myReturnValue
       End If

       ' PartID is compared with Integer constants from top to bottom, and only the first matching
       ' Case runs. There is no Case Else, so identifiers without a branch, such as 0, -1, 8, 17
       ' or 18, leave myReturnValue at String.Empty. Each Case holds a single constant, so moving
       ' a Case changes no result unless the same constant is written twice. In that case only the
       ' first branch could ever run.
       Select Case PartID
           ' The small identifiers 7, 10, 12, 14, 15 and 16 start the list. Their neighbours 8, 11
           ' and 13 have no Case, so GetPartValue(window, a, 11) returns String.Empty. Each branch
           ' stores its helper's result directly, with no trimming, formatting or fallback.
           Case 7
                    ' Example: GetPartValue(window, 3, 7) passes the guard, matches here and calls
                    ' GetWindowPartValue_Case7(window, 3, 7). Whatever that call returns,
                    ' including Nothing, is what the method returns, because no later step
                    ' replaces it. PartID is passed on even though it is always 7 inside this
                    ' branch.
                    myReturnValue = GetWindowPartValue_Case7(SourceWindow, AssemblyID, PartID)
           Case 10
                    myReturnValue = GetWindowPartValue_Case10(SourceWindow, AssemblyID, PartID)
           Case 12
                    myReturnValue = GetWindowPartValue_Case12(SourceWindow, AssemblyID, PartID)
           Case 14
                    myReturnValue = GetWindowPartValue_Case14(SourceWindow, AssemblyID, PartID)
           Case 15
                    myReturnValue = GetWindowPartValue_Case15(SourceWindow, AssemblyID, PartID)
           Case 16
                    myReturnValue = GetWindowPartValue_Case16(SourceWindow, AssemblyID, PartID)
           ' The list now jumps to the 600 range and runs out of numeric order: 616, 615 and 614
           ' come before 610 to 613. The written order does not decide which helper runs; only the
           ' constant on each Case line does.
           Case 616
                    ' The digits after _Case in each called name equal the constant on the Case
                    ' line above it, as here with 616. Keeping that pairing is what makes the
                    ' table correct. A Case that called a helper with a different number would
                    ' return another part's value for this PartID, and nothing would report an
                    ' error.
                    myReturnValue = GetWindowPartValue_Case616(SourceWindow, AssemblyID, PartID)
           Case 615
                    myReturnValue = GetWindowPartValue_Case615(SourceWindow, AssemblyID, PartID)
           Case 614
                    myReturnValue = GetWindowPartValue_Case614(SourceWindow, AssemblyID, PartID)
           Case 610
                    myReturnValue = GetWindowPartValue_Case610(SourceWindow, AssemblyID, PartID)
           Case 611
                    myReturnValue = GetWindowPartValue_Case611(SourceWindow, AssemblyID, PartID)
           Case 612
                    myReturnValue = GetWindowPartValue_Case612(SourceWindow, AssemblyID, PartID)
           Case 613
                    myReturnValue = GetWindowPartValue_Case613(SourceWindow, AssemblyID, PartID)
           ' Example for a run: PartID 606 matches in the 604 to 609 block and calls
           ' GetWindowPartValue_Case606 with the window and assembly that were passed in. No
           ' branch reads another branch's result, so each part value is fetched on its own.
           Case 604
                    myReturnValue = GetWindowPartValue_Case604(SourceWindow, AssemblyID, PartID)
           Case 605
                    myReturnValue = GetWindowPartValue_Case605(SourceWindow, AssemblyID, PartID)
           Case 606
                    myReturnValue = GetWindowPartValue_Case606(SourceWindow, AssemblyID, PartID)
           Case 607
                    myReturnValue = GetWindowPartValue_Case607(SourceWindow, AssemblyID, PartID)
           Case 608
                    myReturnValue = GetWindowPartValue_Case608(SourceWindow, AssemblyID, PartID)
           Case 609
                    myReturnValue = GetWindowPartValue_Case609(SourceWindow, AssemblyID, PartID)
           ' 596 to 601 are handled here and 604 to 609 just above. 602 and 603 appear nowhere in
           ' the Select, so a request for either returns String.Empty.
           Case 596
                    myReturnValue = GetWindowPartValue_Case596(SourceWindow, AssemblyID, PartID)
           Case 597
                    myReturnValue = GetWindowPartValue_Case597(SourceWindow, AssemblyID, PartID)
           Case 598
                    myReturnValue = GetWindowPartValue_Case598(SourceWindow, AssemblyID, PartID)
           Case 599
                    myReturnValue = GetWindowPartValue_Case599(SourceWindow, AssemblyID, PartID)
           Case 600
                    myReturnValue = GetWindowPartValue_Case600(SourceWindow, AssemblyID, PartID)
           Case 601
                    myReturnValue = GetWindowPartValue_Case601(SourceWindow, AssemblyID, PartID)
           ' 589 is followed by 591 to 595, and 590 comes a few branches later, so 589 to 595 are
           ' all matched. 587 and 588 have no Case and fall through to String.Empty.
           Case 589
                    myReturnValue = GetWindowPartValue_Case589(SourceWindow, AssemblyID, PartID)
           Case 591
                    myReturnValue = GetWindowPartValue_Case591(SourceWindow, AssemblyID, PartID)
           Case 592
                    myReturnValue = GetWindowPartValue_Case592(SourceWindow, AssemblyID, PartID)
           Case 593
                    myReturnValue = GetWindowPartValue_Case593(SourceWindow, AssemblyID, PartID)
           Case 594
                    myReturnValue = GetWindowPartValue_Case594(SourceWindow, AssemblyID, PartID)
           Case 595
                    myReturnValue = GetWindowPartValue_Case595(SourceWindow, AssemblyID, PartID)
           ' 583 to 586 are listed together. 580, 581 and 582 are not written anywhere, so a
           ' request for 581 returns the same empty string as an unknown identifier.
           Case 583
                    myReturnValue = GetWindowPartValue_Case583(SourceWindow, AssemblyID, PartID)
           Case 584
                    myReturnValue = GetWindowPartValue_Case584(SourceWindow, AssemblyID, PartID)
           Case 585
                    myReturnValue = GetWindowPartValue_Case585(SourceWindow, AssemblyID, PartID)
           Case 586
                    myReturnValue = GetWindowPartValue_Case586(SourceWindow, AssemblyID, PartID)
           Case 590
                    myReturnValue = GetWindowPartValue_Case590(SourceWindow, AssemblyID, PartID)
           ' The sequence 574, 577, 578, 579 is completed by 576 and the 569 to 573 run below.
           ' Within 569 to 579, only 575 has no branch, so PartID 575 returns String.Empty.
           Case 574
                    myReturnValue = GetWindowPartValue_Case574(SourceWindow, AssemblyID, PartID)
           Case 577
                    myReturnValue = GetWindowPartValue_Case577(SourceWindow, AssemblyID, PartID)
           Case 578
                    myReturnValue = GetWindowPartValue_Case578(SourceWindow, AssemblyID, PartID)
           Case 579
                    myReturnValue = GetWindowPartValue_Case579(SourceWindow, AssemblyID, PartID)
           ' Trace for a later entry: PartID 572 is compared, in order, with each constant written
           ' above it and calls GetWindowPartValue_Case572 only when it is equal. These
           ' comparisons have no side effects, so an entry's position affects only how many tests
           ' run before the call, not the value returned.
           Case 569
                    myReturnValue = GetWindowPartValue_Case569(SourceWindow, AssemblyID, PartID)
           Case 570
                    myReturnValue = GetWindowPartValue_Case570(SourceWindow, AssemblyID, PartID)
           Case 571
                    myReturnValue = GetWindowPartValue_Case571(SourceWindow, AssemblyID, PartID)
           Case 572
                    myReturnValue = GetWindowPartValue_Case572(SourceWindow, AssemblyID, PartID)
           Case 573
                    myReturnValue = GetWindowPartValue_Case573(SourceWindow, AssemblyID, PartID)
           Case 576
                    myReturnValue = GetWindowPartValue_Case576(SourceWindow, AssemblyID, PartID)
           ' The list covers 561 to 563 and then 565 to 567. 564 has no Case and returns
           ' String.Empty. 557 to 560 are matched a few branches below.
           Case 561
                    myReturnValue = GetWindowPartValue_Case561(SourceWindow, AssemblyID, PartID)
           Case 562
                    myReturnValue = GetWindowPartValue_Case562(SourceWindow, AssemblyID, PartID)
           Case 563
                    myReturnValue = GetWindowPartValue_Case563(SourceWindow, AssemblyID, PartID)
           Case 565
                    myReturnValue = GetWindowPartValue_Case565(SourceWindow, AssemblyID, PartID)
           Case 566
                    myReturnValue = GetWindowPartValue_Case566(SourceWindow, AssemblyID, PartID)
           Case 567
                    myReturnValue = GetWindowPartValue_Case567(SourceWindow, AssemblyID, PartID)
           Case 558
                    myReturnValue = GetWindowPartValue_Case558(SourceWindow, AssemblyID, PartID)
           Case 559
                    myReturnValue = GetWindowPartValue_Case559(SourceWindow, AssemblyID, PartID)
           Case 557
                    myReturnValue = GetWindowPartValue_Case557(SourceWindow, AssemblyID, PartID)
           ' 374 and 375 are written here among the 550s, while 371 to 373 and 376 appear much
           ' further down. The position does not change the helper that runs, but someone looking
           ' for a PartID must search the whole Select instead of relying on numeric order.
           Case 374
                    myReturnValue = GetWindowPartValue_Case374(SourceWindow, AssemblyID, PartID)
           Case 375
                    myReturnValue = GetWindowPartValue_Case375(SourceWindow, AssemblyID, PartID)
           Case 560
                    myReturnValue = GetWindowPartValue_Case560(SourceWindow, AssemblyID, PartID)
           ' 550 and 552 to 556 are covered. 551 is not written anywhere in the Select, so
           ' GetPartValue(window, a, 551) returns String.Empty.
           Case 550
                    myReturnValue = GetWindowPartValue_Case550(SourceWindow, AssemblyID, PartID)
           Case 553
                    myReturnValue = GetWindowPartValue_Case553(SourceWindow, AssemblyID, PartID)
           Case 552
                    myReturnValue = GetWindowPartValue_Case552(SourceWindow, AssemblyID, PartID)
           Case 554
                    myReturnValue = GetWindowPartValue_Case554(SourceWindow, AssemblyID, PartID)
           Case 555
                    myReturnValue = GetWindowPartValue_Case555(SourceWindow, AssemblyID, PartID)
           Case 556
                    myReturnValue = GetWindowPartValue_Case556(SourceWindow, AssemblyID, PartID)
           ' 544 to 549 are six consecutive identifiers. Each one calls the helper with the same
           ' number, so PartID 547 calls GetWindowPartValue_Case547 and nothing else.
           Case 544
                    myReturnValue = GetWindowPartValue_Case544(SourceWindow, AssemblyID, PartID)
           Case 545
                    myReturnValue = GetWindowPartValue_Case545(SourceWindow, AssemblyID, PartID)
           Case 546
                    myReturnValue = GetWindowPartValue_Case546(SourceWindow, AssemblyID, PartID)
           Case 547
                    myReturnValue = GetWindowPartValue_Case547(SourceWindow, AssemblyID, PartID)
           Case 548
                    myReturnValue = GetWindowPartValue_Case548(SourceWindow, AssemblyID, PartID)
           Case 549
                    myReturnValue = GetWindowPartValue_Case549(SourceWindow, AssemblyID, PartID)
           Case 539
                    myReturnValue = GetWindowPartValue_Case539(SourceWindow, AssemblyID, PartID)
           Case 540
                    myReturnValue = GetWindowPartValue_Case540(SourceWindow, AssemblyID, PartID)
           Case 538
                    myReturnValue = GetWindowPartValue_Case538(SourceWindow, AssemblyID, PartID)
           ' 513 is written here among the 530s and 540s, away from 512 and 514. Together with 542
           ' and 543 below, every identifier from 538 to 543 has a branch except 541, which
           ' returns String.Empty.
           Case 513
                    myReturnValue = GetWindowPartValue_Case513(SourceWindow, AssemblyID, PartID)
           Case 542
                    myReturnValue = GetWindowPartValue_Case542(SourceWindow, AssemblyID, PartID)
           Case 543
                    myReturnValue = GetWindowPartValue_Case543(SourceWindow, AssemblyID, PartID)
           Case 533
                    myReturnValue = GetWindowPartValue_Case533(SourceWindow, AssemblyID, PartID)
           Case 536
                    myReturnValue = GetWindowPartValue_Case536(SourceWindow, AssemblyID, PartID)
           Case 535
                    myReturnValue = GetWindowPartValue_Case535(SourceWindow, AssemblyID, PartID)
           Case 537
                    myReturnValue = GetWindowPartValue_Case537(SourceWindow, AssemblyID, PartID)
           Case 534
                    myReturnValue = GetWindowPartValue_Case534(SourceWindow, AssemblyID, PartID)
           ' 446 is placed here, away from 441 to 445 and 447, which come later. All seven
           ' identifiers from 441 to 447 are therefore handled, in two places.
           Case 446
                    myReturnValue = GetWindowPartValue_Case446(SourceWindow, AssemblyID, PartID)
           Case 528
                    myReturnValue = GetWindowPartValue_Case528(SourceWindow, AssemblyID, PartID)
           Case 529
                    myReturnValue = GetWindowPartValue_Case529(SourceWindow, AssemblyID, PartID)
           ' 514 sits next to the 528 to 532 run and completes 512 to 514 together with 512 and
           ' 513. A change to one of these part numbers may need edits in more than one stretch of
           ' the list.
           Case 514
                    myReturnValue = GetWindowPartValue_Case514(SourceWindow, AssemblyID, PartID)
           Case 530
                    myReturnValue = GetWindowPartValue_Case530(SourceWindow, AssemblyID, PartID)
           Case 531
                    myReturnValue = GetWindowPartValue_Case531(SourceWindow, AssemblyID, PartID)
           Case 532
                    myReturnValue = GetWindowPartValue_Case532(SourceWindow, AssemblyID, PartID)
           Case 523
                    myReturnValue = GetWindowPartValue_Case523(SourceWindow, AssemblyID, PartID)
           Case 522
                    myReturnValue = GetWindowPartValue_Case522(SourceWindow, AssemblyID, PartID)
           Case 524
                    myReturnValue = GetWindowPartValue_Case524(SourceWindow, AssemblyID, PartID)
           Case 525
                    myReturnValue = GetWindowPartValue_Case525(SourceWindow, AssemblyID, PartID)
           Case 526
                    myReturnValue = GetWindowPartValue_Case526(SourceWindow, AssemblyID, PartID)
           Case 527
                    myReturnValue = GetWindowPartValue_Case527(SourceWindow, AssemblyID, PartID)
           ' 512, 516 to 518, and 520 to 521 are covered, but 515 and 519 are not. Those two
           ' identifiers fall through to String.Empty even though the numbers around them have
           ' helpers.
           Case 512
                    myReturnValue = GetWindowPartValue_Case512(SourceWindow, AssemblyID, PartID)
           Case 516
                    myReturnValue = GetWindowPartValue_Case516(SourceWindow, AssemblyID, PartID)
           Case 517
                    myReturnValue = GetWindowPartValue_Case517(SourceWindow, AssemblyID, PartID)
           Case 518
                    myReturnValue = GetWindowPartValue_Case518(SourceWindow, AssemblyID, PartID)
           Case 520
                    myReturnValue = GetWindowPartValue_Case520(SourceWindow, AssemblyID, PartID)
           Case 521
                    myReturnValue = GetWindowPartValue_Case521(SourceWindow, AssemblyID, PartID)
           Case 506
                    myReturnValue = GetWindowPartValue_Case506(SourceWindow, AssemblyID, PartID)
           Case 507
                    myReturnValue = GetWindowPartValue_Case507(SourceWindow, AssemblyID, PartID)
           Case 508
                    myReturnValue = GetWindowPartValue_Case508(SourceWindow, AssemblyID, PartID)
           Case 509
                    myReturnValue = GetWindowPartValue_Case509(SourceWindow, AssemblyID, PartID)
           Case 510
                    myReturnValue = GetWindowPartValue_Case510(SourceWindow, AssemblyID, PartID)
           Case 511
                    myReturnValue = GetWindowPartValue_Case511(SourceWindow, AssemblyID, PartID)
           ' Here 503, 499, 495, 501 and 492 are followed by 505, with 504 a few branches later.
           ' 493, 494, 496 to 498, 500 and 502 have no Case, so PartID 500 returns String.Empty.
           Case 503
                    myReturnValue = GetWindowPartValue_Case503(SourceWindow, AssemblyID, PartID)
           Case 499
                    myReturnValue = GetWindowPartValue_Case499(SourceWindow, AssemblyID, PartID)
           Case 495
                    myReturnValue = GetWindowPartValue_Case495(SourceWindow, AssemblyID, PartID)
           Case 501
                    myReturnValue = GetWindowPartValue_Case501(SourceWindow, AssemblyID, PartID)
           Case 492
                    myReturnValue = GetWindowPartValue_Case492(SourceWindow, AssemblyID, PartID)
           Case 505
                    myReturnValue = GetWindowPartValue_Case505(SourceWindow, AssemblyID, PartID)
           ' 486 and 488 to 491 are handled here and 487 just after, so combined with 492 above,
           ' every identifier from 481 to 492 reaches a helper.
           Case 486
                    myReturnValue = GetWindowPartValue_Case486(SourceWindow, AssemblyID, PartID)
           Case 488
                    myReturnValue = GetWindowPartValue_Case488(SourceWindow, AssemblyID, PartID)
           Case 489
                    myReturnValue = GetWindowPartValue_Case489(SourceWindow, AssemblyID, PartID)
           Case 490
                    myReturnValue = GetWindowPartValue_Case490(SourceWindow, AssemblyID, PartID)
           Case 491
                    myReturnValue = GetWindowPartValue_Case491(SourceWindow, AssemblyID, PartID)
           Case 504
                    myReturnValue = GetWindowPartValue_Case504(SourceWindow, AssemblyID, PartID)
           ' 481 to 485 are written as 481, 483, 482, 485, 484, followed by 487. Each Case is one
           ' constant, so this order picks the same helper as sorted order would.
           Case 481
                    myReturnValue = GetWindowPartValue_Case481(SourceWindow, AssemblyID, PartID)
           Case 483
                    myReturnValue = GetWindowPartValue_Case483(SourceWindow, AssemblyID, PartID)
           Case 482
                    myReturnValue = GetWindowPartValue_Case482(SourceWindow, AssemblyID, PartID)
           Case 485
                    myReturnValue = GetWindowPartValue_Case485(SourceWindow, AssemblyID, PartID)
           Case 484
                    myReturnValue = GetWindowPartValue_Case484(SourceWindow, AssemblyID, PartID)
           Case 487
                    myReturnValue = GetWindowPartValue_Case487(SourceWindow, AssemblyID, PartID)
           ' 474 and 476 to 480 are handled, and 475 has no Case. PartID 475 therefore leaves the
           ' Select unmatched and gets String.Empty.
           Case 474
                    myReturnValue = GetWindowPartValue_Case474(SourceWindow, AssemblyID, PartID)
           Case 477
                    myReturnValue = GetWindowPartValue_Case477(SourceWindow, AssemblyID, PartID)
           Case 476
                    myReturnValue = GetWindowPartValue_Case476(SourceWindow, AssemblyID, PartID)
           Case 478
                    myReturnValue = GetWindowPartValue_Case478(SourceWindow, AssemblyID, PartID)
           Case 479
                    myReturnValue = GetWindowPartValue_Case479(SourceWindow, AssemblyID, PartID)
           Case 480
                    myReturnValue = GetWindowPartValue_Case480(SourceWindow, AssemblyID, PartID)
           ' 468 to 473 are all present, with 473 written before 472. 464 and 465 fall between
           ' this group and the 460 to 463 and 466 to 467 group, and they have no branch.
           Case 468
                    myReturnValue = GetWindowPartValue_Case468(SourceWindow, AssemblyID, PartID)
           Case 469
                    myReturnValue = GetWindowPartValue_Case469(SourceWindow, AssemblyID, PartID)
           Case 470
                    myReturnValue = GetWindowPartValue_Case470(SourceWindow, AssemblyID, PartID)
           Case 471
                    myReturnValue = GetWindowPartValue_Case471(SourceWindow, AssemblyID, PartID)
           Case 473
                    myReturnValue = GetWindowPartValue_Case473(SourceWindow, AssemblyID, PartID)
           Case 472
                    myReturnValue = GetWindowPartValue_Case472(SourceWindow, AssemblyID, PartID)
           Case 460
                    myReturnValue = GetWindowPartValue_Case460(SourceWindow, AssemblyID, PartID)
           Case 461
                    myReturnValue = GetWindowPartValue_Case461(SourceWindow, AssemblyID, PartID)
           Case 462
                    myReturnValue = GetWindowPartValue_Case462(SourceWindow, AssemblyID, PartID)
           Case 463
                    myReturnValue = GetWindowPartValue_Case463(SourceWindow, AssemblyID, PartID)
           Case 466
                    myReturnValue = GetWindowPartValue_Case466(SourceWindow, AssemblyID, PartID)
           Case 467
                    myReturnValue = GetWindowPartValue_Case467(SourceWindow, AssemblyID, PartID)
           ' These two runs cover every identifier from 448 to 459, written out of order as 456,
           ' 452, 453, 457 to 459, 449, 450, 448, 451, 455, 454. For example, PartID 451 still
           ' reaches GetWindowPartValue_Case451.
           Case 456
                    myReturnValue = GetWindowPartValue_Case456(SourceWindow, AssemblyID, PartID)
           Case 452
                    myReturnValue = GetWindowPartValue_Case452(SourceWindow, AssemblyID, PartID)
           Case 453
                    myReturnValue = GetWindowPartValue_Case453(SourceWindow, AssemblyID, PartID)
           Case 457
                    myReturnValue = GetWindowPartValue_Case457(SourceWindow, AssemblyID, PartID)
           Case 458
                    myReturnValue = GetWindowPartValue_Case458(SourceWindow, AssemblyID, PartID)
           Case 459
                    myReturnValue = GetWindowPartValue_Case459(SourceWindow, AssemblyID, PartID)
           Case 449
                    myReturnValue = GetWindowPartValue_Case449(SourceWindow, AssemblyID, PartID)
           Case 450
                    myReturnValue = GetWindowPartValue_Case450(SourceWindow, AssemblyID, PartID)
           Case 448
                    myReturnValue = GetWindowPartValue_Case448(SourceWindow, AssemblyID, PartID)
           Case 451
                    myReturnValue = GetWindowPartValue_Case451(SourceWindow, AssemblyID, PartID)
           Case 455
                    myReturnValue = GetWindowPartValue_Case455(SourceWindow, AssemblyID, PartID)
           Case 454
                    myReturnValue = GetWindowPartValue_Case454(SourceWindow, AssemblyID, PartID)
           Case 441
                    myReturnValue = GetWindowPartValue_Case441(SourceWindow, AssemblyID, PartID)
           Case 442
                    myReturnValue = GetWindowPartValue_Case442(SourceWindow, AssemblyID, PartID)
           Case 443
                    myReturnValue = GetWindowPartValue_Case443(SourceWindow, AssemblyID, PartID)
           Case 444
                    myReturnValue = GetWindowPartValue_Case444(SourceWindow, AssemblyID, PartID)
           Case 445
                    myReturnValue = GetWindowPartValue_Case445(SourceWindow, AssemblyID, PartID)
           Case 447
                    myReturnValue = GetWindowPartValue_Case447(SourceWindow, AssemblyID, PartID)
           ' 435 and 438 are followed by 409 and 410, which sit numerically with the 400 to 418
           ' groups further down. 437 is not written anywhere, so it returns String.Empty.
           Case 435
                    myReturnValue = GetWindowPartValue_Case435(SourceWindow, AssemblyID, PartID)
           Case 438
                    myReturnValue = GetWindowPartValue_Case438(SourceWindow, AssemblyID, PartID)
           Case 409
                    myReturnValue = GetWindowPartValue_Case409(SourceWindow, AssemblyID, PartID)
           Case 410
                    myReturnValue = GetWindowPartValue_Case410(SourceWindow, AssemblyID, PartID)
           Case 439
                    myReturnValue = GetWindowPartValue_Case439(SourceWindow, AssemblyID, PartID)
           Case 440
                    myReturnValue = GetWindowPartValue_Case440(SourceWindow, AssemblyID, PartID)
           ' 429 to 436 are all covered, with 429, 432, 431, 433, 436 and 434 here and 430 and 435
           ' elsewhere. PartID 430 matches only a few branches later.
           Case 429
                    myReturnValue = GetWindowPartValue_Case429(SourceWindow, AssemblyID, PartID)
           Case 432
                    myReturnValue = GetWindowPartValue_Case432(SourceWindow, AssemblyID, PartID)
           Case 431
                    myReturnValue = GetWindowPartValue_Case431(SourceWindow, AssemblyID, PartID)
           Case 433
                    myReturnValue = GetWindowPartValue_Case433(SourceWindow, AssemblyID, PartID)
           Case 436
                    myReturnValue = GetWindowPartValue_Case436(SourceWindow, AssemblyID, PartID)
           Case 434
                    myReturnValue = GetWindowPartValue_Case434(SourceWindow, AssemblyID, PartID)
           Case 427
                    myReturnValue = GetWindowPartValue_Case427(SourceWindow, AssemblyID, PartID)
           Case 425
                    myReturnValue = GetWindowPartValue_Case425(SourceWindow, AssemblyID, PartID)
           Case 426
                    myReturnValue = GetWindowPartValue_Case426(SourceWindow, AssemblyID, PartID)
           ' 403 is written among the 420s. Together with 404 to 408 below, every identifier from
           ' 403 to 408 has a branch.
           Case 403
                    myReturnValue = GetWindowPartValue_Case403(SourceWindow, AssemblyID, PartID)
           Case 428
                    myReturnValue = GetWindowPartValue_Case428(SourceWindow, AssemblyID, PartID)
           Case 430
                    myReturnValue = GetWindowPartValue_Case430(SourceWindow, AssemblyID, PartID)
           ' 421 to 428 are all present across this group and the one above. 419 and 420 have no
           ' Case, so either one returns String.Empty.
           Case 421
                    myReturnValue = GetWindowPartValue_Case421(SourceWindow, AssemblyID, PartID)
           Case 423
                    myReturnValue = GetWindowPartValue_Case423(SourceWindow, AssemblyID, PartID)
           Case 424
                    myReturnValue = GetWindowPartValue_Case424(SourceWindow, AssemblyID, PartID)
           Case 422
                    myReturnValue = GetWindowPartValue_Case422(SourceWindow, AssemblyID, PartID)
           Case 414
                    myReturnValue = GetWindowPartValue_Case414(SourceWindow, AssemblyID, PartID)
           Case 411
                    myReturnValue = GetWindowPartValue_Case411(SourceWindow, AssemblyID, PartID)
           Case 415
                    myReturnValue = GetWindowPartValue_Case415(SourceWindow, AssemblyID, PartID)
           Case 416
                    myReturnValue = GetWindowPartValue_Case416(SourceWindow, AssemblyID, PartID)
           Case 417
                    myReturnValue = GetWindowPartValue_Case417(SourceWindow, AssemblyID, PartID)
           Case 418
                    myReturnValue = GetWindowPartValue_Case418(SourceWindow, AssemblyID, PartID)
           ' 404 to 408 are written as 404, 407, 406, 405, 408, then 412. With 409 to 411 and 414
           ' to 418, every identifier from 403 to 418 has a branch except 413.
           Case 404
                    myReturnValue = GetWindowPartValue_Case404(SourceWindow, AssemblyID, PartID)
           Case 407
                    myReturnValue = GetWindowPartValue_Case407(SourceWindow, AssemblyID, PartID)
           Case 406
                    myReturnValue = GetWindowPartValue_Case406(SourceWindow, AssemblyID, PartID)
           Case 405
                    myReturnValue = GetWindowPartValue_Case405(SourceWindow, AssemblyID, PartID)
           Case 408
                    myReturnValue = GetWindowPartValue_Case408(SourceWindow, AssemblyID, PartID)
           Case 412
                    myReturnValue = GetWindowPartValue_Case412(SourceWindow, AssemblyID, PartID)
           ' 397 to 402 are complete, with 399 written before 398. PartID 398 still calls
           ' GetWindowPartValue_Case398, because only equality with the constant decides the
           ' match.
           Case 397
                    myReturnValue = GetWindowPartValue_Case397(SourceWindow, AssemblyID, PartID)
           Case 399
                    myReturnValue = GetWindowPartValue_Case399(SourceWindow, AssemblyID, PartID)
           Case 398
                    myReturnValue = GetWindowPartValue_Case398(SourceWindow, AssemblyID, PartID)
           Case 400
                    myReturnValue = GetWindowPartValue_Case400(SourceWindow, AssemblyID, PartID)
           Case 401
                    myReturnValue = GetWindowPartValue_Case401(SourceWindow, AssemblyID, PartID)
           Case 402
                    myReturnValue = GetWindowPartValue_Case402(SourceWindow, AssemblyID, PartID)
           ' 380 comes before the 392 to 396 run. 378 and 379 are not written anywhere, so they
           ' fall through to String.Empty.
           Case 380
                    myReturnValue = GetWindowPartValue_Case380(SourceWindow, AssemblyID, PartID)
           Case 392
                    myReturnValue = GetWindowPartValue_Case392(SourceWindow, AssemblyID, PartID)
           Case 393
                    myReturnValue = GetWindowPartValue_Case393(SourceWindow, AssemblyID, PartID)
           Case 394
                    myReturnValue = GetWindowPartValue_Case394(SourceWindow, AssemblyID, PartID)
           Case 395
                    myReturnValue = GetWindowPartValue_Case395(SourceWindow, AssemblyID, PartID)
           Case 396
                    myReturnValue = GetWindowPartValue_Case396(SourceWindow, AssemblyID, PartID)
           ' Together with 385, 386, 390 and 391 nearby, every identifier from 385 to 396 reaches
           ' the helper with the same number.
           Case 387
                    myReturnValue = GetWindowPartValue_Case387(SourceWindow, AssemblyID, PartID)
           Case 388
                    myReturnValue = GetWindowPartValue_Case388(SourceWindow, AssemblyID, PartID)
           Case 389
                    myReturnValue = GetWindowPartValue_Case389(SourceWindow, AssemblyID, PartID)
           Case 385
                    myReturnValue = GetWindowPartValue_Case385(SourceWindow, AssemblyID, PartID)
           Case 390
                    myReturnValue = GetWindowPartValue_Case390(SourceWindow, AssemblyID, PartID)
           Case 391
                    myReturnValue = GetWindowPartValue_Case391(SourceWindow, AssemblyID, PartID)
           ' 377 and 381 to 384 come here, then 386. With 380 above, every identifier from 380 to
           ' 396 has a branch.
           Case 377
                    myReturnValue = GetWindowPartValue_Case377(SourceWindow, AssemblyID, PartID)
           Case 381
                    myReturnValue = GetWindowPartValue_Case381(SourceWindow, AssemblyID, PartID)
           Case 382
                    myReturnValue = GetWindowPartValue_Case382(SourceWindow, AssemblyID, PartID)
           Case 383
                    myReturnValue = GetWindowPartValue_Case383(SourceWindow, AssemblyID, PartID)
           Case 384
                    myReturnValue = GetWindowPartValue_Case384(SourceWindow, AssemblyID, PartID)
           Case 386
                    myReturnValue = GetWindowPartValue_Case386(SourceWindow, AssemblyID, PartID)
           ' 371 to 373 and 376 here, plus 374 and 375 much earlier, cover all of 371 to 376, and
           ' 377 follows just above.
           Case 371
                    myReturnValue = GetWindowPartValue_Case371(SourceWindow, AssemblyID, PartID)
           Case 372
                    myReturnValue = GetWindowPartValue_Case372(SourceWindow, AssemblyID, PartID)
           Case 373
                    myReturnValue = GetWindowPartValue_Case373(SourceWindow, AssemblyID, PartID)
           Case 376
                    myReturnValue = GetWindowPartValue_Case376(SourceWindow, AssemblyID, PartID)
           ' 355, 354 and 349 start a mixed run. 346, 350 and 352 have no Case anywhere, so PartID
           ' 350 returns String.Empty while 349 and 351 reach their helpers.
           Case 355
                    myReturnValue = GetWindowPartValue_Case355(SourceWindow, AssemblyID, PartID)
           Case 354
                    myReturnValue = GetWindowPartValue_Case354(SourceWindow, AssemblyID, PartID)
           Case 349
                    myReturnValue = GetWindowPartValue_Case349(SourceWindow, AssemblyID, PartID)
           Case 362
                    myReturnValue = GetWindowPartValue_Case362(SourceWindow, AssemblyID, PartID)
           Case 363
                    myReturnValue = GetWindowPartValue_Case363(SourceWindow, AssemblyID, PartID)
           Case 364
                    myReturnValue = GetWindowPartValue_Case364(SourceWindow, AssemblyID, PartID)
           Case 356
                    myReturnValue = GetWindowPartValue_Case356(SourceWindow, AssemblyID, PartID)
           Case 358
                    myReturnValue = GetWindowPartValue_Case358(SourceWindow, AssemblyID, PartID)
           Case 359
                    myReturnValue = GetWindowPartValue_Case359(SourceWindow, AssemblyID, PartID)
           Case 360
                    myReturnValue = GetWindowPartValue_Case360(SourceWindow, AssemblyID, PartID)
           Case 357
                    myReturnValue = GetWindowPartValue_Case357(SourceWindow, AssemblyID, PartID)
           Case 361
                    myReturnValue = GetWindowPartValue_Case361(SourceWindow, AssemblyID, PartID)
           Case 345
                    myReturnValue = GetWindowPartValue_Case345(SourceWindow, AssemblyID, PartID)
           Case 347
                    myReturnValue = GetWindowPartValue_Case347(SourceWindow, AssemblyID, PartID)
           Case 348
                    myReturnValue = GetWindowPartValue_Case348(SourceWindow, AssemblyID, PartID)
           Case 351
                    myReturnValue = GetWindowPartValue_Case351(SourceWindow, AssemblyID, PartID)
           Case 353
                    myReturnValue = GetWindowPartValue_Case353(SourceWindow, AssemblyID, PartID)
           ' 339 and 341 to 344 are handled. 338 and 340 are absent and fall through, while 337 is
           ' matched further down among the 280s and 300s.
           Case 339
                    myReturnValue = GetWindowPartValue_Case339(SourceWindow, AssemblyID, PartID)
           Case 341
                    myReturnValue = GetWindowPartValue_Case341(SourceWindow, AssemblyID, PartID)
           Case 342
                    myReturnValue = GetWindowPartValue_Case342(SourceWindow, AssemblyID, PartID)
           Case 343
                    myReturnValue = GetWindowPartValue_Case343(SourceWindow, AssemblyID, PartID)
           Case 344
                    myReturnValue = GetWindowPartValue_Case344(SourceWindow, AssemblyID, PartID)
           ' From here the 280s, 290s and 300s are heavily interleaved. 289 is absent, so
           ' GetPartValue(window, a, 289) returns String.Empty, while 288 and 290 on either side
           ' reach their helpers.
           Case 288
                    myReturnValue = GetWindowPartValue_Case288(SourceWindow, AssemblyID, PartID)
           Case 290
                    myReturnValue = GetWindowPartValue_Case290(SourceWindow, AssemblyID, PartID)
           Case 282
                    myReturnValue = GetWindowPartValue_Case282(SourceWindow, AssemblyID, PartID)
           Case 283
                    myReturnValue = GetWindowPartValue_Case283(SourceWindow, AssemblyID, PartID)
           Case 337
                    myReturnValue = GetWindowPartValue_Case337(SourceWindow, AssemblyID, PartID)
           Case 317
                    myReturnValue = GetWindowPartValue_Case317(SourceWindow, AssemblyID, PartID)
           Case 286
                    myReturnValue = GetWindowPartValue_Case286(SourceWindow, AssemblyID, PartID)
           Case 298
                    myReturnValue = GetWindowPartValue_Case298(SourceWindow, AssemblyID, PartID)
           Case 285
                    myReturnValue = GetWindowPartValue_Case285(SourceWindow, AssemblyID, PartID)
           Case 295
                    myReturnValue = GetWindowPartValue_Case295(SourceWindow, AssemblyID, PartID)
           Case 296
                    myReturnValue = GetWindowPartValue_Case296(SourceWindow, AssemblyID, PartID)
           Case 299
                    myReturnValue = GetWindowPartValue_Case299(SourceWindow, AssemblyID, PartID)
           Case 315
                    myReturnValue = GetWindowPartValue_Case315(SourceWindow, AssemblyID, PartID)
           Case 316
                    myReturnValue = GetWindowPartValue_Case316(SourceWindow, AssemblyID, PartID)
           Case 312
                    myReturnValue = GetWindowPartValue_Case312(SourceWindow, AssemblyID, PartID)
           Case 301
                    myReturnValue = GetWindowPartValue_Case301(SourceWindow, AssemblyID, PartID)
           Case 300
                    myReturnValue = GetWindowPartValue_Case300(SourceWindow, AssemblyID, PartID)
           Case 294
                    myReturnValue = GetWindowPartValue_Case294(SourceWindow, AssemblyID, PartID)
           Case 308
                    myReturnValue = GetWindowPartValue_Case308(SourceWindow, AssemblyID, PartID)
           Case 287
                    myReturnValue = GetWindowPartValue_Case287(SourceWindow, AssemblyID, PartID)
           Case 291
                    myReturnValue = GetWindowPartValue_Case291(SourceWindow, AssemblyID, PartID)
           Case 281
                    myReturnValue = GetWindowPartValue_Case281(SourceWindow, AssemblyID, PartID)
           Case 303
                    myReturnValue = GetWindowPartValue_Case303(SourceWindow, AssemblyID, PartID)
           Case 302
                    myReturnValue = GetWindowPartValue_Case302(SourceWindow, AssemblyID, PartID)
           ' 98 is written between 302 and 324, far from 95 to 110. It is matched like any other
           ' constant: PartID 98 calls GetWindowPartValue_Case98 with the same three arguments.
           Case 98
                    myReturnValue = GetWindowPartValue_Case98(SourceWindow, AssemblyID, PartID)
           Case 324
                    myReturnValue = GetWindowPartValue_Case324(SourceWindow, AssemblyID, PartID)
           Case 297
                    myReturnValue = GetWindowPartValue_Case297(SourceWindow, AssemblyID, PartID)
           ' 23, 45 and 9 sit here, away from the small-number groups at the start and end of the
           ' Select. Each one is still matched, so PartID 9 reaches its helper even though 7 and
           ' 10 are handled near the top.
           Case 23
                    myReturnValue = GetWindowPartValue_Case23(SourceWindow, AssemblyID, PartID)
           Case 45
                    myReturnValue = GetWindowPartValue_Case45(SourceWindow, AssemblyID, PartID)
           Case 9
                    myReturnValue = GetWindowPartValue_Case9(SourceWindow, AssemblyID, PartID)
           Case 105
                    myReturnValue = GetWindowPartValue_Case105(SourceWindow, AssemblyID, PartID)
           Case 137
                    myReturnValue = GetWindowPartValue_Case137(SourceWindow, AssemblyID, PartID)
           Case 77
                    myReturnValue = GetWindowPartValue_Case77(SourceWindow, AssemblyID, PartID)
           ' 333 to 335 here and 330 to 332 a few branches later cover 330 to 335. 336 has no
           ' Case, so it returns String.Empty.
           Case 333
                    myReturnValue = GetWindowPartValue_Case333(SourceWindow, AssemblyID, PartID)
           Case 334
                    myReturnValue = GetWindowPartValue_Case334(SourceWindow, AssemblyID, PartID)
           Case 335
                    myReturnValue = GetWindowPartValue_Case335(SourceWindow, AssemblyID, PartID)
           Case 241
                    myReturnValue = GetWindowPartValue_Case241(SourceWindow, AssemblyID, PartID)
           Case 78
                    myReturnValue = GetWindowPartValue_Case78(SourceWindow, AssemblyID, PartID)
           Case 138
                    myReturnValue = GetWindowPartValue_Case138(SourceWindow, AssemblyID, PartID)
           Case 280
                    myReturnValue = GetWindowPartValue_Case280(SourceWindow, AssemblyID, PartID)
           Case 326
                    myReturnValue = GetWindowPartValue_Case326(SourceWindow, AssemblyID, PartID)
           Case 327
                    myReturnValue = GetWindowPartValue_Case327(SourceWindow, AssemblyID, PartID)
           Case 330
                    myReturnValue = GetWindowPartValue_Case330(SourceWindow, AssemblyID, PartID)
           Case 331
                    myReturnValue = GetWindowPartValue_Case331(SourceWindow, AssemblyID, PartID)
           Case 332
                    myReturnValue = GetWindowPartValue_Case332(SourceWindow, AssemblyID, PartID)
           ' 274, 275 and 277 to 279 are handled, and 276 is absent. 280 appears a few branches
           ' above, so 276 is the only identifier from 274 to 280 without a helper.
           Case 274
                    myReturnValue = GetWindowPartValue_Case274(SourceWindow, AssemblyID, PartID)
           Case 275
                    myReturnValue = GetWindowPartValue_Case275(SourceWindow, AssemblyID, PartID)
           Case 277
                    myReturnValue = GetWindowPartValue_Case277(SourceWindow, AssemblyID, PartID)
           Case 278
                    myReturnValue = GetWindowPartValue_Case278(SourceWindow, AssemblyID, PartID)
           Case 279
                    myReturnValue = GetWindowPartValue_Case279(SourceWindow, AssemblyID, PartID)
           ' Together with the 262 to 267 group below, these branches cover every identifier from
           ' 262 to 273.
           Case 268
                    myReturnValue = GetWindowPartValue_Case268(SourceWindow, AssemblyID, PartID)
           Case 269
                    myReturnValue = GetWindowPartValue_Case269(SourceWindow, AssemblyID, PartID)
           Case 270
                    myReturnValue = GetWindowPartValue_Case270(SourceWindow, AssemblyID, PartID)
           Case 271
                    myReturnValue = GetWindowPartValue_Case271(SourceWindow, AssemblyID, PartID)
           Case 272
                    myReturnValue = GetWindowPartValue_Case272(SourceWindow, AssemblyID, PartID)
           Case 273
                    myReturnValue = GetWindowPartValue_Case273(SourceWindow, AssemblyID, PartID)
           Case 262
                    myReturnValue = GetWindowPartValue_Case262(SourceWindow, AssemblyID, PartID)
           Case 263
                    myReturnValue = GetWindowPartValue_Case263(SourceWindow, AssemblyID, PartID)
           Case 264
                    myReturnValue = GetWindowPartValue_Case264(SourceWindow, AssemblyID, PartID)
           Case 265
                    myReturnValue = GetWindowPartValue_Case265(SourceWindow, AssemblyID, PartID)
           Case 266
                    myReturnValue = GetWindowPartValue_Case266(SourceWindow, AssemblyID, PartID)
           Case 267
                    myReturnValue = GetWindowPartValue_Case267(SourceWindow, AssemblyID, PartID)
           ' 252 to 254 and 259 to 261 are covered. 255 to 258 are not, so a request for 256
           ' returns String.Empty.
           Case 252
                    myReturnValue = GetWindowPartValue_Case252(SourceWindow, AssemblyID, PartID)
           Case 253
                    myReturnValue = GetWindowPartValue_Case253(SourceWindow, AssemblyID, PartID)
           Case 254
                    myReturnValue = GetWindowPartValue_Case254(SourceWindow, AssemblyID, PartID)
           Case 259
                    myReturnValue = GetWindowPartValue_Case259(SourceWindow, AssemblyID, PartID)
           Case 260
                    myReturnValue = GetWindowPartValue_Case260(SourceWindow, AssemblyID, PartID)
           Case 261
                    myReturnValue = GetWindowPartValue_Case261(SourceWindow, AssemblyID, PartID)
           ' 242 to 244 and 249 to 251, with 241 written earlier. 245 to 248 are absent and fall
           ' through.
           Case 242
                    myReturnValue = GetWindowPartValue_Case242(SourceWindow, AssemblyID, PartID)
           Case 243
                    myReturnValue = GetWindowPartValue_Case243(SourceWindow, AssemblyID, PartID)
           Case 244
                    myReturnValue = GetWindowPartValue_Case244(SourceWindow, AssemblyID, PartID)
           Case 249
                    myReturnValue = GetWindowPartValue_Case249(SourceWindow, AssemblyID, PartID)
           Case 250
                    myReturnValue = GetWindowPartValue_Case250(SourceWindow, AssemblyID, PartID)
           Case 251
                    myReturnValue = GetWindowPartValue_Case251(SourceWindow, AssemblyID, PartID)
           ' 214 to 217 are handled, and the next Case values are 236 and 237. No identifier from
           ' 218 to 235 has a branch, so each of those returns String.Empty.
           Case 214
                    myReturnValue = GetWindowPartValue_Case214(SourceWindow, AssemblyID, PartID)
           Case 215
                    myReturnValue = GetWindowPartValue_Case215(SourceWindow, AssemblyID, PartID)
           Case 216
                    myReturnValue = GetWindowPartValue_Case216(SourceWindow, AssemblyID, PartID)
           Case 217
                    myReturnValue = GetWindowPartValue_Case217(SourceWindow, AssemblyID, PartID)
           Case 236
                    myReturnValue = GetWindowPartValue_Case236(SourceWindow, AssemblyID, PartID)
           Case 237
                    myReturnValue = GetWindowPartValue_Case237(SourceWindow, AssemblyID, PartID)
           ' 203, 205, 207 and 210 are handled. 204, 206, 208 and 209 are not, so every other
           ' number in this range gives an empty result.
           Case 203
                    myReturnValue = GetWindowPartValue_Case203(SourceWindow, AssemblyID, PartID)
           Case 205
                    myReturnValue = GetWindowPartValue_Case205(SourceWindow, AssemblyID, PartID)
           Case 207
                    myReturnValue = GetWindowPartValue_Case207(SourceWindow, AssemblyID, PartID)
           Case 210
                    myReturnValue = GetWindowPartValue_Case210(SourceWindow, AssemblyID, PartID)
           Case 188
                    myReturnValue = GetWindowPartValue_Case188(SourceWindow, AssemblyID, PartID)
           Case 192
                    myReturnValue = GetWindowPartValue_Case192(SourceWindow, AssemblyID, PartID)
           Case 193
                    myReturnValue = GetWindowPartValue_Case193(SourceWindow, AssemblyID, PartID)
           Case 194
                    myReturnValue = GetWindowPartValue_Case194(SourceWindow, AssemblyID, PartID)
           Case 198
                    myReturnValue = GetWindowPartValue_Case198(SourceWindow, AssemblyID, PartID)
           Case 156
                    myReturnValue = GetWindowPartValue_Case156(SourceWindow, AssemblyID, PartID)
           Case 158
                    myReturnValue = GetWindowPartValue_Case158(SourceWindow, AssemblyID, PartID)
           Case 179
                    myReturnValue = GetWindowPartValue_Case179(SourceWindow, AssemblyID, PartID)
           Case 182
                    myReturnValue = GetWindowPartValue_Case182(SourceWindow, AssemblyID, PartID)
           Case 184
                    myReturnValue = GetWindowPartValue_Case184(SourceWindow, AssemblyID, PartID)
           Case 187
                    myReturnValue = GetWindowPartValue_Case187(SourceWindow, AssemblyID, PartID)
           Case 142
                    myReturnValue = GetWindowPartValue_Case142(SourceWindow, AssemblyID, PartID)
           Case 143
                    myReturnValue = GetWindowPartValue_Case143(SourceWindow, AssemblyID, PartID)
           Case 144
                    myReturnValue = GetWindowPartValue_Case144(SourceWindow, AssemblyID, PartID)
           Case 148
                    myReturnValue = GetWindowPartValue_Case148(SourceWindow, AssemblyID, PartID)
           Case 150
                    myReturnValue = GetWindowPartValue_Case150(SourceWindow, AssemblyID, PartID)
           Case 155
                    myReturnValue = GetWindowPartValue_Case155(SourceWindow, AssemblyID, PartID)
           Case 111
                    myReturnValue = GetWindowPartValue_Case111(SourceWindow, AssemblyID, PartID)
           Case 115
                    myReturnValue = GetWindowPartValue_Case115(SourceWindow, AssemblyID, PartID)
           Case 128
                    myReturnValue = GetWindowPartValue_Case128(SourceWindow, AssemblyID, PartID)
           Case 129
                    myReturnValue = GetWindowPartValue_Case129(SourceWindow, AssemblyID, PartID)
           Case 133
                    myReturnValue = GetWindowPartValue_Case133(SourceWindow, AssemblyID, PartID)
           Case 141
                    myReturnValue = GetWindowPartValue_Case141(SourceWindow, AssemblyID, PartID)
           ' 95, 96, 100 and 108 to 110 come here, with 98 and 105 written earlier. 97, 99 and 101
           ' to 104 have no Case.
           Case 95
                    myReturnValue = GetWindowPartValue_Case95(SourceWindow, AssemblyID, PartID)
           Case 96
                    myReturnValue = GetWindowPartValue_Case96(SourceWindow, AssemblyID, PartID)
           Case 100
                    myReturnValue = GetWindowPartValue_Case100(SourceWindow, AssemblyID, PartID)
           Case 108
                    myReturnValue = GetWindowPartValue_Case108(SourceWindow, AssemblyID, PartID)
           Case 109
                    myReturnValue = GetWindowPartValue_Case109(SourceWindow, AssemblyID, PartID)
           Case 110
                    myReturnValue = GetWindowPartValue_Case110(SourceWindow, AssemblyID, PartID)
           Case 79
                    myReturnValue = GetWindowPartValue_Case79(SourceWindow, AssemblyID, PartID)
           Case 85
                    myReturnValue = GetWindowPartValue_Case85(SourceWindow, AssemblyID, PartID)
           Case 87
                    myReturnValue = GetWindowPartValue_Case87(SourceWindow, AssemblyID, PartID)
           Case 88
                    myReturnValue = GetWindowPartValue_Case88(SourceWindow, AssemblyID, PartID)
           Case 89
                    myReturnValue = GetWindowPartValue_Case89(SourceWindow, AssemblyID, PartID)
           Case 94
                    myReturnValue = GetWindowPartValue_Case94(SourceWindow, AssemblyID, PartID)
           Case 65
                    myReturnValue = GetWindowPartValue_Case65(SourceWindow, AssemblyID, PartID)
           Case 66
                    myReturnValue = GetWindowPartValue_Case66(SourceWindow, AssemblyID, PartID)
           Case 68
                    myReturnValue = GetWindowPartValue_Case68(SourceWindow, AssemblyID, PartID)
           Case 71
                    myReturnValue = GetWindowPartValue_Case71(SourceWindow, AssemblyID, PartID)
           Case 75
                    myReturnValue = GetWindowPartValue_Case75(SourceWindow, AssemblyID, PartID)
           Case 76
                    myReturnValue = GetWindowPartValue_Case76(SourceWindow, AssemblyID, PartID)
           ' 54, 56 to 58, 60 and 61 are handled. 55 and 59 are absent, so GetPartValue(window, a,
           ' 55) returns String.Empty.
           Case 54
                    myReturnValue = GetWindowPartValue_Case54(SourceWindow, AssemblyID, PartID)
           Case 56
                    myReturnValue = GetWindowPartValue_Case56(SourceWindow, AssemblyID, PartID)
           Case 57
                    myReturnValue = GetWindowPartValue_Case57(SourceWindow, AssemblyID, PartID)
           Case 58
                    myReturnValue = GetWindowPartValue_Case58(SourceWindow, AssemblyID, PartID)
           Case 60
                    myReturnValue = GetWindowPartValue_Case60(SourceWindow, AssemblyID, PartID)
           Case 61
                    myReturnValue = GetWindowPartValue_Case61(SourceWindow, AssemblyID, PartID)
           Case 48
                    myReturnValue = GetWindowPartValue_Case48(SourceWindow, AssemblyID, PartID)
           Case 49
                    myReturnValue = GetWindowPartValue_Case49(SourceWindow, AssemblyID, PartID)
           Case 50
                    myReturnValue = GetWindowPartValue_Case50(SourceWindow, AssemblyID, PartID)
           Case 51
                    myReturnValue = GetWindowPartValue_Case51(SourceWindow, AssemblyID, PartID)
           Case 52
                    myReturnValue = GetWindowPartValue_Case52(SourceWindow, AssemblyID, PartID)
           Case 53
                    myReturnValue = GetWindowPartValue_Case53(SourceWindow, AssemblyID, PartID)
           ' 40, 42 to 44, 46 and 47 come here, and 45 was written earlier. 41 has no Case and
           ' falls through.
           Case 40
                    myReturnValue = GetWindowPartValue_Case40(SourceWindow, AssemblyID, PartID)
           Case 42
                    myReturnValue = GetWindowPartValue_Case42(SourceWindow, AssemblyID, PartID)
           Case 43
                    myReturnValue = GetWindowPartValue_Case43(SourceWindow, AssemblyID, PartID)
           Case 44
                    myReturnValue = GetWindowPartValue_Case44(SourceWindow, AssemblyID, PartID)
           Case 46
                    myReturnValue = GetWindowPartValue_Case46(SourceWindow, AssemblyID, PartID)
           Case 47
                    myReturnValue = GetWindowPartValue_Case47(SourceWindow, AssemblyID, PartID)
           ' 32 to 35, 38 and 39 are covered. 36 and 37 are absent, so those identifiers return
           ' String.Empty.
           Case 32
                    myReturnValue = GetWindowPartValue_Case32(SourceWindow, AssemblyID, PartID)
           Case 33
                    myReturnValue = GetWindowPartValue_Case33(SourceWindow, AssemblyID, PartID)
           Case 34
                    myReturnValue = GetWindowPartValue_Case34(SourceWindow, AssemblyID, PartID)
           Case 35
                    myReturnValue = GetWindowPartValue_Case35(SourceWindow, AssemblyID, PartID)
           Case 38
                    myReturnValue = GetWindowPartValue_Case38(SourceWindow, AssemblyID, PartID)
           Case 39
                    myReturnValue = GetWindowPartValue_Case39(SourceWindow, AssemblyID, PartID)
           ' 19, 22 and 28 to 31 end the list, and 23 was written earlier. 20, 21 and 24 to 27
           ' have no branch.
           Case 19
                    myReturnValue = GetWindowPartValue_Case19(SourceWindow, AssemblyID, PartID)
           Case 22
                    myReturnValue = GetWindowPartValue_Case22(SourceWindow, AssemblyID, PartID)
           Case 28
                    myReturnValue = GetWindowPartValue_Case28(SourceWindow, AssemblyID, PartID)
           Case 29
                    myReturnValue = GetWindowPartValue_Case29(SourceWindow, AssemblyID, PartID)
           Case 30
                    myReturnValue = GetWindowPartValue_Case30(SourceWindow, AssemblyID, PartID)
           ' This is the last comparison. A PartID that has not matched by now, such as 1000,
           ' leaves the Select without any assignment and keeps String.Empty.
           Case 31
                    myReturnValue = GetWindowPartValue_Case31(SourceWindow, AssemblyID, PartID)
       End Select

       ' This is the only Return after the guard. It yields either the string the chosen helper
       ' produced or, when no Case matched, the String.Empty set at the start. No post-processing
       ' happens here, so callers get exactly what the helper produced.
       Return myReturnValue
   End Function
#End Region

#Region "Private Worksheet_Cell Methods"

#End Region
End Class
