' Turns a numeric part identifier into a string for a given source window, with GetPartIDValue as
' the single entry point. GetPartIDValue overrides a member of NonCS_BillOfMaterials, so callers
' that hold the base type reach it. It first checks the window and then uses one Select Case on
' PartID to hand off to a helper named after that identifier. The window, AssemblyID and PartID
' pass through unchanged, and the helper's result is returned as it is. The class keeps no state
' of its own, so calls can come in any order, and each call depends only on its three arguments.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Script Method"
    ''' <summary>
    ''' The result comes from two gates. A null window gives an empty string. Otherwise PartID picks
    ''' the helper, and an unlisted PartID also gives an empty string. AssemblyID is never read
    ''' here; it only travels on to the chosen helper. So two calls that differ only in AssemblyID
    ''' pick the same branch, and any difference between their results must come from the helper
    ''' itself.
    ''' </summary>
    Public Overrides Function GetPartIDValue(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Starting from String.Empty means both early exits and unmatched identifiers return a
        ' non-null, empty value without extra code. Callers that test the result with
        ' String.IsNullOrEmpty treat all three cases the same. A branch that does match replaces
        ' this value with whatever its helper returns, including Nothing, so the empty default
        ' only covers paths where no helper runs.
        Dim sValue As String = String.Empty
        ' The null check runs before the dispatch, so no helper is ever called with a null window.
        ' Because of this order, the helpers can use the window without checking it themselves.
        ' Moving the check below the Select Case, or removing it, would send Nothing into every
        ' helper for every listed PartID.
        If SourceWindow Is Nothing Then
            ' This return skips the dispatch entirely, even for a listed identifier. For example,
            ' a null window with PartID 7 returns the empty string, and the helper for 7 is never
            ' called.
            Return sValue
        End If
        ' Select Case evaluates PartID once and runs the first Case whose constant equals it, then
        ' leaves the block, because Visual Basic cases do not fall through. Matching works by
        ' value, not by position, so the scattered, non-ascending order of the labels below does
        ' not change which helper runs. No Case Else exists, so an unmatched value leaves sValue
        ' as String.Empty.
        Select Case PartID
            ' This is a trace of a matching call. With PartID = 7 and a non-null window, this
            ' branch assigns the result of the helper for 7, and that result is returned at the
            ' end. With PartID = 8 no label matches, because 8 is not listed, and the empty
            ' default comes back.
            Case 7
                ' Inside each branch, the PartID passed on always equals the branch's own label,
                ' here 7. Passing it anyway gives every helper the same three-parameter shape, so
                ' a helper can be shared or moved without changing its signature.
                sValue = GetWindowPartIDValue_Case7(SourceWindow, AssemblyID, PartID)
            Case 9
                sValue = GetWindowPartIDValue_Case9(SourceWindow, AssemblyID, PartID)
            ' PartID 11 has no label between 10 and 12, and 13 has none between 12 and 14. A call
            ' with either value returns String.Empty without calling any helper.
            Case 10
                sValue = GetWindowPartIDValue_Case10(SourceWindow, AssemblyID, PartID)
            Case 12
                sValue = GetWindowPartIDValue_Case12(SourceWindow, AssemblyID, PartID)
            Case 14
                sValue = GetWindowPartIDValue_Case14(SourceWindow, AssemblyID, PartID)
            Case 15
                sValue = GetWindowPartIDValue_Case15(SourceWindow, AssemblyID, PartID)
            ' The labels in this block run 614, 610 to 613, 616, 615 rather than in order. The
            ' order only affects reading, since selection is by equality. The highest listed value
            ' is 616, so 617 or any larger identifier falls through to an empty result.
            Case 614
                sValue = GetWindowPartIDValue_Case614(SourceWindow, AssemblyID, PartID)
            Case 610
                sValue = GetWindowPartIDValue_Case610(SourceWindow, AssemblyID, PartID)
            Case 611
                sValue = GetWindowPartIDValue_Case611(SourceWindow, AssemblyID, PartID)
            Case 612
                sValue = GetWindowPartIDValue_Case612(SourceWindow, AssemblyID, PartID)
            Case 613
                sValue = GetWindowPartIDValue_Case613(SourceWindow, AssemblyID, PartID)
            Case 616
                sValue = GetWindowPartIDValue_Case616(SourceWindow, AssemblyID, PartID)
            Case 615
                sValue = GetWindowPartIDValue_Case615(SourceWindow, AssemblyID, PartID)
            ' PartIDs 602 and 603 are absent from the range around 599 to 605. For example, PartID
            ' 603 returns String.Empty while 604 reaches its own helper.
            Case 606
                sValue = GetWindowPartIDValue_Case606(SourceWindow, AssemblyID, PartID)
            Case 607
                sValue = GetWindowPartIDValue_Case607(SourceWindow, AssemblyID, PartID)
            Case 608
                sValue = GetWindowPartIDValue_Case608(SourceWindow, AssemblyID, PartID)
            Case 609
                sValue = GetWindowPartIDValue_Case609(SourceWindow, AssemblyID, PartID)
            Case 599
                sValue = GetWindowPartIDValue_Case599(SourceWindow, AssemblyID, PartID)
            Case 600
                sValue = GetWindowPartIDValue_Case600(SourceWindow, AssemblyID, PartID)
            Case 601
                sValue = GetWindowPartIDValue_Case601(SourceWindow, AssemblyID, PartID)
            Case 604
                sValue = GetWindowPartIDValue_Case604(SourceWindow, AssemblyID, PartID)
            Case 605
                sValue = GetWindowPartIDValue_Case605(SourceWindow, AssemblyID, PartID)
            Case 593
                sValue = GetWindowPartIDValue_Case593(SourceWindow, AssemblyID, PartID)
            Case 594
                sValue = GetWindowPartIDValue_Case594(SourceWindow, AssemblyID, PartID)
            Case 595
                sValue = GetWindowPartIDValue_Case595(SourceWindow, AssemblyID, PartID)
            Case 596
                sValue = GetWindowPartIDValue_Case596(SourceWindow, AssemblyID, PartID)
            Case 597
                sValue = GetWindowPartIDValue_Case597(SourceWindow, AssemblyID, PartID)
            Case 598
                sValue = GetWindowPartIDValue_Case598(SourceWindow, AssemblyID, PartID)
            ' 587 and 588 have no branch, although 585, 586 and 589 to 592 do. A call with 588
            ' therefore skips every helper and returns the empty default.
            Case 585
                sValue = GetWindowPartIDValue_Case585(SourceWindow, AssemblyID, PartID)
            Case 586
                sValue = GetWindowPartIDValue_Case586(SourceWindow, AssemblyID, PartID)
            Case 590
                sValue = GetWindowPartIDValue_Case590(SourceWindow, AssemblyID, PartID)
            Case 589
                sValue = GetWindowPartIDValue_Case589(SourceWindow, AssemblyID, PartID)
            Case 591
                sValue = GetWindowPartIDValue_Case591(SourceWindow, AssemblyID, PartID)
            Case 592
                sValue = GetWindowPartIDValue_Case592(SourceWindow, AssemblyID, PartID)
            ' 575 has no label here, and neither do 580, 581 or 582 before 583. Each of these
            ' identifiers returns an empty string.
            Case 574
                sValue = GetWindowPartIDValue_Case574(SourceWindow, AssemblyID, PartID)
            Case 577
                sValue = GetWindowPartIDValue_Case577(SourceWindow, AssemblyID, PartID)
            Case 579
                sValue = GetWindowPartIDValue_Case579(SourceWindow, AssemblyID, PartID)
            Case 578
                sValue = GetWindowPartIDValue_Case578(SourceWindow, AssemblyID, PartID)
            Case 583
                sValue = GetWindowPartIDValue_Case583(SourceWindow, AssemblyID, PartID)
            Case 584
                sValue = GetWindowPartIDValue_Case584(SourceWindow, AssemblyID, PartID)
            Case 571
                sValue = GetWindowPartIDValue_Case571(SourceWindow, AssemblyID, PartID)
            Case 572
                sValue = GetWindowPartIDValue_Case572(SourceWindow, AssemblyID, PartID)
            Case 573
                sValue = GetWindowPartIDValue_Case573(SourceWindow, AssemblyID, PartID)
            Case 576
                sValue = GetWindowPartIDValue_Case576(SourceWindow, AssemblyID, PartID)
            ' 564 and 568 are gaps in this run of labels. PartID 566 reaches its helper, but
            ' PartID 564 falls through to String.Empty.
            Case 566
                sValue = GetWindowPartIDValue_Case566(SourceWindow, AssemblyID, PartID)
            Case 565
                sValue = GetWindowPartIDValue_Case565(SourceWindow, AssemblyID, PartID)
            Case 567
                sValue = GetWindowPartIDValue_Case567(SourceWindow, AssemblyID, PartID)
            Case 569
                sValue = GetWindowPartIDValue_Case569(SourceWindow, AssemblyID, PartID)
            Case 570
                sValue = GetWindowPartIDValue_Case570(SourceWindow, AssemblyID, PartID)
            ' 551 is missing between 550 and 552, so a call with 551 returns the empty default.
            Case 558
                sValue = GetWindowPartIDValue_Case558(SourceWindow, AssemblyID, PartID)
            Case 559
                sValue = GetWindowPartIDValue_Case559(SourceWindow, AssemblyID, PartID)
            Case 560
                sValue = GetWindowPartIDValue_Case560(SourceWindow, AssemblyID, PartID)
            Case 561
                sValue = GetWindowPartIDValue_Case561(SourceWindow, AssemblyID, PartID)
            Case 562
                sValue = GetWindowPartIDValue_Case562(SourceWindow, AssemblyID, PartID)
            Case 563
                sValue = GetWindowPartIDValue_Case563(SourceWindow, AssemblyID, PartID)
            Case 553
                sValue = GetWindowPartIDValue_Case553(SourceWindow, AssemblyID, PartID)
            ' 553 appears before 552 in this block. Because Case matching is by value, PartID 552
            ' still reaches only the helper for 552, whatever the listing order.
            Case 552
                sValue = GetWindowPartIDValue_Case552(SourceWindow, AssemblyID, PartID)
            Case 554
                sValue = GetWindowPartIDValue_Case554(SourceWindow, AssemblyID, PartID)
            Case 555
                sValue = GetWindowPartIDValue_Case555(SourceWindow, AssemblyID, PartID)
            Case 556
                sValue = GetWindowPartIDValue_Case556(SourceWindow, AssemblyID, PartID)
            Case 557
                sValue = GetWindowPartIDValue_Case557(SourceWindow, AssemblyID, PartID)
            Case 545
                sValue = GetWindowPartIDValue_Case545(SourceWindow, AssemblyID, PartID)
            Case 546
                sValue = GetWindowPartIDValue_Case546(SourceWindow, AssemblyID, PartID)
            Case 547
                sValue = GetWindowPartIDValue_Case547(SourceWindow, AssemblyID, PartID)
            Case 548
                sValue = GetWindowPartIDValue_Case548(SourceWindow, AssemblyID, PartID)
            Case 549
                sValue = GetWindowPartIDValue_Case549(SourceWindow, AssemblyID, PartID)
            Case 550
                sValue = GetWindowPartIDValue_Case550(SourceWindow, AssemblyID, PartID)
            ' The labels here jump from 540 back to 536 and then up again, and 541 is not listed.
            ' For example, PartID 541 returns String.Empty, while 540 and 542 each reach a helper.
            Case 540
                sValue = GetWindowPartIDValue_Case540(SourceWindow, AssemblyID, PartID)
            Case 536
                sValue = GetWindowPartIDValue_Case536(SourceWindow, AssemblyID, PartID)
            Case 538
                sValue = GetWindowPartIDValue_Case538(SourceWindow, AssemblyID, PartID)
            Case 542
                sValue = GetWindowPartIDValue_Case542(SourceWindow, AssemblyID, PartID)
            Case 543
                sValue = GetWindowPartIDValue_Case543(SourceWindow, AssemblyID, PartID)
            Case 544
                sValue = GetWindowPartIDValue_Case544(SourceWindow, AssemblyID, PartID)
            ' 530 and 531 have no branch between 529 and 532, so either value yields an empty
            ' string.
            Case 532
                sValue = GetWindowPartIDValue_Case532(SourceWindow, AssemblyID, PartID)
            Case 533
                sValue = GetWindowPartIDValue_Case533(SourceWindow, AssemblyID, PartID)
            Case 535
                sValue = GetWindowPartIDValue_Case535(SourceWindow, AssemblyID, PartID)
            Case 537
                sValue = GetWindowPartIDValue_Case537(SourceWindow, AssemblyID, PartID)
            Case 534
                sValue = GetWindowPartIDValue_Case534(SourceWindow, AssemblyID, PartID)
            Case 539
                sValue = GetWindowPartIDValue_Case539(SourceWindow, AssemblyID, PartID)
            Case 525
                sValue = GetWindowPartIDValue_Case525(SourceWindow, AssemblyID, PartID)
            Case 526
                sValue = GetWindowPartIDValue_Case526(SourceWindow, AssemblyID, PartID)
            Case 527
                sValue = GetWindowPartIDValue_Case527(SourceWindow, AssemblyID, PartID)
            Case 529
                sValue = GetWindowPartIDValue_Case529(SourceWindow, AssemblyID, PartID)
            Case 528
                sValue = GetWindowPartIDValue_Case528(SourceWindow, AssemblyID, PartID)
            ' 519 is not handled. A call with PartID 519 returns String.Empty, while its neighbors
            ' 518 and 520 are dispatched.
            Case 518
                sValue = GetWindowPartIDValue_Case518(SourceWindow, AssemblyID, PartID)
            Case 520
                sValue = GetWindowPartIDValue_Case520(SourceWindow, AssemblyID, PartID)
            Case 521
                sValue = GetWindowPartIDValue_Case521(SourceWindow, AssemblyID, PartID)
            Case 523
                sValue = GetWindowPartIDValue_Case523(SourceWindow, AssemblyID, PartID)
            Case 522
                sValue = GetWindowPartIDValue_Case522(SourceWindow, AssemblyID, PartID)
            Case 524
                sValue = GetWindowPartIDValue_Case524(SourceWindow, AssemblyID, PartID)
            Case 511
                sValue = GetWindowPartIDValue_Case511(SourceWindow, AssemblyID, PartID)
            Case 512
                sValue = GetWindowPartIDValue_Case512(SourceWindow, AssemblyID, PartID)
            Case 513
                sValue = GetWindowPartIDValue_Case513(SourceWindow, AssemblyID, PartID)
            Case 514
                sValue = GetWindowPartIDValue_Case514(SourceWindow, AssemblyID, PartID)
            ' 515 is absent from the run 511 to 517, so PartID 515 gives the empty default.
            Case 516
                sValue = GetWindowPartIDValue_Case516(SourceWindow, AssemblyID, PartID)
            Case 517
                sValue = GetWindowPartIDValue_Case517(SourceWindow, AssemblyID, PartID)
            ' In this stretch, 496, 497, 498, 500 and 502 have no label, while 495, 499 and 501
            ' are spread among the higher labels. For example, PartID 500 returns String.Empty.
            Case 507
                sValue = GetWindowPartIDValue_Case507(SourceWindow, AssemblyID, PartID)
            Case 495
                sValue = GetWindowPartIDValue_Case495(SourceWindow, AssemblyID, PartID)
            Case 501
                sValue = GetWindowPartIDValue_Case501(SourceWindow, AssemblyID, PartID)
            Case 508
                sValue = GetWindowPartIDValue_Case508(SourceWindow, AssemblyID, PartID)
            Case 509
                sValue = GetWindowPartIDValue_Case509(SourceWindow, AssemblyID, PartID)
            Case 510
                sValue = GetWindowPartIDValue_Case510(SourceWindow, AssemblyID, PartID)
            Case 499
                sValue = GetWindowPartIDValue_Case499(SourceWindow, AssemblyID, PartID)
            Case 503
                sValue = GetWindowPartIDValue_Case503(SourceWindow, AssemblyID, PartID)
            Case 504
                sValue = GetWindowPartIDValue_Case504(SourceWindow, AssemblyID, PartID)
            Case 505
                sValue = GetWindowPartIDValue_Case505(SourceWindow, AssemblyID, PartID)
            Case 506
                sValue = GetWindowPartIDValue_Case506(SourceWindow, AssemblyID, PartID)
            ' 493 and 494 are not listed between 492 and 495. Calls with either value return an
            ' empty string.
            Case 488
                sValue = GetWindowPartIDValue_Case488(SourceWindow, AssemblyID, PartID)
            Case 489
                sValue = GetWindowPartIDValue_Case489(SourceWindow, AssemblyID, PartID)
            Case 490
                sValue = GetWindowPartIDValue_Case490(SourceWindow, AssemblyID, PartID)
            Case 491
                sValue = GetWindowPartIDValue_Case491(SourceWindow, AssemblyID, PartID)
            Case 492
                sValue = GetWindowPartIDValue_Case492(SourceWindow, AssemblyID, PartID)
            Case 482
                sValue = GetWindowPartIDValue_Case482(SourceWindow, AssemblyID, PartID)
            Case 483
                sValue = GetWindowPartIDValue_Case483(SourceWindow, AssemblyID, PartID)
            Case 486
                sValue = GetWindowPartIDValue_Case486(SourceWindow, AssemblyID, PartID)
            Case 487
                sValue = GetWindowPartIDValue_Case487(SourceWindow, AssemblyID, PartID)
            Case 484
                sValue = GetWindowPartIDValue_Case484(SourceWindow, AssemblyID, PartID)
            Case 485
                sValue = GetWindowPartIDValue_Case485(SourceWindow, AssemblyID, PartID)
            ' 475 has no label between 474 and 476, so it falls through to the empty default.
            Case 476
                sValue = GetWindowPartIDValue_Case476(SourceWindow, AssemblyID, PartID)
            Case 477
                sValue = GetWindowPartIDValue_Case477(SourceWindow, AssemblyID, PartID)
            Case 478
                sValue = GetWindowPartIDValue_Case478(SourceWindow, AssemblyID, PartID)
            Case 479
                sValue = GetWindowPartIDValue_Case479(SourceWindow, AssemblyID, PartID)
            Case 480
                sValue = GetWindowPartIDValue_Case480(SourceWindow, AssemblyID, PartID)
            Case 481
                sValue = GetWindowPartIDValue_Case481(SourceWindow, AssemblyID, PartID)
            Case 470
                sValue = GetWindowPartIDValue_Case470(SourceWindow, AssemblyID, PartID)
            Case 471
                sValue = GetWindowPartIDValue_Case471(SourceWindow, AssemblyID, PartID)
            Case 473
                sValue = GetWindowPartIDValue_Case473(SourceWindow, AssemblyID, PartID)
            Case 472
                sValue = GetWindowPartIDValue_Case472(SourceWindow, AssemblyID, PartID)
            Case 474
                sValue = GetWindowPartIDValue_Case474(SourceWindow, AssemblyID, PartID)
            ' 464 and 465 are skipped between 463 and 466. A call with 465 returns String.Empty
            ' without reaching any helper.
            Case 462
                sValue = GetWindowPartIDValue_Case462(SourceWindow, AssemblyID, PartID)
            Case 463
                sValue = GetWindowPartIDValue_Case463(SourceWindow, AssemblyID, PartID)
            Case 466
                sValue = GetWindowPartIDValue_Case466(SourceWindow, AssemblyID, PartID)
            Case 467
                sValue = GetWindowPartIDValue_Case467(SourceWindow, AssemblyID, PartID)
            Case 468
                sValue = GetWindowPartIDValue_Case468(SourceWindow, AssemblyID, PartID)
            Case 469
                sValue = GetWindowPartIDValue_Case469(SourceWindow, AssemblyID, PartID)
            ' The 448 to 461 range is listed out of order, and every value in it appears somewhere
            ' in this stretch. For example, PartID 452, placed after 456, still reaches its own
            ' helper, because the labels are matched by value.
            Case 453
                sValue = GetWindowPartIDValue_Case453(SourceWindow, AssemblyID, PartID)
            Case 457
                sValue = GetWindowPartIDValue_Case457(SourceWindow, AssemblyID, PartID)
            Case 459
                sValue = GetWindowPartIDValue_Case459(SourceWindow, AssemblyID, PartID)
            Case 458
                sValue = GetWindowPartIDValue_Case458(SourceWindow, AssemblyID, PartID)
            Case 460
                sValue = GetWindowPartIDValue_Case460(SourceWindow, AssemblyID, PartID)
            Case 461
                sValue = GetWindowPartIDValue_Case461(SourceWindow, AssemblyID, PartID)
            Case 451
                sValue = GetWindowPartIDValue_Case451(SourceWindow, AssemblyID, PartID)
            Case 448
                sValue = GetWindowPartIDValue_Case448(SourceWindow, AssemblyID, PartID)
            Case 455
                sValue = GetWindowPartIDValue_Case455(SourceWindow, AssemblyID, PartID)
            Case 454
                sValue = GetWindowPartIDValue_Case454(SourceWindow, AssemblyID, PartID)
            Case 456
                sValue = GetWindowPartIDValue_Case456(SourceWindow, AssemblyID, PartID)
            Case 452
                sValue = GetWindowPartIDValue_Case452(SourceWindow, AssemblyID, PartID)
            Case 444
                sValue = GetWindowPartIDValue_Case444(SourceWindow, AssemblyID, PartID)
            Case 445
                sValue = GetWindowPartIDValue_Case445(SourceWindow, AssemblyID, PartID)
            Case 446
                sValue = GetWindowPartIDValue_Case446(SourceWindow, AssemblyID, PartID)
            Case 447
                sValue = GetWindowPartIDValue_Case447(SourceWindow, AssemblyID, PartID)
            Case 449
                sValue = GetWindowPartIDValue_Case449(SourceWindow, AssemblyID, PartID)
            Case 450
                sValue = GetWindowPartIDValue_Case450(SourceWindow, AssemblyID, PartID)
            Case 438
                sValue = GetWindowPartIDValue_Case438(SourceWindow, AssemblyID, PartID)
            Case 439
                sValue = GetWindowPartIDValue_Case439(SourceWindow, AssemblyID, PartID)
            Case 440
                sValue = GetWindowPartIDValue_Case440(SourceWindow, AssemblyID, PartID)
            Case 441
                sValue = GetWindowPartIDValue_Case441(SourceWindow, AssemblyID, PartID)
            Case 442
                sValue = GetWindowPartIDValue_Case442(SourceWindow, AssemblyID, PartID)
            Case 443
                sValue = GetWindowPartIDValue_Case443(SourceWindow, AssemblyID, PartID)
            ' 437 is the only value from 434 to 443 with no label. PartID 437 therefore returns
            ' String.Empty.
            Case 434
                sValue = GetWindowPartIDValue_Case434(SourceWindow, AssemblyID, PartID)
            Case 435
                sValue = GetWindowPartIDValue_Case435(SourceWindow, AssemblyID, PartID)
            ' 409 to 412 appear in mixed order, and 413 is missing. A call with 413 gives an empty
            ' string, while 414, listed further down, is dispatched.
            Case 411
                sValue = GetWindowPartIDValue_Case411(SourceWindow, AssemblyID, PartID)
            Case 412
                sValue = GetWindowPartIDValue_Case412(SourceWindow, AssemblyID, PartID)
            Case 410
                sValue = GetWindowPartIDValue_Case410(SourceWindow, AssemblyID, PartID)
            Case 409
                sValue = GetWindowPartIDValue_Case409(SourceWindow, AssemblyID, PartID)
            Case 430
                sValue = GetWindowPartIDValue_Case430(SourceWindow, AssemblyID, PartID)
            Case 429
                sValue = GetWindowPartIDValue_Case429(SourceWindow, AssemblyID, PartID)
            Case 432
                sValue = GetWindowPartIDValue_Case432(SourceWindow, AssemblyID, PartID)
            Case 431
                sValue = GetWindowPartIDValue_Case431(SourceWindow, AssemblyID, PartID)
            Case 433
                sValue = GetWindowPartIDValue_Case433(SourceWindow, AssemblyID, PartID)
            Case 436
                sValue = GetWindowPartIDValue_Case436(SourceWindow, AssemblyID, PartID)
            Case 408
                sValue = GetWindowPartIDValue_Case408(SourceWindow, AssemblyID, PartID)
            Case 414
                sValue = GetWindowPartIDValue_Case414(SourceWindow, AssemblyID, PartID)
            Case 427
                sValue = GetWindowPartIDValue_Case427(SourceWindow, AssemblyID, PartID)
            Case 425
                sValue = GetWindowPartIDValue_Case425(SourceWindow, AssemblyID, PartID)
            Case 426
                sValue = GetWindowPartIDValue_Case426(SourceWindow, AssemblyID, PartID)
            Case 428
                sValue = GetWindowPartIDValue_Case428(SourceWindow, AssemblyID, PartID)
            ' 419 and 420 have no branch between 418 and 421. Either value returns the empty
            ' default.
            Case 418
                sValue = GetWindowPartIDValue_Case418(SourceWindow, AssemblyID, PartID)
            Case 424
                sValue = GetWindowPartIDValue_Case424(SourceWindow, AssemblyID, PartID)
            Case 423
                sValue = GetWindowPartIDValue_Case423(SourceWindow, AssemblyID, PartID)
            Case 421
                sValue = GetWindowPartIDValue_Case421(SourceWindow, AssemblyID, PartID)
            Case 422
                sValue = GetWindowPartIDValue_Case422(SourceWindow, AssemblyID, PartID)
            Case 406
                sValue = GetWindowPartIDValue_Case406(SourceWindow, AssemblyID, PartID)
            Case 407
                sValue = GetWindowPartIDValue_Case407(SourceWindow, AssemblyID, PartID)
            Case 415
                sValue = GetWindowPartIDValue_Case415(SourceWindow, AssemblyID, PartID)
            Case 416
                sValue = GetWindowPartIDValue_Case416(SourceWindow, AssemblyID, PartID)
            Case 417
                sValue = GetWindowPartIDValue_Case417(SourceWindow, AssemblyID, PartID)
            ' 400 through 405 are all listed in order here, so every identifier in that range
            ' reaches a helper when the window is present.
            Case 400
                sValue = GetWindowPartIDValue_Case400(SourceWindow, AssemblyID, PartID)
            Case 401
                sValue = GetWindowPartIDValue_Case401(SourceWindow, AssemblyID, PartID)
            Case 402
                sValue = GetWindowPartIDValue_Case402(SourceWindow, AssemblyID, PartID)
            Case 403
                sValue = GetWindowPartIDValue_Case403(SourceWindow, AssemblyID, PartID)
            Case 404
                sValue = GetWindowPartIDValue_Case404(SourceWindow, AssemblyID, PartID)
            Case 405
                sValue = GetWindowPartIDValue_Case405(SourceWindow, AssemblyID, PartID)
            Case 395
                sValue = GetWindowPartIDValue_Case395(SourceWindow, AssemblyID, PartID)
            Case 396
                sValue = GetWindowPartIDValue_Case396(SourceWindow, AssemblyID, PartID)
            Case 397
                sValue = GetWindowPartIDValue_Case397(SourceWindow, AssemblyID, PartID)
            Case 399
                sValue = GetWindowPartIDValue_Case399(SourceWindow, AssemblyID, PartID)
            Case 398
                sValue = GetWindowPartIDValue_Case398(SourceWindow, AssemblyID, PartID)
            ' 378 and 379 are absent between 377 and 380, so a call with 379 returns String.Empty.
            Case 387
                sValue = GetWindowPartIDValue_Case387(SourceWindow, AssemblyID, PartID)
            Case 390
                sValue = GetWindowPartIDValue_Case390(SourceWindow, AssemblyID, PartID)
            Case 391
                sValue = GetWindowPartIDValue_Case391(SourceWindow, AssemblyID, PartID)
            Case 392
                sValue = GetWindowPartIDValue_Case392(SourceWindow, AssemblyID, PartID)
            Case 393
                sValue = GetWindowPartIDValue_Case393(SourceWindow, AssemblyID, PartID)
            Case 394
                sValue = GetWindowPartIDValue_Case394(SourceWindow, AssemblyID, PartID)
            Case 383
                sValue = GetWindowPartIDValue_Case383(SourceWindow, AssemblyID, PartID)
            Case 384
                sValue = GetWindowPartIDValue_Case384(SourceWindow, AssemblyID, PartID)
            Case 386
                sValue = GetWindowPartIDValue_Case386(SourceWindow, AssemblyID, PartID)
            Case 385
                sValue = GetWindowPartIDValue_Case385(SourceWindow, AssemblyID, PartID)
            Case 389
                sValue = GetWindowPartIDValue_Case389(SourceWindow, AssemblyID, PartID)
            Case 388
                sValue = GetWindowPartIDValue_Case388(SourceWindow, AssemblyID, PartID)
            Case 375
                sValue = GetWindowPartIDValue_Case375(SourceWindow, AssemblyID, PartID)
            Case 376
                sValue = GetWindowPartIDValue_Case376(SourceWindow, AssemblyID, PartID)
            Case 377
                sValue = GetWindowPartIDValue_Case377(SourceWindow, AssemblyID, PartID)
            Case 380
                sValue = GetWindowPartIDValue_Case380(SourceWindow, AssemblyID, PartID)
            Case 381
                sValue = GetWindowPartIDValue_Case381(SourceWindow, AssemblyID, PartID)
            Case 382
                sValue = GetWindowPartIDValue_Case382(SourceWindow, AssemblyID, PartID)
            ' 365 through 370 have no labels between 364 and 371. Any of these six identifiers
            ' returns an empty string.
            Case 364
                sValue = GetWindowPartIDValue_Case364(SourceWindow, AssemblyID, PartID)
            Case 360
                sValue = GetWindowPartIDValue_Case360(SourceWindow, AssemblyID, PartID)
            Case 371
                sValue = GetWindowPartIDValue_Case371(SourceWindow, AssemblyID, PartID)
            Case 372
                sValue = GetWindowPartIDValue_Case372(SourceWindow, AssemblyID, PartID)
            Case 373
                sValue = GetWindowPartIDValue_Case373(SourceWindow, AssemblyID, PartID)
            Case 374
                sValue = GetWindowPartIDValue_Case374(SourceWindow, AssemblyID, PartID)
            Case 357
                sValue = GetWindowPartIDValue_Case357(SourceWindow, AssemblyID, PartID)
            Case 361
                sValue = GetWindowPartIDValue_Case361(SourceWindow, AssemblyID, PartID)
            ' 349 is placed among the 360s, which does not affect its matching. 350 and 352 are
            ' not listed, so a call with 350 returns the empty default.
            Case 349
                sValue = GetWindowPartIDValue_Case349(SourceWindow, AssemblyID, PartID)
            Case 362
                sValue = GetWindowPartIDValue_Case362(SourceWindow, AssemblyID, PartID)
            Case 363
                sValue = GetWindowPartIDValue_Case363(SourceWindow, AssemblyID, PartID)
            Case 353
                sValue = GetWindowPartIDValue_Case353(SourceWindow, AssemblyID, PartID)
            Case 356
                sValue = GetWindowPartIDValue_Case356(SourceWindow, AssemblyID, PartID)
            Case 358
                sValue = GetWindowPartIDValue_Case358(SourceWindow, AssemblyID, PartID)
            Case 359
                sValue = GetWindowPartIDValue_Case359(SourceWindow, AssemblyID, PartID)
            Case 354
                sValue = GetWindowPartIDValue_Case354(SourceWindow, AssemblyID, PartID)
            Case 355
                sValue = GetWindowPartIDValue_Case355(SourceWindow, AssemblyID, PartID)
            Case 345
                sValue = GetWindowPartIDValue_Case345(SourceWindow, AssemblyID, PartID)
            Case 347
                sValue = GetWindowPartIDValue_Case347(SourceWindow, AssemblyID, PartID)
            Case 346
                sValue = GetWindowPartIDValue_Case346(SourceWindow, AssemblyID, PartID)
            Case 348
                sValue = GetWindowPartIDValue_Case348(SourceWindow, AssemblyID, PartID)
            Case 351
                sValue = GetWindowPartIDValue_Case351(SourceWindow, AssemblyID, PartID)
            Case 341
                sValue = GetWindowPartIDValue_Case341(SourceWindow, AssemblyID, PartID)
            Case 342
                sValue = GetWindowPartIDValue_Case342(SourceWindow, AssemblyID, PartID)
            Case 343
                sValue = GetWindowPartIDValue_Case343(SourceWindow, AssemblyID, PartID)
            Case 344
                sValue = GetWindowPartIDValue_Case344(SourceWindow, AssemblyID, PartID)
            ' 336 and 338 to 340 have no branch. For example, PartID 339 returns String.Empty,
            ' while 337 and 341 reach helpers.
            Case 335
                sValue = GetWindowPartIDValue_Case335(SourceWindow, AssemblyID, PartID)
            Case 337
                sValue = GetWindowPartIDValue_Case337(SourceWindow, AssemblyID, PartID)
            ' From here the labels jump between 205 and 321 with no order. In that span, 284, 289,
            ' 292, 293, 304, 305, 309 to 311, 313 and 314 are missing. PartID 289, for instance,
            ' returns an empty string.
            Case 283
                sValue = GetWindowPartIDValue_Case283(SourceWindow, AssemblyID, PartID)
            Case 205
                sValue = GetWindowPartIDValue_Case205(SourceWindow, AssemblyID, PartID)
            Case 317
                sValue = GetWindowPartIDValue_Case317(SourceWindow, AssemblyID, PartID)
            Case 288
                sValue = GetWindowPartIDValue_Case288(SourceWindow, AssemblyID, PartID)
            Case 290
                sValue = GetWindowPartIDValue_Case290(SourceWindow, AssemblyID, PartID)
            Case 282
                sValue = GetWindowPartIDValue_Case282(SourceWindow, AssemblyID, PartID)
            Case 298
                sValue = GetWindowPartIDValue_Case298(SourceWindow, AssemblyID, PartID)
            Case 285
                sValue = GetWindowPartIDValue_Case285(SourceWindow, AssemblyID, PartID)
            Case 295
                sValue = GetWindowPartIDValue_Case295(SourceWindow, AssemblyID, PartID)
            Case 296
                sValue = GetWindowPartIDValue_Case296(SourceWindow, AssemblyID, PartID)
            Case 306
                sValue = GetWindowPartIDValue_Case306(SourceWindow, AssemblyID, PartID)
            Case 307
                sValue = GetWindowPartIDValue_Case307(SourceWindow, AssemblyID, PartID)
            Case 286
                sValue = GetWindowPartIDValue_Case286(SourceWindow, AssemblyID, PartID)
            Case 312
                sValue = GetWindowPartIDValue_Case312(SourceWindow, AssemblyID, PartID)
            Case 294
                sValue = GetWindowPartIDValue_Case294(SourceWindow, AssemblyID, PartID)
            Case 299
                sValue = GetWindowPartIDValue_Case299(SourceWindow, AssemblyID, PartID)
            Case 315
                sValue = GetWindowPartIDValue_Case315(SourceWindow, AssemblyID, PartID)
            Case 316
                sValue = GetWindowPartIDValue_Case316(SourceWindow, AssemblyID, PartID)
            Case 303
                sValue = GetWindowPartIDValue_Case303(SourceWindow, AssemblyID, PartID)
            Case 302
                sValue = GetWindowPartIDValue_Case302(SourceWindow, AssemblyID, PartID)
            Case 301
                sValue = GetWindowPartIDValue_Case301(SourceWindow, AssemblyID, PartID)
            Case 300
                sValue = GetWindowPartIDValue_Case300(SourceWindow, AssemblyID, PartID)
            ' 318 to 320 and 322 to 325 are not listed around 321. Calls with any of those values
            ' fall through to String.Empty.
            Case 321
                sValue = GetWindowPartIDValue_Case321(SourceWindow, AssemblyID, PartID)
            Case 297
                sValue = GetWindowPartIDValue_Case297(SourceWindow, AssemblyID, PartID)
            Case 308
                sValue = GetWindowPartIDValue_Case308(SourceWindow, AssemblyID, PartID)
            Case 287
                sValue = GetWindowPartIDValue_Case287(SourceWindow, AssemblyID, PartID)
            Case 291
                sValue = GetWindowPartIDValue_Case291(SourceWindow, AssemblyID, PartID)
            Case 281
                sValue = GetWindowPartIDValue_Case281(SourceWindow, AssemblyID, PartID)
            ' Low identifiers such as 23, 34, 58, 76 and 105 appear in the middle of higher ones.
            ' Their position does not change their handling. PartID 34 still reaches its own
            ' helper, even though the other values in the 30s are listed much later.
            Case 23
                sValue = GetWindowPartIDValue_Case23(SourceWindow, AssemblyID, PartID)
            Case 34
                sValue = GetWindowPartIDValue_Case34(SourceWindow, AssemblyID, PartID)
            Case 58
                sValue = GetWindowPartIDValue_Case58(SourceWindow, AssemblyID, PartID)
            Case 76
                sValue = GetWindowPartIDValue_Case76(SourceWindow, AssemblyID, PartID)
            Case 105
                sValue = GetWindowPartIDValue_Case105(SourceWindow, AssemblyID, PartID)
            Case 75
                sValue = GetWindowPartIDValue_Case75(SourceWindow, AssemblyID, PartID)
            Case 77
                sValue = GetWindowPartIDValue_Case77(SourceWindow, AssemblyID, PartID)
            ' 333 is not labeled between 332 and 334, so it yields the empty default.
            Case 331
                sValue = GetWindowPartIDValue_Case331(SourceWindow, AssemblyID, PartID)
            Case 332
                sValue = GetWindowPartIDValue_Case332(SourceWindow, AssemblyID, PartID)
            Case 334
                sValue = GetWindowPartIDValue_Case334(SourceWindow, AssemblyID, PartID)
            Case 194
                sValue = GetWindowPartIDValue_Case194(SourceWindow, AssemblyID, PartID)
            Case 179
                sValue = GetWindowPartIDValue_Case179(SourceWindow, AssemblyID, PartID)
            Case 278
                sValue = GetWindowPartIDValue_Case278(SourceWindow, AssemblyID, PartID)
            Case 279
                sValue = GetWindowPartIDValue_Case279(SourceWindow, AssemblyID, PartID)
            Case 280
                sValue = GetWindowPartIDValue_Case280(SourceWindow, AssemblyID, PartID)
            ' 328 and 329 are gaps between 327 and 330. A call with 329 returns String.Empty.
            Case 326
                sValue = GetWindowPartIDValue_Case326(SourceWindow, AssemblyID, PartID)
            Case 327
                sValue = GetWindowPartIDValue_Case327(SourceWindow, AssemblyID, PartID)
            Case 330
                sValue = GetWindowPartIDValue_Case330(SourceWindow, AssemblyID, PartID)
            Case 271
                sValue = GetWindowPartIDValue_Case271(SourceWindow, AssemblyID, PartID)
            Case 272
                sValue = GetWindowPartIDValue_Case272(SourceWindow, AssemblyID, PartID)
            Case 273
                sValue = GetWindowPartIDValue_Case273(SourceWindow, AssemblyID, PartID)
            Case 274
                sValue = GetWindowPartIDValue_Case274(SourceWindow, AssemblyID, PartID)
            Case 275
                sValue = GetWindowPartIDValue_Case275(SourceWindow, AssemblyID, PartID)
            ' 276 is missing from the run 271 to 277, so PartID 276 falls through to an empty
            ' result.
            Case 277
                sValue = GetWindowPartIDValue_Case277(SourceWindow, AssemblyID, PartID)
            Case 265
                sValue = GetWindowPartIDValue_Case265(SourceWindow, AssemblyID, PartID)
            Case 266
                sValue = GetWindowPartIDValue_Case266(SourceWindow, AssemblyID, PartID)
            Case 267
                sValue = GetWindowPartIDValue_Case267(SourceWindow, AssemblyID, PartID)
            Case 268
                sValue = GetWindowPartIDValue_Case268(SourceWindow, AssemblyID, PartID)
            Case 269
                sValue = GetWindowPartIDValue_Case269(SourceWindow, AssemblyID, PartID)
            Case 270
                sValue = GetWindowPartIDValue_Case270(SourceWindow, AssemblyID, PartID)
            ' 255 through 258 have no labels between 254 and 259. Each of these four values
            ' returns String.Empty.
            Case 259
                sValue = GetWindowPartIDValue_Case259(SourceWindow, AssemblyID, PartID)
            Case 260
                sValue = GetWindowPartIDValue_Case260(SourceWindow, AssemblyID, PartID)
            Case 261
                sValue = GetWindowPartIDValue_Case261(SourceWindow, AssemblyID, PartID)
            Case 262
                sValue = GetWindowPartIDValue_Case262(SourceWindow, AssemblyID, PartID)
            Case 263
                sValue = GetWindowPartIDValue_Case263(SourceWindow, AssemblyID, PartID)
            Case 264
                sValue = GetWindowPartIDValue_Case264(SourceWindow, AssemblyID, PartID)
            Case 249
                sValue = GetWindowPartIDValue_Case249(SourceWindow, AssemblyID, PartID)
            Case 250
                sValue = GetWindowPartIDValue_Case250(SourceWindow, AssemblyID, PartID)
            Case 251
                sValue = GetWindowPartIDValue_Case251(SourceWindow, AssemblyID, PartID)
            Case 252
                sValue = GetWindowPartIDValue_Case252(SourceWindow, AssemblyID, PartID)
            Case 253
                sValue = GetWindowPartIDValue_Case253(SourceWindow, AssemblyID, PartID)
            Case 254
                sValue = GetWindowPartIDValue_Case254(SourceWindow, AssemblyID, PartID)
            ' 238 to 240 are missing between 237 and 241, and 245 to 248 between 244 and 249. For
            ' example, PartID 247 returns the empty default.
            Case 236
                sValue = GetWindowPartIDValue_Case236(SourceWindow, AssemblyID, PartID)
            Case 237
                sValue = GetWindowPartIDValue_Case237(SourceWindow, AssemblyID, PartID)
            Case 241
                sValue = GetWindowPartIDValue_Case241(SourceWindow, AssemblyID, PartID)
            Case 242
                sValue = GetWindowPartIDValue_Case242(SourceWindow, AssemblyID, PartID)
            Case 243
                sValue = GetWindowPartIDValue_Case243(SourceWindow, AssemblyID, PartID)
            Case 244
                sValue = GetWindowPartIDValue_Case244(SourceWindow, AssemblyID, PartID)
            ' The range 218 to 235 has no labels at all, and neither do 204, 206 to 209 or 211 to
            ' 213. Any of these returns String.Empty.
            Case 203
                sValue = GetWindowPartIDValue_Case203(SourceWindow, AssemblyID, PartID)
            Case 210
                sValue = GetWindowPartIDValue_Case210(SourceWindow, AssemblyID, PartID)
            Case 214
                sValue = GetWindowPartIDValue_Case214(SourceWindow, AssemblyID, PartID)
            Case 215
                sValue = GetWindowPartIDValue_Case215(SourceWindow, AssemblyID, PartID)
            Case 216
                sValue = GetWindowPartIDValue_Case216(SourceWindow, AssemblyID, PartID)
            Case 217
                sValue = GetWindowPartIDValue_Case217(SourceWindow, AssemblyID, PartID)
            ' 189 to 191, 195 to 197 and 199 to 202 are not listed. For example, PartID 196 gives
            ' an empty string, while 194, listed earlier, and 198 are dispatched.
            Case 192
                sValue = GetWindowPartIDValue_Case192(SourceWindow, AssemblyID, PartID)
            Case 193
                sValue = GetWindowPartIDValue_Case193(SourceWindow, AssemblyID, PartID)
            Case 198
                sValue = GetWindowPartIDValue_Case198(SourceWindow, AssemblyID, PartID)
            Case 155
                sValue = GetWindowPartIDValue_Case155(SourceWindow, AssemblyID, PartID)
            Case 158
                sValue = GetWindowPartIDValue_Case158(SourceWindow, AssemblyID, PartID)
            Case 182
                sValue = GetWindowPartIDValue_Case182(SourceWindow, AssemblyID, PartID)
            Case 184
                sValue = GetWindowPartIDValue_Case184(SourceWindow, AssemblyID, PartID)
            Case 187
                sValue = GetWindowPartIDValue_Case187(SourceWindow, AssemblyID, PartID)
            Case 188
                sValue = GetWindowPartIDValue_Case188(SourceWindow, AssemblyID, PartID)
            ' 112 through 127 have no branch between 111 and 128, so all sixteen values fall
            ' through to the empty default.
            Case 111
                sValue = GetWindowPartIDValue_Case111(SourceWindow, AssemblyID, PartID)
            Case 128
                sValue = GetWindowPartIDValue_Case128(SourceWindow, AssemblyID, PartID)
            Case 129
                sValue = GetWindowPartIDValue_Case129(SourceWindow, AssemblyID, PartID)
            Case 133
                sValue = GetWindowPartIDValue_Case133(SourceWindow, AssemblyID, PartID)
            Case 138
                sValue = GetWindowPartIDValue_Case138(SourceWindow, AssemblyID, PartID)
            Case 141
                sValue = GetWindowPartIDValue_Case141(SourceWindow, AssemblyID, PartID)
            ' 96, 97 and 99 are skipped, and so are 101 to 104 before 105, which is listed
            ' earlier. A call with 97 returns String.Empty.
            Case 95
                sValue = GetWindowPartIDValue_Case95(SourceWindow, AssemblyID, PartID)
            Case 98
                sValue = GetWindowPartIDValue_Case98(SourceWindow, AssemblyID, PartID)
            Case 100
                sValue = GetWindowPartIDValue_Case100(SourceWindow, AssemblyID, PartID)
            Case 108
                sValue = GetWindowPartIDValue_Case108(SourceWindow, AssemblyID, PartID)
            Case 109
                sValue = GetWindowPartIDValue_Case109(SourceWindow, AssemblyID, PartID)
            Case 110
                sValue = GetWindowPartIDValue_Case110(SourceWindow, AssemblyID, PartID)
            ' 62 to 64 and 67 to 70 are gaps around 65 and 66. For example, PartID 68 yields an
            ' empty string.
            Case 66
                sValue = GetWindowPartIDValue_Case66(SourceWindow, AssemblyID, PartID)
            Case 71
                sValue = GetWindowPartIDValue_Case71(SourceWindow, AssemblyID, PartID)
            Case 78
                sValue = GetWindowPartIDValue_Case78(SourceWindow, AssemblyID, PartID)
            Case 79
                sValue = GetWindowPartIDValue_Case79(SourceWindow, AssemblyID, PartID)
            Case 85
                sValue = GetWindowPartIDValue_Case85(SourceWindow, AssemblyID, PartID)
            Case 94
                sValue = GetWindowPartIDValue_Case94(SourceWindow, AssemblyID, PartID)
            Case 54
                sValue = GetWindowPartIDValue_Case54(SourceWindow, AssemblyID, PartID)
            Case 56
                sValue = GetWindowPartIDValue_Case56(SourceWindow, AssemblyID, PartID)
            Case 57
                sValue = GetWindowPartIDValue_Case57(SourceWindow, AssemblyID, PartID)
            Case 60
                sValue = GetWindowPartIDValue_Case60(SourceWindow, AssemblyID, PartID)
            Case 61
                sValue = GetWindowPartIDValue_Case61(SourceWindow, AssemblyID, PartID)
            Case 65
                sValue = GetWindowPartIDValue_Case65(SourceWindow, AssemblyID, PartID)
            ' 51 is the only value from 48 to 53 with no label. PartID 51 therefore returns
            ' String.Empty.
            Case 48
                sValue = GetWindowPartIDValue_Case48(SourceWindow, AssemblyID, PartID)
            Case 49
                sValue = GetWindowPartIDValue_Case49(SourceWindow, AssemblyID, PartID)
            Case 50
                sValue = GetWindowPartIDValue_Case50(SourceWindow, AssemblyID, PartID)
            Case 52
                sValue = GetWindowPartIDValue_Case52(SourceWindow, AssemblyID, PartID)
            Case 53
                sValue = GetWindowPartIDValue_Case53(SourceWindow, AssemblyID, PartID)
            Case 42
                sValue = GetWindowPartIDValue_Case42(SourceWindow, AssemblyID, PartID)
            Case 43
                sValue = GetWindowPartIDValue_Case43(SourceWindow, AssemblyID, PartID)
            Case 44
                sValue = GetWindowPartIDValue_Case44(SourceWindow, AssemblyID, PartID)
            Case 45
                sValue = GetWindowPartIDValue_Case45(SourceWindow, AssemblyID, PartID)
            Case 46
                sValue = GetWindowPartIDValue_Case46(SourceWindow, AssemblyID, PartID)
            Case 47
                sValue = GetWindowPartIDValue_Case47(SourceWindow, AssemblyID, PartID)
            ' 31 and 36 to 38 are missing, and 34 is handled by its earlier branch rather than
            ' here. For example, PartID 37 returns the empty default.
            Case 32
                sValue = GetWindowPartIDValue_Case32(SourceWindow, AssemblyID, PartID)
            Case 33
                sValue = GetWindowPartIDValue_Case33(SourceWindow, AssemblyID, PartID)
            Case 35
                sValue = GetWindowPartIDValue_Case35(SourceWindow, AssemblyID, PartID)
            Case 39
                sValue = GetWindowPartIDValue_Case39(SourceWindow, AssemblyID, PartID)
            Case 40
                sValue = GetWindowPartIDValue_Case40(SourceWindow, AssemblyID, PartID)
            Case 41
                sValue = GetWindowPartIDValue_Case41(SourceWindow, AssemblyID, PartID)
            ' 17, 18, 20, 21 and 24 to 27 have no labels. PartID 20 falls through to an empty
            ' string, while 19 and 22 reach helpers.
            Case 16
                sValue = GetWindowPartIDValue_Case16(SourceWindow, AssemblyID, PartID)
            Case 19
                sValue = GetWindowPartIDValue_Case19(SourceWindow, AssemblyID, PartID)
            Case 22
                sValue = GetWindowPartIDValue_Case22(SourceWindow, AssemblyID, PartID)
            Case 28
                sValue = GetWindowPartIDValue_Case28(SourceWindow, AssemblyID, PartID)
            Case 29
                sValue = GetWindowPartIDValue_Case29(SourceWindow, AssemblyID, PartID)
            ' This is the last branch. Reaching it without a match leaves sValue at its empty
            ' start value, which also covers zero and negative identifiers. For example, PartID 0
            ' or -5 returns String.Empty.
            Case 30
                sValue = GetWindowPartIDValue_Case30(SourceWindow, AssemblyID, PartID)
        End Select
        ' This single exit returns either a helper's result or the String.Empty set at the start.
        ' Nothing changes the value after the Select Case, so the branch's result reaches the
        ' caller as it is.
        Return sValue
    End Function



#End Region


End Class
