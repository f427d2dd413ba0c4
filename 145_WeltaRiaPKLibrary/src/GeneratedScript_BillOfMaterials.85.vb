' Decides whether one part of one assembly is shown in a list. It does this by routing on the part
' number to a method named after that number and returning that method's Boolean unchanged. Two
' paths skip routing and return True: a Nothing window, and a part number with no matching branch.
' The assembly number is never examined here; it is only passed along with the window and part
' number. No state is kept between calls, so each call depends only on its three arguments and on
' what the called method does.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' The result is True to keep the part in the list and False to leave it out. PartID alone
    ''' picks the branch. Both IDs and the window are forwarded unchanged, so a called method sees
    ''' exactly what the caller passed. No Try block wraps the dispatch, so an exception thrown by a
    ''' called method reaches the caller instead of becoming a default result.
    ''' </summary>
    Public Overrides Function CSAssemblyPartFiltering(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        ' Starting at True makes showing the part the fallback. Any PartID that matches no Case
        ' keeps this value. For example, PartID 8 has no Case of its own, so the Select Case falls
        ' through and the method returns True.
        Dim DisplayInList As Boolean = True

        ' The window check runs before any routing. As a result, every per-number method called
        ' below receives a window that is not Nothing and need not test for it again. Moving this
        ' check after the Select Case would pass Nothing into those methods.
        If (SourceWindow Is Nothing) Then
            ' With no window the answer is True whatever the two IDs are. For example, a call with
            ' Nothing, AssemblyID 5 and PartID 7 returns True without calling the Case 7 method.
            Return DisplayInList
        End If

        ' Matching is by plain Integer equality, and the Case lines are not in numeric order: 7,
        ' 10, then 616 down to 613, and later 400 among the 500s. The order of Case lines only
        ' matters if a value were listed twice, because Visual Basic runs just the first matching
        ' clause. The listed values run from 7 up to 616. Any PartID below 7, above 616, zero or
        ' negative therefore returns True without a call.
        Select Case PartID
            ' A matching branch replaces the default with whatever its method returns, with no
            ' further checks. For example, PartID 7 calls the Case 7 method. If that returns
            ' False, the part is left out even though DisplayInList started as True.
            Case 7
                ' Each branch passes the same three arguments in the same order, window, assembly,
                ' part. Every branch method must take a window, an Integer and an Integer and
                ' return Boolean. A new part number needs both a Case line here and a method with
                ' that shape.
                DisplayInList = CSAssemblyPartFiltering_Case7(SourceWindow, AssemblyID, PartID)
            Case 10
                DisplayInList = CSAssemblyPartFiltering_Case10(SourceWindow, AssemblyID, PartID)
            Case 12
                DisplayInList = CSAssemblyPartFiltering_Case12(SourceWindow, AssemblyID, PartID)
            Case 14
                DisplayInList = CSAssemblyPartFiltering_Case14(SourceWindow, AssemblyID, PartID)
            Case 15
                DisplayInList = CSAssemblyPartFiltering_Case15(SourceWindow, AssemblyID, PartID)
            Case 16
                DisplayInList = CSAssemblyPartFiltering_Case16(SourceWindow, AssemblyID, PartID)
            ' The 600 block is listed from 616 downward to 613 and then from 607 up to 612. 616 is
            ' the highest value handled, so PartID 617 or larger matches nothing and stays True.
            Case 616
                DisplayInList = CSAssemblyPartFiltering_Case616(SourceWindow, AssemblyID, PartID)
            Case 615
                DisplayInList = CSAssemblyPartFiltering_Case615(SourceWindow, AssemblyID, PartID)
            Case 614
                DisplayInList = CSAssemblyPartFiltering_Case614(SourceWindow, AssemblyID, PartID)
            Case 613
                DisplayInList = CSAssemblyPartFiltering_Case613(SourceWindow, AssemblyID, PartID)
            Case 607
                DisplayInList = CSAssemblyPartFiltering_Case607(SourceWindow, AssemblyID, PartID)
            Case 608
                DisplayInList = CSAssemblyPartFiltering_Case608(SourceWindow, AssemblyID, PartID)
            Case 609
                DisplayInList = CSAssemblyPartFiltering_Case609(SourceWindow, AssemblyID, PartID)
            Case 610
                DisplayInList = CSAssemblyPartFiltering_Case610(SourceWindow, AssemblyID, PartID)
            Case 611
                DisplayInList = CSAssemblyPartFiltering_Case611(SourceWindow, AssemblyID, PartID)
            Case 612
                DisplayInList = CSAssemblyPartFiltering_Case612(SourceWindow, AssemblyID, PartID)
            ' The values 602 and 603 lie between 601 and 604 but have no Case. A call with PartID
            ' 602 keeps the default True, unlike its neighbours 601 and 604, which ask their own
            ' methods.
            Case 599
                DisplayInList = CSAssemblyPartFiltering_Case599(SourceWindow, AssemblyID, PartID)
            Case 600
                DisplayInList = CSAssemblyPartFiltering_Case600(SourceWindow, AssemblyID, PartID)
            Case 601
                DisplayInList = CSAssemblyPartFiltering_Case601(SourceWindow, AssemblyID, PartID)
            Case 604
                DisplayInList = CSAssemblyPartFiltering_Case604(SourceWindow, AssemblyID, PartID)
            Case 605
                DisplayInList = CSAssemblyPartFiltering_Case605(SourceWindow, AssemblyID, PartID)
            Case 606
                DisplayInList = CSAssemblyPartFiltering_Case606(SourceWindow, AssemblyID, PartID)
            ' In the 580 to 599 range, 587, 588, 595, 596 and 597 have no branch and so always
            ' return True. 589 through 594 and 598 are each routed to their own method.
            Case 589
                DisplayInList = CSAssemblyPartFiltering_Case589(SourceWindow, AssemblyID, PartID)
            Case 591
                DisplayInList = CSAssemblyPartFiltering_Case591(SourceWindow, AssemblyID, PartID)
            Case 592
                DisplayInList = CSAssemblyPartFiltering_Case592(SourceWindow, AssemblyID, PartID)
            Case 593
                DisplayInList = CSAssemblyPartFiltering_Case593(SourceWindow, AssemblyID, PartID)
            Case 594
                DisplayInList = CSAssemblyPartFiltering_Case594(SourceWindow, AssemblyID, PartID)
            Case 598
                DisplayInList = CSAssemblyPartFiltering_Case598(SourceWindow, AssemblyID, PartID)
            Case 583
                DisplayInList = CSAssemblyPartFiltering_Case583(SourceWindow, AssemblyID, PartID)
            Case 584
                DisplayInList = CSAssemblyPartFiltering_Case584(SourceWindow, AssemblyID, PartID)
            Case 585
                DisplayInList = CSAssemblyPartFiltering_Case585(SourceWindow, AssemblyID, PartID)
            Case 586
                DisplayInList = CSAssemblyPartFiltering_Case586(SourceWindow, AssemblyID, PartID)
            Case 590
                DisplayInList = CSAssemblyPartFiltering_Case590(SourceWindow, AssemblyID, PartID)
            ' 550 and 549 are listed ahead of the 570s, and 551 has no branch anywhere in the
            ' Select Case. PartID 551 therefore returns True while 550 and 552 are decided by
            ' their methods.
            Case 550
                DisplayInList = CSAssemblyPartFiltering_Case550(SourceWindow, AssemblyID, PartID)
            Case 549
                DisplayInList = CSAssemblyPartFiltering_Case549(SourceWindow, AssemblyID, PartID)
            Case 576
                DisplayInList = CSAssemblyPartFiltering_Case576(SourceWindow, AssemblyID, PartID)
            Case 577
                DisplayInList = CSAssemblyPartFiltering_Case577(SourceWindow, AssemblyID, PartID)
            Case 578
                DisplayInList = CSAssemblyPartFiltering_Case578(SourceWindow, AssemblyID, PartID)
            Case 579
                DisplayInList = CSAssemblyPartFiltering_Case579(SourceWindow, AssemblyID, PartID)
            Case 530
                DisplayInList = CSAssemblyPartFiltering_Case530(SourceWindow, AssemblyID, PartID)
            Case 569
                DisplayInList = CSAssemblyPartFiltering_Case569(SourceWindow, AssemblyID, PartID)
            Case 570
                DisplayInList = CSAssemblyPartFiltering_Case570(SourceWindow, AssemblyID, PartID)
            Case 571
                DisplayInList = CSAssemblyPartFiltering_Case571(SourceWindow, AssemblyID, PartID)
            Case 572
                DisplayInList = CSAssemblyPartFiltering_Case572(SourceWindow, AssemblyID, PartID)
            Case 573
                DisplayInList = CSAssemblyPartFiltering_Case573(SourceWindow, AssemblyID, PartID)
            Case 574
                DisplayInList = CSAssemblyPartFiltering_Case574(SourceWindow, AssemblyID, PartID)
            ' In the run from 560 to 566, 564 has no Case and keeps the default True. In the run
            ' from 569 to 579 just above, 575 is likewise unhandled.
            Case 560
                DisplayInList = CSAssemblyPartFiltering_Case560(SourceWindow, AssemblyID, PartID)
            Case 561
                DisplayInList = CSAssemblyPartFiltering_Case561(SourceWindow, AssemblyID, PartID)
            Case 562
                DisplayInList = CSAssemblyPartFiltering_Case562(SourceWindow, AssemblyID, PartID)
            Case 563
                DisplayInList = CSAssemblyPartFiltering_Case563(SourceWindow, AssemblyID, PartID)
            Case 565
                DisplayInList = CSAssemblyPartFiltering_Case565(SourceWindow, AssemblyID, PartID)
            Case 566
                DisplayInList = CSAssemblyPartFiltering_Case566(SourceWindow, AssemblyID, PartID)
            Case 554
                DisplayInList = CSAssemblyPartFiltering_Case554(SourceWindow, AssemblyID, PartID)
            Case 555
                DisplayInList = CSAssemblyPartFiltering_Case555(SourceWindow, AssemblyID, PartID)
            Case 556
                DisplayInList = CSAssemblyPartFiltering_Case556(SourceWindow, AssemblyID, PartID)
            Case 558
                DisplayInList = CSAssemblyPartFiltering_Case558(SourceWindow, AssemblyID, PartID)
            Case 559
                DisplayInList = CSAssemblyPartFiltering_Case559(SourceWindow, AssemblyID, PartID)
            Case 557
                DisplayInList = CSAssemblyPartFiltering_Case557(SourceWindow, AssemblyID, PartID)
            Case 545
                DisplayInList = CSAssemblyPartFiltering_Case545(SourceWindow, AssemblyID, PartID)
            Case 546
                DisplayInList = CSAssemblyPartFiltering_Case546(SourceWindow, AssemblyID, PartID)
            Case 547
                DisplayInList = CSAssemblyPartFiltering_Case547(SourceWindow, AssemblyID, PartID)
            Case 548
                DisplayInList = CSAssemblyPartFiltering_Case548(SourceWindow, AssemblyID, PartID)
            Case 553
                DisplayInList = CSAssemblyPartFiltering_Case553(SourceWindow, AssemblyID, PartID)
            Case 552
                DisplayInList = CSAssemblyPartFiltering_Case552(SourceWindow, AssemblyID, PartID)
            ' 538 is listed before 512 and 513, which shows again that Case order does not follow
            ' the numbers. Reordering these lines changes nothing while each value appears once.
            Case 538
                DisplayInList = CSAssemblyPartFiltering_Case538(SourceWindow, AssemblyID, PartID)
            Case 512
                DisplayInList = CSAssemblyPartFiltering_Case512(SourceWindow, AssemblyID, PartID)
            Case 513
                DisplayInList = CSAssemblyPartFiltering_Case513(SourceWindow, AssemblyID, PartID)
            Case 542
                DisplayInList = CSAssemblyPartFiltering_Case542(SourceWindow, AssemblyID, PartID)
            Case 543
                DisplayInList = CSAssemblyPartFiltering_Case543(SourceWindow, AssemblyID, PartID)
            Case 544
                DisplayInList = CSAssemblyPartFiltering_Case544(SourceWindow, AssemblyID, PartID)
            Case 534
                DisplayInList = CSAssemblyPartFiltering_Case534(SourceWindow, AssemblyID, PartID)
            Case 535
                DisplayInList = CSAssemblyPartFiltering_Case535(SourceWindow, AssemblyID, PartID)
            Case 537
                DisplayInList = CSAssemblyPartFiltering_Case537(SourceWindow, AssemblyID, PartID)
            Case 536
                DisplayInList = CSAssemblyPartFiltering_Case536(SourceWindow, AssemblyID, PartID)
            Case 539
                DisplayInList = CSAssemblyPartFiltering_Case539(SourceWindow, AssemblyID, PartID)
            Case 540
                DisplayInList = CSAssemblyPartFiltering_Case540(SourceWindow, AssemblyID, PartID)
            Case 527
                DisplayInList = CSAssemblyPartFiltering_Case527(SourceWindow, AssemblyID, PartID)
            Case 526
                DisplayInList = CSAssemblyPartFiltering_Case526(SourceWindow, AssemblyID, PartID)
            Case 528
                DisplayInList = CSAssemblyPartFiltering_Case528(SourceWindow, AssemblyID, PartID)
            Case 529
                DisplayInList = CSAssemblyPartFiltering_Case529(SourceWindow, AssemblyID, PartID)
            Case 532
                DisplayInList = CSAssemblyPartFiltering_Case532(SourceWindow, AssemblyID, PartID)
            Case 533
                DisplayInList = CSAssemblyPartFiltering_Case533(SourceWindow, AssemblyID, PartID)
            Case 521
                DisplayInList = CSAssemblyPartFiltering_Case521(SourceWindow, AssemblyID, PartID)
            Case 523
                DisplayInList = CSAssemblyPartFiltering_Case523(SourceWindow, AssemblyID, PartID)
            Case 522
                DisplayInList = CSAssemblyPartFiltering_Case522(SourceWindow, AssemblyID, PartID)
            Case 524
                DisplayInList = CSAssemblyPartFiltering_Case524(SourceWindow, AssemblyID, PartID)
            Case 520
                DisplayInList = CSAssemblyPartFiltering_Case520(SourceWindow, AssemblyID, PartID)
            Case 525
                DisplayInList = CSAssemblyPartFiltering_Case525(SourceWindow, AssemblyID, PartID)
            Case 469
                DisplayInList = CSAssemblyPartFiltering_Case469(SourceWindow, AssemblyID, PartID)
            Case 474
                DisplayInList = CSAssemblyPartFiltering_Case474(SourceWindow, AssemblyID, PartID)
            Case 468
                DisplayInList = CSAssemblyPartFiltering_Case468(SourceWindow, AssemblyID, PartID)
            Case 516
                DisplayInList = CSAssemblyPartFiltering_Case516(SourceWindow, AssemblyID, PartID)
            Case 517
                DisplayInList = CSAssemblyPartFiltering_Case517(SourceWindow, AssemblyID, PartID)
            Case 518
                DisplayInList = CSAssemblyPartFiltering_Case518(SourceWindow, AssemblyID, PartID)
            Case 508
                DisplayInList = CSAssemblyPartFiltering_Case508(SourceWindow, AssemblyID, PartID)
            Case 509
                DisplayInList = CSAssemblyPartFiltering_Case509(SourceWindow, AssemblyID, PartID)
            Case 510
                DisplayInList = CSAssemblyPartFiltering_Case510(SourceWindow, AssemblyID, PartID)
            Case 511
                DisplayInList = CSAssemblyPartFiltering_Case511(SourceWindow, AssemblyID, PartID)
            ' 400 appears here between 511 and 499, far from the other 400-range values further
            ' down. It still matches only PartID 400 exactly, and its place in the list has no
            ' effect on the result.
            Case 400
                DisplayInList = CSAssemblyPartFiltering_Case400(SourceWindow, AssemblyID, PartID)
            Case 499
                DisplayInList = CSAssemblyPartFiltering_Case499(SourceWindow, AssemblyID, PartID)
            Case 504
                DisplayInList = CSAssemblyPartFiltering_Case504(SourceWindow, AssemblyID, PartID)
            Case 503
                DisplayInList = CSAssemblyPartFiltering_Case503(SourceWindow, AssemblyID, PartID)
            Case 505
                DisplayInList = CSAssemblyPartFiltering_Case505(SourceWindow, AssemblyID, PartID)
            Case 506
                DisplayInList = CSAssemblyPartFiltering_Case506(SourceWindow, AssemblyID, PartID)
            Case 507
                DisplayInList = CSAssemblyPartFiltering_Case507(SourceWindow, AssemblyID, PartID)
            Case 501
                DisplayInList = CSAssemblyPartFiltering_Case501(SourceWindow, AssemblyID, PartID)
            Case 495
                DisplayInList = CSAssemblyPartFiltering_Case495(SourceWindow, AssemblyID, PartID)
            Case 433
                DisplayInList = CSAssemblyPartFiltering_Case433(SourceWindow, AssemblyID, PartID)
            Case 489
                DisplayInList = CSAssemblyPartFiltering_Case489(SourceWindow, AssemblyID, PartID)
            Case 490
                DisplayInList = CSAssemblyPartFiltering_Case490(SourceWindow, AssemblyID, PartID)
            Case 491
                DisplayInList = CSAssemblyPartFiltering_Case491(SourceWindow, AssemblyID, PartID)
            Case 492
                DisplayInList = CSAssemblyPartFiltering_Case492(SourceWindow, AssemblyID, PartID)
            Case 481
                DisplayInList = CSAssemblyPartFiltering_Case481(SourceWindow, AssemblyID, PartID)
            Case 487
                DisplayInList = CSAssemblyPartFiltering_Case487(SourceWindow, AssemblyID, PartID)
            Case 486
                DisplayInList = CSAssemblyPartFiltering_Case486(SourceWindow, AssemblyID, PartID)
            Case 485
                DisplayInList = CSAssemblyPartFiltering_Case485(SourceWindow, AssemblyID, PartID)
            Case 484
                DisplayInList = CSAssemblyPartFiltering_Case484(SourceWindow, AssemblyID, PartID)
            Case 488
                DisplayInList = CSAssemblyPartFiltering_Case488(SourceWindow, AssemblyID, PartID)
            Case 477
                DisplayInList = CSAssemblyPartFiltering_Case477(SourceWindow, AssemblyID, PartID)
            Case 479
                DisplayInList = CSAssemblyPartFiltering_Case479(SourceWindow, AssemblyID, PartID)
            Case 478
                DisplayInList = CSAssemblyPartFiltering_Case478(SourceWindow, AssemblyID, PartID)
            Case 482
                DisplayInList = CSAssemblyPartFiltering_Case482(SourceWindow, AssemblyID, PartID)
            Case 483
                DisplayInList = CSAssemblyPartFiltering_Case483(SourceWindow, AssemblyID, PartID)
            Case 480
                DisplayInList = CSAssemblyPartFiltering_Case480(SourceWindow, AssemblyID, PartID)
            Case 467
                DisplayInList = CSAssemblyPartFiltering_Case467(SourceWindow, AssemblyID, PartID)
            Case 471
                DisplayInList = CSAssemblyPartFiltering_Case471(SourceWindow, AssemblyID, PartID)
            Case 470
                DisplayInList = CSAssemblyPartFiltering_Case470(SourceWindow, AssemblyID, PartID)
            Case 473
                DisplayInList = CSAssemblyPartFiltering_Case473(SourceWindow, AssemblyID, PartID)
            Case 472
                DisplayInList = CSAssemblyPartFiltering_Case472(SourceWindow, AssemblyID, PartID)
            Case 476
                DisplayInList = CSAssemblyPartFiltering_Case476(SourceWindow, AssemblyID, PartID)
            Case 453
                DisplayInList = CSAssemblyPartFiltering_Case453(SourceWindow, AssemblyID, PartID)
            Case 447
                DisplayInList = CSAssemblyPartFiltering_Case447(SourceWindow, AssemblyID, PartID)
            Case 457
                DisplayInList = CSAssemblyPartFiltering_Case457(SourceWindow, AssemblyID, PartID)
            Case 459
                DisplayInList = CSAssemblyPartFiltering_Case459(SourceWindow, AssemblyID, PartID)
            Case 458
                DisplayInList = CSAssemblyPartFiltering_Case458(SourceWindow, AssemblyID, PartID)
            Case 466
                DisplayInList = CSAssemblyPartFiltering_Case466(SourceWindow, AssemblyID, PartID)
            Case 462
                DisplayInList = CSAssemblyPartFiltering_Case462(SourceWindow, AssemblyID, PartID)
            Case 463
                DisplayInList = CSAssemblyPartFiltering_Case463(SourceWindow, AssemblyID, PartID)
            Case 455
                DisplayInList = CSAssemblyPartFiltering_Case455(SourceWindow, AssemblyID, PartID)
            Case 454
                DisplayInList = CSAssemblyPartFiltering_Case454(SourceWindow, AssemblyID, PartID)
            Case 456
                DisplayInList = CSAssemblyPartFiltering_Case456(SourceWindow, AssemblyID, PartID)
            Case 452
                DisplayInList = CSAssemblyPartFiltering_Case452(SourceWindow, AssemblyID, PartID)
            Case 451
                DisplayInList = CSAssemblyPartFiltering_Case451(SourceWindow, AssemblyID, PartID)
            Case 449
                DisplayInList = CSAssemblyPartFiltering_Case449(SourceWindow, AssemblyID, PartID)
            Case 450
                DisplayInList = CSAssemblyPartFiltering_Case450(SourceWindow, AssemblyID, PartID)
            Case 448
                DisplayInList = CSAssemblyPartFiltering_Case448(SourceWindow, AssemblyID, PartID)
            Case 460
                DisplayInList = CSAssemblyPartFiltering_Case460(SourceWindow, AssemblyID, PartID)
            Case 461
                DisplayInList = CSAssemblyPartFiltering_Case461(SourceWindow, AssemblyID, PartID)
            ' 390 is routed here, separately from 391 further down. The two lines are independent
            ' branches with their own methods, so changing one does not affect the other.
            Case 390
                DisplayInList = CSAssemblyPartFiltering_Case390(SourceWindow, AssemblyID, PartID)
            Case 434
                DisplayInList = CSAssemblyPartFiltering_Case434(SourceWindow, AssemblyID, PartID)
            Case 436
                DisplayInList = CSAssemblyPartFiltering_Case436(SourceWindow, AssemblyID, PartID)
            Case 418
                DisplayInList = CSAssemblyPartFiltering_Case418(SourceWindow, AssemblyID, PartID)
            Case 431
                DisplayInList = CSAssemblyPartFiltering_Case431(SourceWindow, AssemblyID, PartID)
            Case 446
                DisplayInList = CSAssemblyPartFiltering_Case446(SourceWindow, AssemblyID, PartID)
            Case 440
                DisplayInList = CSAssemblyPartFiltering_Case440(SourceWindow, AssemblyID, PartID)
            Case 441
                DisplayInList = CSAssemblyPartFiltering_Case441(SourceWindow, AssemblyID, PartID)
            Case 442
                DisplayInList = CSAssemblyPartFiltering_Case442(SourceWindow, AssemblyID, PartID)
            Case 443
                DisplayInList = CSAssemblyPartFiltering_Case443(SourceWindow, AssemblyID, PartID)
            Case 444
                DisplayInList = CSAssemblyPartFiltering_Case444(SourceWindow, AssemblyID, PartID)
            Case 445
                DisplayInList = CSAssemblyPartFiltering_Case445(SourceWindow, AssemblyID, PartID)
            Case 377
                DisplayInList = CSAssemblyPartFiltering_Case377(SourceWindow, AssemblyID, PartID)
            Case 392
                DisplayInList = CSAssemblyPartFiltering_Case392(SourceWindow, AssemblyID, PartID)
            Case 380
                DisplayInList = CSAssemblyPartFiltering_Case380(SourceWindow, AssemblyID, PartID)
            Case 393
                DisplayInList = CSAssemblyPartFiltering_Case393(SourceWindow, AssemblyID, PartID)
            Case 394
                DisplayInList = CSAssemblyPartFiltering_Case394(SourceWindow, AssemblyID, PartID)
            Case 439
                DisplayInList = CSAssemblyPartFiltering_Case439(SourceWindow, AssemblyID, PartID)
            Case 429
                DisplayInList = CSAssemblyPartFiltering_Case429(SourceWindow, AssemblyID, PartID)
            Case 432
                DisplayInList = CSAssemblyPartFiltering_Case432(SourceWindow, AssemblyID, PartID)
            Case 435
                DisplayInList = CSAssemblyPartFiltering_Case435(SourceWindow, AssemblyID, PartID)
            Case 438
                DisplayInList = CSAssemblyPartFiltering_Case438(SourceWindow, AssemblyID, PartID)
            Case 410
                DisplayInList = CSAssemblyPartFiltering_Case410(SourceWindow, AssemblyID, PartID)
            Case 376
                DisplayInList = CSAssemblyPartFiltering_Case376(SourceWindow, AssemblyID, PartID)
            Case 425
                DisplayInList = CSAssemblyPartFiltering_Case425(SourceWindow, AssemblyID, PartID)
            Case 426
                DisplayInList = CSAssemblyPartFiltering_Case426(SourceWindow, AssemblyID, PartID)
            Case 405
                DisplayInList = CSAssemblyPartFiltering_Case405(SourceWindow, AssemblyID, PartID)
            Case 413
                DisplayInList = CSAssemblyPartFiltering_Case413(SourceWindow, AssemblyID, PartID)
            Case 428
                DisplayInList = CSAssemblyPartFiltering_Case428(SourceWindow, AssemblyID, PartID)
            Case 430
                DisplayInList = CSAssemblyPartFiltering_Case430(SourceWindow, AssemblyID, PartID)
            Case 424
                DisplayInList = CSAssemblyPartFiltering_Case424(SourceWindow, AssemblyID, PartID)
            Case 421
                DisplayInList = CSAssemblyPartFiltering_Case421(SourceWindow, AssemblyID, PartID)
            Case 423
                DisplayInList = CSAssemblyPartFiltering_Case423(SourceWindow, AssemblyID, PartID)
            Case 422
                DisplayInList = CSAssemblyPartFiltering_Case422(SourceWindow, AssemblyID, PartID)
            Case 407
                DisplayInList = CSAssemblyPartFiltering_Case407(SourceWindow, AssemblyID, PartID)
            Case 427
                DisplayInList = CSAssemblyPartFiltering_Case427(SourceWindow, AssemblyID, PartID)
            Case 409
                DisplayInList = CSAssemblyPartFiltering_Case409(SourceWindow, AssemblyID, PartID)
            Case 404
                DisplayInList = CSAssemblyPartFiltering_Case404(SourceWindow, AssemblyID, PartID)
            Case 415
                DisplayInList = CSAssemblyPartFiltering_Case415(SourceWindow, AssemblyID, PartID)
            Case 417
                DisplayInList = CSAssemblyPartFiltering_Case417(SourceWindow, AssemblyID, PartID)
            Case 395
                DisplayInList = CSAssemblyPartFiltering_Case395(SourceWindow, AssemblyID, PartID)
            Case 408
                DisplayInList = CSAssemblyPartFiltering_Case408(SourceWindow, AssemblyID, PartID)
            Case 381
                DisplayInList = CSAssemblyPartFiltering_Case381(SourceWindow, AssemblyID, PartID)
            Case 406
                DisplayInList = CSAssemblyPartFiltering_Case406(SourceWindow, AssemblyID, PartID)
            Case 414
                DisplayInList = CSAssemblyPartFiltering_Case414(SourceWindow, AssemblyID, PartID)
            Case 416
                DisplayInList = CSAssemblyPartFiltering_Case416(SourceWindow, AssemblyID, PartID)
            Case 398
                DisplayInList = CSAssemblyPartFiltering_Case398(SourceWindow, AssemblyID, PartID)
            Case 399
                DisplayInList = CSAssemblyPartFiltering_Case399(SourceWindow, AssemblyID, PartID)
            Case 401
                DisplayInList = CSAssemblyPartFiltering_Case401(SourceWindow, AssemblyID, PartID)
            Case 403
                DisplayInList = CSAssemblyPartFiltering_Case403(SourceWindow, AssemblyID, PartID)
            Case 411
                DisplayInList = CSAssemblyPartFiltering_Case411(SourceWindow, AssemblyID, PartID)
            Case 412
                DisplayInList = CSAssemblyPartFiltering_Case412(SourceWindow, AssemblyID, PartID)
            Case 388
                DisplayInList = CSAssemblyPartFiltering_Case388(SourceWindow, AssemblyID, PartID)
            Case 389
                DisplayInList = CSAssemblyPartFiltering_Case389(SourceWindow, AssemblyID, PartID)
            Case 385
                DisplayInList = CSAssemblyPartFiltering_Case385(SourceWindow, AssemblyID, PartID)
            Case 391
                DisplayInList = CSAssemblyPartFiltering_Case391(SourceWindow, AssemblyID, PartID)
            Case 396
                DisplayInList = CSAssemblyPartFiltering_Case396(SourceWindow, AssemblyID, PartID)
            Case 397
                DisplayInList = CSAssemblyPartFiltering_Case397(SourceWindow, AssemblyID, PartID)
            Case 374
                DisplayInList = CSAssemblyPartFiltering_Case374(SourceWindow, AssemblyID, PartID)
            Case 382
                DisplayInList = CSAssemblyPartFiltering_Case382(SourceWindow, AssemblyID, PartID)
            Case 383
                DisplayInList = CSAssemblyPartFiltering_Case383(SourceWindow, AssemblyID, PartID)
            Case 384
                DisplayInList = CSAssemblyPartFiltering_Case384(SourceWindow, AssemblyID, PartID)
            Case 386
                DisplayInList = CSAssemblyPartFiltering_Case386(SourceWindow, AssemblyID, PartID)
            Case 387
                DisplayInList = CSAssemblyPartFiltering_Case387(SourceWindow, AssemblyID, PartID)
            Case 357
                DisplayInList = CSAssemblyPartFiltering_Case357(SourceWindow, AssemblyID, PartID)
            Case 371
                DisplayInList = CSAssemblyPartFiltering_Case371(SourceWindow, AssemblyID, PartID)
            Case 372
                DisplayInList = CSAssemblyPartFiltering_Case372(SourceWindow, AssemblyID, PartID)
            Case 373
                DisplayInList = CSAssemblyPartFiltering_Case373(SourceWindow, AssemblyID, PartID)
            Case 375
                DisplayInList = CSAssemblyPartFiltering_Case375(SourceWindow, AssemblyID, PartID)
            Case 348
                DisplayInList = CSAssemblyPartFiltering_Case348(SourceWindow, AssemblyID, PartID)
            Case 349
                DisplayInList = CSAssemblyPartFiltering_Case349(SourceWindow, AssemblyID, PartID)
            Case 362
                DisplayInList = CSAssemblyPartFiltering_Case362(SourceWindow, AssemblyID, PartID)
            Case 363
                DisplayInList = CSAssemblyPartFiltering_Case363(SourceWindow, AssemblyID, PartID)
            Case 364
                DisplayInList = CSAssemblyPartFiltering_Case364(SourceWindow, AssemblyID, PartID)
            Case 356
                DisplayInList = CSAssemblyPartFiltering_Case356(SourceWindow, AssemblyID, PartID)
            Case 354
                DisplayInList = CSAssemblyPartFiltering_Case354(SourceWindow, AssemblyID, PartID)
            Case 355
                DisplayInList = CSAssemblyPartFiltering_Case355(SourceWindow, AssemblyID, PartID)
            Case 360
                DisplayInList = CSAssemblyPartFiltering_Case360(SourceWindow, AssemblyID, PartID)
            Case 359
                DisplayInList = CSAssemblyPartFiltering_Case359(SourceWindow, AssemblyID, PartID)
            Case 347
                DisplayInList = CSAssemblyPartFiltering_Case347(SourceWindow, AssemblyID, PartID)
            Case 361
                DisplayInList = CSAssemblyPartFiltering_Case361(SourceWindow, AssemblyID, PartID)
            Case 344
                DisplayInList = CSAssemblyPartFiltering_Case344(SourceWindow, AssemblyID, PartID)
            Case 345
                DisplayInList = CSAssemblyPartFiltering_Case345(SourceWindow, AssemblyID, PartID)
            Case 351
                DisplayInList = CSAssemblyPartFiltering_Case351(SourceWindow, AssemblyID, PartID)
            Case 353
                DisplayInList = CSAssemblyPartFiltering_Case353(SourceWindow, AssemblyID, PartID)
            Case 358
                DisplayInList = CSAssemblyPartFiltering_Case358(SourceWindow, AssemblyID, PartID)
            Case 339
                DisplayInList = CSAssemblyPartFiltering_Case339(SourceWindow, AssemblyID, PartID)
            Case 341
                DisplayInList = CSAssemblyPartFiltering_Case341(SourceWindow, AssemblyID, PartID)
            Case 342
                DisplayInList = CSAssemblyPartFiltering_Case342(SourceWindow, AssemblyID, PartID)
            Case 343
                DisplayInList = CSAssemblyPartFiltering_Case343(SourceWindow, AssemblyID, PartID)
            ' From here the values jump around widely, from 280 down to 51 and 19 and back up to
            ' 337. A search for a value has to cover the whole Select Case rather than assume a
            ' sorted range.
            Case 280
                DisplayInList = CSAssemblyPartFiltering_Case280(SourceWindow, AssemblyID, PartID)
            Case 51
                DisplayInList = CSAssemblyPartFiltering_Case51(SourceWindow, AssemblyID, PartID)
            ' 19 is the only branch between 16 and 22. PartIDs 17, 18, 20 and 21 keep the default
            ' True.
            Case 19
                DisplayInList = CSAssemblyPartFiltering_Case19(SourceWindow, AssemblyID, PartID)
            Case 337
                DisplayInList = CSAssemblyPartFiltering_Case337(SourceWindow, AssemblyID, PartID)
            Case 338
                DisplayInList = CSAssemblyPartFiltering_Case338(SourceWindow, AssemblyID, PartID)
            Case 290
                DisplayInList = CSAssemblyPartFiltering_Case290(SourceWindow, AssemblyID, PartID)
            Case 282
                DisplayInList = CSAssemblyPartFiltering_Case282(SourceWindow, AssemblyID, PartID)
            Case 283
                DisplayInList = CSAssemblyPartFiltering_Case283(SourceWindow, AssemblyID, PartID)
            Case 279
                DisplayInList = CSAssemblyPartFiltering_Case279(SourceWindow, AssemblyID, PartID)
            Case 292
                DisplayInList = CSAssemblyPartFiltering_Case292(SourceWindow, AssemblyID, PartID)
            Case 317
                DisplayInList = CSAssemblyPartFiltering_Case317(SourceWindow, AssemblyID, PartID)
            Case 298
                DisplayInList = CSAssemblyPartFiltering_Case298(SourceWindow, AssemblyID, PartID)
            Case 295
                DisplayInList = CSAssemblyPartFiltering_Case295(SourceWindow, AssemblyID, PartID)
            Case 296
                DisplayInList = CSAssemblyPartFiltering_Case296(SourceWindow, AssemblyID, PartID)
            Case 299
                DisplayInList = CSAssemblyPartFiltering_Case299(SourceWindow, AssemblyID, PartID)
            Case 315
                DisplayInList = CSAssemblyPartFiltering_Case315(SourceWindow, AssemblyID, PartID)
            Case 316
                DisplayInList = CSAssemblyPartFiltering_Case316(SourceWindow, AssemblyID, PartID)
            Case 312
                DisplayInList = CSAssemblyPartFiltering_Case312(SourceWindow, AssemblyID, PartID)
            Case 301
                DisplayInList = CSAssemblyPartFiltering_Case301(SourceWindow, AssemblyID, PartID)
            Case 320
                DisplayInList = CSAssemblyPartFiltering_Case320(SourceWindow, AssemblyID, PartID)
            Case 321
                DisplayInList = CSAssemblyPartFiltering_Case321(SourceWindow, AssemblyID, PartID)
            Case 322
                DisplayInList = CSAssemblyPartFiltering_Case322(SourceWindow, AssemblyID, PartID)
            Case 294
                DisplayInList = CSAssemblyPartFiltering_Case294(SourceWindow, AssemblyID, PartID)
            Case 308
                DisplayInList = CSAssemblyPartFiltering_Case308(SourceWindow, AssemblyID, PartID)
            Case 291
                DisplayInList = CSAssemblyPartFiltering_Case291(SourceWindow, AssemblyID, PartID)
            Case 281
                DisplayInList = CSAssemblyPartFiltering_Case281(SourceWindow, AssemblyID, PartID)
            Case 303
                DisplayInList = CSAssemblyPartFiltering_Case303(SourceWindow, AssemblyID, PartID)
            Case 302
                DisplayInList = CSAssemblyPartFiltering_Case302(SourceWindow, AssemblyID, PartID)
            Case 324
                DisplayInList = CSAssemblyPartFiltering_Case324(SourceWindow, AssemblyID, PartID)
            Case 297
                DisplayInList = CSAssemblyPartFiltering_Case297(SourceWindow, AssemblyID, PartID)
            ' 39 and 43 sit among the 100s and 200s instead of with the other values below 50.
            ' Values such as 41 and 42 have no Case anywhere and return True.
            Case 39
                DisplayInList = CSAssemblyPartFiltering_Case39(SourceWindow, AssemblyID, PartID)
            Case 43
                DisplayInList = CSAssemblyPartFiltering_Case43(SourceWindow, AssemblyID, PartID)
            Case 148
                DisplayInList = CSAssemblyPartFiltering_Case148(SourceWindow, AssemblyID, PartID)
            Case 138
                DisplayInList = CSAssemblyPartFiltering_Case138(SourceWindow, AssemblyID, PartID)
            Case 259
                DisplayInList = CSAssemblyPartFiltering_Case259(SourceWindow, AssemblyID, PartID)
            Case 262
                DisplayInList = CSAssemblyPartFiltering_Case262(SourceWindow, AssemblyID, PartID)
            Case 264
                DisplayInList = CSAssemblyPartFiltering_Case264(SourceWindow, AssemblyID, PartID)
            Case 261
                DisplayInList = CSAssemblyPartFiltering_Case261(SourceWindow, AssemblyID, PartID)
            Case 109
                DisplayInList = CSAssemblyPartFiltering_Case109(SourceWindow, AssemblyID, PartID)
            Case 110
                DisplayInList = CSAssemblyPartFiltering_Case110(SourceWindow, AssemblyID, PartID)
            ' 95 is listed apart from 94 and 96, which appear later in the list. All three still
            ' reach their own methods, while 97, 98 and 99 fall through to True.
            Case 95
                DisplayInList = CSAssemblyPartFiltering_Case95(SourceWindow, AssemblyID, PartID)
            Case 335
                DisplayInList = CSAssemblyPartFiltering_Case335(SourceWindow, AssemblyID, PartID)
            Case 329
                DisplayInList = CSAssemblyPartFiltering_Case329(SourceWindow, AssemblyID, PartID)
            Case 333
                DisplayInList = CSAssemblyPartFiltering_Case333(SourceWindow, AssemblyID, PartID)
            Case 71
                DisplayInList = CSAssemblyPartFiltering_Case71(SourceWindow, AssemblyID, PartID)
            Case 273
                DisplayInList = CSAssemblyPartFiltering_Case273(SourceWindow, AssemblyID, PartID)
            Case 274
                DisplayInList = CSAssemblyPartFiltering_Case274(SourceWindow, AssemblyID, PartID)
            Case 275
                DisplayInList = CSAssemblyPartFiltering_Case275(SourceWindow, AssemblyID, PartID)
            Case 277
                DisplayInList = CSAssemblyPartFiltering_Case277(SourceWindow, AssemblyID, PartID)
            Case 278
                DisplayInList = CSAssemblyPartFiltering_Case278(SourceWindow, AssemblyID, PartID)
            Case 266
                DisplayInList = CSAssemblyPartFiltering_Case266(SourceWindow, AssemblyID, PartID)
            Case 267
                DisplayInList = CSAssemblyPartFiltering_Case267(SourceWindow, AssemblyID, PartID)
            Case 268
                DisplayInList = CSAssemblyPartFiltering_Case268(SourceWindow, AssemblyID, PartID)
            Case 269
                DisplayInList = CSAssemblyPartFiltering_Case269(SourceWindow, AssemblyID, PartID)
            Case 270
                DisplayInList = CSAssemblyPartFiltering_Case270(SourceWindow, AssemblyID, PartID)
            Case 272
                DisplayInList = CSAssemblyPartFiltering_Case272(SourceWindow, AssemblyID, PartID)
            Case 251
                DisplayInList = CSAssemblyPartFiltering_Case251(SourceWindow, AssemblyID, PartID)
            Case 252
                DisplayInList = CSAssemblyPartFiltering_Case252(SourceWindow, AssemblyID, PartID)
            Case 253
                DisplayInList = CSAssemblyPartFiltering_Case253(SourceWindow, AssemblyID, PartID)
            Case 254
                DisplayInList = CSAssemblyPartFiltering_Case254(SourceWindow, AssemblyID, PartID)
            Case 260
                DisplayInList = CSAssemblyPartFiltering_Case260(SourceWindow, AssemblyID, PartID)
            Case 265
                DisplayInList = CSAssemblyPartFiltering_Case265(SourceWindow, AssemblyID, PartID)
            Case 241
                DisplayInList = CSAssemblyPartFiltering_Case241(SourceWindow, AssemblyID, PartID)
            Case 242
                DisplayInList = CSAssemblyPartFiltering_Case242(SourceWindow, AssemblyID, PartID)
            Case 243
                DisplayInList = CSAssemblyPartFiltering_Case243(SourceWindow, AssemblyID, PartID)
            Case 244
                DisplayInList = CSAssemblyPartFiltering_Case244(SourceWindow, AssemblyID, PartID)
            Case 249
                DisplayInList = CSAssemblyPartFiltering_Case249(SourceWindow, AssemblyID, PartID)
            Case 250
                DisplayInList = CSAssemblyPartFiltering_Case250(SourceWindow, AssemblyID, PartID)
            Case 207
                DisplayInList = CSAssemblyPartFiltering_Case207(SourceWindow, AssemblyID, PartID)
            Case 214
                DisplayInList = CSAssemblyPartFiltering_Case214(SourceWindow, AssemblyID, PartID)
            Case 215
                DisplayInList = CSAssemblyPartFiltering_Case215(SourceWindow, AssemblyID, PartID)
            Case 216
                DisplayInList = CSAssemblyPartFiltering_Case216(SourceWindow, AssemblyID, PartID)
            Case 217
                DisplayInList = CSAssemblyPartFiltering_Case217(SourceWindow, AssemblyID, PartID)
            Case 236
                DisplayInList = CSAssemblyPartFiltering_Case236(SourceWindow, AssemblyID, PartID)
            Case 198
                DisplayInList = CSAssemblyPartFiltering_Case198(SourceWindow, AssemblyID, PartID)
            Case 203
                DisplayInList = CSAssemblyPartFiltering_Case203(SourceWindow, AssemblyID, PartID)
            Case 205
                DisplayInList = CSAssemblyPartFiltering_Case205(SourceWindow, AssemblyID, PartID)
            Case 182
                DisplayInList = CSAssemblyPartFiltering_Case182(SourceWindow, AssemblyID, PartID)
            Case 184
                DisplayInList = CSAssemblyPartFiltering_Case184(SourceWindow, AssemblyID, PartID)
            Case 187
                DisplayInList = CSAssemblyPartFiltering_Case187(SourceWindow, AssemblyID, PartID)
            Case 192
                DisplayInList = CSAssemblyPartFiltering_Case192(SourceWindow, AssemblyID, PartID)
            Case 193
                DisplayInList = CSAssemblyPartFiltering_Case193(SourceWindow, AssemblyID, PartID)
            Case 194
                DisplayInList = CSAssemblyPartFiltering_Case194(SourceWindow, AssemblyID, PartID)
            Case 143
                DisplayInList = CSAssemblyPartFiltering_Case143(SourceWindow, AssemblyID, PartID)
            Case 150
                DisplayInList = CSAssemblyPartFiltering_Case150(SourceWindow, AssemblyID, PartID)
            Case 155
                DisplayInList = CSAssemblyPartFiltering_Case155(SourceWindow, AssemblyID, PartID)
            Case 156
                DisplayInList = CSAssemblyPartFiltering_Case156(SourceWindow, AssemblyID, PartID)
            Case 158
                DisplayInList = CSAssemblyPartFiltering_Case158(SourceWindow, AssemblyID, PartID)
            Case 179
                DisplayInList = CSAssemblyPartFiltering_Case179(SourceWindow, AssemblyID, PartID)
            Case 128
                DisplayInList = CSAssemblyPartFiltering_Case128(SourceWindow, AssemblyID, PartID)
            Case 129
                DisplayInList = CSAssemblyPartFiltering_Case129(SourceWindow, AssemblyID, PartID)
            Case 133
                DisplayInList = CSAssemblyPartFiltering_Case133(SourceWindow, AssemblyID, PartID)
            Case 137
                DisplayInList = CSAssemblyPartFiltering_Case137(SourceWindow, AssemblyID, PartID)
            Case 141
                DisplayInList = CSAssemblyPartFiltering_Case141(SourceWindow, AssemblyID, PartID)
            Case 142
                DisplayInList = CSAssemblyPartFiltering_Case142(SourceWindow, AssemblyID, PartID)
            Case 96
                DisplayInList = CSAssemblyPartFiltering_Case96(SourceWindow, AssemblyID, PartID)
            Case 100
                DisplayInList = CSAssemblyPartFiltering_Case100(SourceWindow, AssemblyID, PartID)
            Case 105
                DisplayInList = CSAssemblyPartFiltering_Case105(SourceWindow, AssemblyID, PartID)
            Case 108
                DisplayInList = CSAssemblyPartFiltering_Case108(SourceWindow, AssemblyID, PartID)
            Case 111
                DisplayInList = CSAssemblyPartFiltering_Case111(SourceWindow, AssemblyID, PartID)
            Case 115
                DisplayInList = CSAssemblyPartFiltering_Case115(SourceWindow, AssemblyID, PartID)
            Case 78
                DisplayInList = CSAssemblyPartFiltering_Case78(SourceWindow, AssemblyID, PartID)
            Case 79
                DisplayInList = CSAssemblyPartFiltering_Case79(SourceWindow, AssemblyID, PartID)
            Case 87
                DisplayInList = CSAssemblyPartFiltering_Case87(SourceWindow, AssemblyID, PartID)
            Case 88
                DisplayInList = CSAssemblyPartFiltering_Case88(SourceWindow, AssemblyID, PartID)
            Case 89
                DisplayInList = CSAssemblyPartFiltering_Case89(SourceWindow, AssemblyID, PartID)
            Case 94
                DisplayInList = CSAssemblyPartFiltering_Case94(SourceWindow, AssemblyID, PartID)
            Case 61
                DisplayInList = CSAssemblyPartFiltering_Case61(SourceWindow, AssemblyID, PartID)
            Case 65
                DisplayInList = CSAssemblyPartFiltering_Case65(SourceWindow, AssemblyID, PartID)
            Case 66
                DisplayInList = CSAssemblyPartFiltering_Case66(SourceWindow, AssemblyID, PartID)
            Case 75
                DisplayInList = CSAssemblyPartFiltering_Case75(SourceWindow, AssemblyID, PartID)
            Case 76
                DisplayInList = CSAssemblyPartFiltering_Case76(SourceWindow, AssemblyID, PartID)
            Case 77
                DisplayInList = CSAssemblyPartFiltering_Case77(SourceWindow, AssemblyID, PartID)
            Case 50
                DisplayInList = CSAssemblyPartFiltering_Case50(SourceWindow, AssemblyID, PartID)
            Case 54
                DisplayInList = CSAssemblyPartFiltering_Case54(SourceWindow, AssemblyID, PartID)
            Case 56
                DisplayInList = CSAssemblyPartFiltering_Case56(SourceWindow, AssemblyID, PartID)
            Case 57
                DisplayInList = CSAssemblyPartFiltering_Case57(SourceWindow, AssemblyID, PartID)
            Case 58
                DisplayInList = CSAssemblyPartFiltering_Case58(SourceWindow, AssemblyID, PartID)
            Case 60
                DisplayInList = CSAssemblyPartFiltering_Case60(SourceWindow, AssemblyID, PartID)
            Case 34
                DisplayInList = CSAssemblyPartFiltering_Case34(SourceWindow, AssemblyID, PartID)
            Case 35
                DisplayInList = CSAssemblyPartFiltering_Case35(SourceWindow, AssemblyID, PartID)
            Case 40
                DisplayInList = CSAssemblyPartFiltering_Case40(SourceWindow, AssemblyID, PartID)
            Case 44
                DisplayInList = CSAssemblyPartFiltering_Case44(SourceWindow, AssemblyID, PartID)
            Case 45
                DisplayInList = CSAssemblyPartFiltering_Case45(SourceWindow, AssemblyID, PartID)
            Case 47
                DisplayInList = CSAssemblyPartFiltering_Case47(SourceWindow, AssemblyID, PartID)
            ' The low values 22 to 33 come last in the list. 24, 25, 27, 28, 30 and 31 are not
            ' handled and return True.
            Case 22
                DisplayInList = CSAssemblyPartFiltering_Case22(SourceWindow, AssemblyID, PartID)
            Case 23
                DisplayInList = CSAssemblyPartFiltering_Case23(SourceWindow, AssemblyID, PartID)
            Case 26
                DisplayInList = CSAssemblyPartFiltering_Case26(SourceWindow, AssemblyID, PartID)
            Case 29
                DisplayInList = CSAssemblyPartFiltering_Case29(SourceWindow, AssemblyID, PartID)
            Case 32
                DisplayInList = CSAssemblyPartFiltering_Case32(SourceWindow, AssemblyID, PartID)
            ' This is the last branch. A PartID that has not matched by this point leaves the
            ' Select Case with DisplayInList unchanged, which is True.
            Case 33
                DisplayInList = CSAssemblyPartFiltering_Case33(SourceWindow, AssemblyID, PartID)
        End Select

        ' The value returned is either the default True or exactly what the one matching method
        ' returned. No two methods are ever combined for a single call.
        Return DisplayInList

    End Function
End Class
