Imports System.Runtime.InteropServices

Namespace Global.Resources
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        Friend Shared EncodedData As Byte()
        Friend Shared DecodedStrings As String()

        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function CachedText0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 11))
        End Function

        Public Shared Function CachedText1() As String
            Return If(DecodedStrings(1), Decode(1, 11, 4))
        End Function

        Public Shared Function CachedText2() As String
            Return If(DecodedStrings(2), Decode(2, 15, 5))
        End Function

        Public Shared Function CachedText3() As String
            Return If(DecodedStrings(3), Decode(3, 20, 4))
        End Function

        Public Shared Function CachedText4() As String
            Return If(DecodedStrings(4), Decode(4, 24, 51))
        End Function

        Public Shared Function CachedText5() As String
            Return If(DecodedStrings(5), Decode(5, 75, 26))
        End Function

        Public Shared Function CachedText6() As String
            Return If(DecodedStrings(6), Decode(6, 101, 14))
        End Function

        Public Shared Function CachedText7() As String
            Return If(DecodedStrings(7), Decode(7, 115, 14))
        End Function

        Public Shared Function CachedText8() As String
            Return If(DecodedStrings(8), Decode(8, 129, 14))
        End Function

        Public Shared Function CachedText9() As String
            Return If(DecodedStrings(9), Decode(9, 143, 15))
        End Function

        Public Shared Function CachedText10() As String
            Return If(DecodedStrings(10), Decode(10, 158, 8))
        End Function

        Public Shared Function CachedText11() As String
            Return If(DecodedStrings(11), Decode(11, 166, 8))
        End Function

        Public Shared Function CachedText12() As String
            Return If(DecodedStrings(12), Decode(12, 174, 10))
        End Function

        Public Shared Function CachedText13() As String
            Return If(DecodedStrings(13), Decode(13, 184, 29))
        End Function

        Public Shared Function CachedText14() As String
            Return If(DecodedStrings(14), Decode(14, 213, 10))
        End Function

        Public Shared Function CachedText15() As String
            Return If(DecodedStrings(15), Decode(15, 223, 18))
        End Function

        Public Shared Function CachedText16() As String
            Return If(DecodedStrings(16), Decode(16, 241, 12))
        End Function

        Public Shared Function CachedText17() As String
            Return If(DecodedStrings(17), Decode(17, 253, 9))
        End Function

        Public Shared Function CachedText18() As String
            Return If(DecodedStrings(18), Decode(18, 262, 13))
        End Function

        Public Shared Function CachedText19() As String
            Return If(DecodedStrings(19), Decode(19, 275, 5))
        End Function

        Public Shared Function CachedText20() As String
            Return If(DecodedStrings(20), Decode(20, 280, 13))
        End Function

        Public Shared Function CachedText21() As String
            Return If(DecodedStrings(21), Decode(21, 293, 6))
        End Function

        Public Shared Function CachedText22() As String
            Return If(DecodedStrings(22), Decode(22, 299, 36))
        End Function

        Public Shared Function CachedText23() As String
            Return If(DecodedStrings(23), Decode(23, 335, 19))
        End Function

        Public Shared Function CachedText24() As String
            Return If(DecodedStrings(24), Decode(24, 354, 6))
        End Function

        Public Shared Function CachedText25() As String
            Return If(DecodedStrings(25), Decode(25, 360, 13))
        End Function

        Public Shared Function CachedText26() As String
            Return If(DecodedStrings(26), Decode(26, 373, 11))
        End Function

        Public Shared Function CachedText27() As String
            Return If(DecodedStrings(27), Decode(27, 384, 12))
        End Function

        Public Shared Function CachedText28() As String
            Return If(DecodedStrings(28), Decode(28, 396, 13))
        End Function

        Public Shared Function CachedText29() As String
            Return If(DecodedStrings(29), Decode(29, 409, 12))
        End Function

        Public Shared Function CachedText30() As String
            Return If(DecodedStrings(30), Decode(30, 421, 5))
        End Function

        Public Shared Function CachedText31() As String
            Return If(DecodedStrings(31), Decode(31, 426, 6))
        End Function

        Public Shared Function CachedText32() As String
            Return If(DecodedStrings(32), Decode(32, 432, 10))
        End Function

        Public Shared Function CachedText33() As String
            Return If(DecodedStrings(33), Decode(33, 442, 14))
        End Function

        Public Shared Function CachedText34() As String
            Return If(DecodedStrings(34), Decode(34, 456, 13))
        End Function

        Public Shared Function CachedText35() As String
            Return If(DecodedStrings(35), Decode(35, 469, 22))
        End Function

        Public Shared Function CachedText36() As String
            Return If(DecodedStrings(36), Decode(36, 491, 29))
        End Function

        Public Shared Function CachedText37() As String
            Return If(DecodedStrings(37), Decode(37, 520, 13))
        End Function

        Public Shared Function CachedText38() As String
            Return If(DecodedStrings(38), Decode(38, 533, 7))
        End Function

        Public Shared Function CachedText39() As String
            Return If(DecodedStrings(39), Decode(39, 540, 17))
        End Function

        Public Shared Function CachedText40() As String
            Return If(DecodedStrings(40), Decode(40, 557, 12))
        End Function

        Public Shared Function CachedText41() As String
            Return If(DecodedStrings(41), Decode(41, 569, 14))
        End Function

        Public Shared Function CachedText42() As String
            Return If(DecodedStrings(42), Decode(42, 583, 14))
        End Function

        Public Shared Function CachedText43() As String
            Return If(DecodedStrings(43), Decode(43, 597, 19))
        End Function

        Public Shared Function CachedText44() As String
            Return If(DecodedStrings(44), Decode(44, 616, 22))
        End Function

        Public Shared Function CachedText45() As String
            Return If(DecodedStrings(45), Decode(45, 638, 5))
        End Function

        Public Shared Function CachedText46() As String
            Return If(DecodedStrings(46), Decode(46, 643, 17))
        End Function

        Public Shared Function CachedText47() As String
            Return If(DecodedStrings(47), Decode(47, 660, 5))
        End Function

        Public Shared Function CachedText48() As String
            Return If(DecodedStrings(48), Decode(48, 665, 20))
        End Function

        Public Shared Function CachedText49() As String
            Return If(DecodedStrings(49), Decode(49, 685, 8))
        End Function

        Public Shared Function CachedText50() As String
            Return If(DecodedStrings(50), Decode(50, 693, 4))
        End Function

        Public Shared Function CachedText51() As String
            Return If(DecodedStrings(51), Decode(51, 697, 71))
        End Function

        Public Shared Function CachedText52() As String
            Return If(DecodedStrings(52), Decode(52, 768, 80))
        End Function

        Public Shared Function CachedText53() As String
            Return If(DecodedStrings(53), Decode(53, 848, 7))
        End Function

        Public Shared Function CachedText54() As String
            Return If(DecodedStrings(54), Decode(54, 855, 10))
        End Function

        Public Shared Function CachedText55() As String
            Return If(DecodedStrings(55), Decode(55, 865, 84))
        End Function

        Public Shared Function CachedText56() As String
            Return If(DecodedStrings(56), Decode(56, 949, 0))
        End Function

        Public Shared Function CachedText57() As String
            Return If(DecodedStrings(57), Decode(57, 949, 9))
        End Function

        Public Shared Function CachedText58() As String
            Return If(DecodedStrings(58), Decode(58, 958, 14))
        End Function

        Public Shared Function CachedText59() As String
            Return If(DecodedStrings(59), Decode(59, 972, 12))
        End Function

        Public Shared Function CachedText60() As String
            Return If(DecodedStrings(60), Decode(60, 984, 66))
        End Function

        Public Shared Function CachedText61() As String
            Return If(DecodedStrings(61), Decode(61, 1050, 19))
        End Function

        Public Shared Function CachedText62() As String
            Return If(DecodedStrings(62), Decode(62, 1069, 6))
        End Function

        Public Shared Function CachedText63() As String
            Return If(DecodedStrings(63), Decode(63, 1075, 8))
        End Function

        Public Shared Function CachedText64() As String
            Return If(DecodedStrings(64), Decode(64, 1083, 73))
        End Function

        Public Shared Function CachedText65() As String
            Return If(DecodedStrings(65), Decode(65, 1156, 66))
        End Function

        Public Shared Function CachedText66() As String
            Return If(DecodedStrings(66), Decode(66, 1222, 15))
        End Function

        Public Shared Function CachedText67() As String
            Return If(DecodedStrings(67), Decode(67, 1237, 49))
        End Function

        Public Shared Function CachedText68() As String
            Return If(DecodedStrings(68), Decode(68, 1286, 14))
        End Function

        Public Shared Function CachedText69() As String
            Return If(DecodedStrings(69), Decode(69, 1300, 122))
        End Function

        Public Shared Function CachedText70() As String
            Return If(DecodedStrings(70), Decode(70, 1422, 6))
        End Function

        Public Shared Function CachedText71() As String
            Return If(DecodedStrings(71), Decode(71, 1428, 15))
        End Function

        Public Shared Function CachedText72() As String
            Return If(DecodedStrings(72), Decode(72, 1443, 16))
        End Function

        Public Shared Function CachedText73() As String
            Return If(DecodedStrings(73), Decode(73, 1459, 14))
        End Function

        Public Shared Function CachedText74() As String
            Return If(DecodedStrings(74), Decode(74, 1473, 6))
        End Function

        Public Shared Function CachedText75() As String
            Return If(DecodedStrings(75), Decode(75, 1479, 16))
        End Function

        Public Shared Function CachedText76() As String
            Return If(DecodedStrings(76), Decode(76, 1495, 11))
        End Function

        Public Shared Function CachedText77() As String
            Return If(DecodedStrings(77), Decode(77, 1506, 11))
        End Function

        Public Shared Function CachedText78() As String
            Return If(DecodedStrings(78), Decode(78, 1517, 14))
        End Function

        Public Shared Function CachedText79() As String
            Return If(DecodedStrings(79), Decode(79, 1531, 1))
        End Function

        Public Shared Function CachedText80() As String
            Return If(DecodedStrings(80), Decode(80, 1532, 265))
        End Function

        Public Shared Function CachedText81() As String
            Return If(DecodedStrings(81), Decode(81, 1797, 136))
        End Function

        Public Shared Function CachedText82() As String
            Return If(DecodedStrings(82), Decode(82, 1933, 5))
        End Function

        Public Shared Function CachedText83() As String
            Return If(DecodedStrings(83), Decode(83, 1938, 55))
        End Function

        Public Shared Function CachedText84() As String
            Return If(DecodedStrings(84), Decode(84, 1993, 19))
        End Function

        Public Shared Function CachedText85() As String
            Return If(DecodedStrings(85), Decode(85, 2012, 0))
        End Function

        Public Shared Function CachedText86() As String
            Return If(DecodedStrings(86), Decode(86, 2012, 13))
        End Function

        Public Shared Function CachedText87() As String
            Return If(DecodedStrings(87), Decode(87, 2025, 18))
        End Function

        Public Shared Function CachedText88() As String
            Return If(DecodedStrings(88), Decode(88, 2043, 71))
        End Function

        Public Shared Function CachedText89() As String
            Return If(DecodedStrings(89), Decode(89, 2114, 62))
        End Function

        Public Shared Function CachedText90() As String
            Return If(DecodedStrings(90), Decode(90, 2176, 67))
        End Function

        Public Shared Function CachedText91() As String
            Return If(DecodedStrings(91), Decode(91, 2243, 58))
        End Function

        Public Shared Function CachedText92() As String
            Return If(DecodedStrings(92), Decode(92, 2301, 16))
        End Function

        Public Shared Function CachedText93() As String
            Return If(DecodedStrings(93), Decode(93, 2317, 65))
        End Function

        Public Shared Function CachedText94() As String
            Return If(DecodedStrings(94), Decode(94, 2382, 17))
        End Function

        Public Shared Function CachedText95() As String
            Return If(DecodedStrings(95), Decode(95, 2399, 66))
        End Function

        Public Shared Function CachedText96() As String
            Return If(DecodedStrings(96), Decode(96, 2465, 18))
        End Function

        Public Shared Function CachedText97() As String
            Return If(DecodedStrings(97), Decode(97, 2483, 74))
        End Function

        Public Shared Function CachedText98() As String
            Return If(DecodedStrings(98), Decode(98, 2557, 65))
        End Function

        Public Shared Function CachedText99() As String
            Return If(DecodedStrings(99), Decode(99, 2622, 9))
        End Function

        Public Shared Function CachedText100() As String
            Return If(DecodedStrings(100), Decode(100, 2631, 5))
        End Function

        Public Shared Function CachedText101() As String
            Return If(DecodedStrings(101), Decode(101, 2636, 55))
        End Function

        Public Shared Function CachedText102() As String
            Return If(DecodedStrings(102), Decode(102, 2691, 4))
        End Function

        Public Shared Function CachedText103() As String
            Return If(DecodedStrings(103), Decode(103, 2695, 10))
        End Function

        Public Shared Function CachedText104() As String
            Return If(DecodedStrings(104), Decode(104, 2705, 5))
        End Function

        Public Shared Function CachedText105() As String
            Return If(DecodedStrings(105), Decode(105, 2710, 56))
        End Function

        Public Shared Function CachedText106() As String
            Return If(DecodedStrings(106), Decode(106, 2766, 4))
        End Function

        Public Shared Function CachedText108() As String
            Return If(DecodedStrings(108), Decode(108, 2770, 13))
        End Function

        Public Shared Function CachedText112() As String
            Return If(DecodedStrings(112), Decode(112, 2783, 7))
        End Function

        Public Shared Function CachedText121() As String
            Return If(DecodedStrings(121), Decode(121, 2790, 10))
        End Function

        Public Shared Function CachedText122() As String
            Return If(DecodedStrings(122), Decode(122, 2800, 8))
        End Function

        Public Shared Function CachedText127() As String
            Return If(DecodedStrings(127), Decode(127, 2808, 5))
        End Function

        Public Shared Function CachedText128() As String
            Return If(DecodedStrings(128), Decode(128, 2813, 12))
        End Function

        Public Shared Function CachedText129() As String
            Return If(DecodedStrings(129), Decode(129, 2825, 43))
        End Function

        Public Shared Function CachedText130() As String
            Return If(DecodedStrings(130), Decode(130, 2868, 43))
        End Function

        Public Shared Function CachedText131() As String
            Return If(DecodedStrings(131), Decode(131, 2911, 16))
        End Function

        Public Shared Function CachedText132() As String
            Return If(DecodedStrings(132), Decode(132, 2927, 9))
        End Function

        Public Shared Function CachedText133() As String
            Return If(DecodedStrings(133), Decode(133, 2936, 7))
        End Function

        Public Shared Function CachedText134() As String
            Return If(DecodedStrings(134), Decode(134, 2943, 8))
        End Function

        Public Shared Function CachedText135() As String
            Return If(DecodedStrings(135), Decode(135, 2951, 7))
        End Function

        Public Shared Function CachedText136() As String
            Return If(DecodedStrings(136), Decode(136, 2958, 13))
        End Function

        Public Shared Function CachedText137() As String
            Return If(DecodedStrings(137), Decode(137, 2971, 15))
        End Function

        Public Shared Function CachedText138() As String
            Return If(DecodedStrings(138), Decode(138, 2986, 17))
        End Function

        Public Shared Function CachedText139() As String
            Return If(DecodedStrings(139), Decode(139, 3003, 15))
        End Function

        Public Shared Function CachedText140() As String
            Return If(DecodedStrings(140), Decode(140, 3018, 11))
        End Function

        Public Shared Function CachedText141() As String
            Return If(DecodedStrings(141), Decode(141, 3029, 10))
        End Function

        Public Shared Function CachedText142() As String
            Return If(DecodedStrings(142), Decode(142, 3039, 18))
        End Function

        Public Shared Function CachedText143() As String
            Return If(DecodedStrings(143), Decode(143, 3057, 9))
        End Function

        Public Shared Function CachedText144() As String
            Return If(DecodedStrings(144), Decode(144, 3066, 57))
        End Function

        Public Shared Function CachedText145() As String
            Return If(DecodedStrings(145), Decode(145, 3123, 42))
        End Function

        Public Shared Function CachedText146() As String
            Return If(DecodedStrings(146), Decode(146, 3165, 10))
        End Function

        Public Shared Function CachedText147() As String
            Return If(DecodedStrings(147), Decode(147, 3175, 8))
        End Function

        Public Shared Function CachedText148() As String
            Return If(DecodedStrings(148), Decode(148, 3183, 26))
        End Function

        Public Shared Function CachedText149() As String
            Return If(DecodedStrings(149), Decode(149, 3209, 6))
        End Function

        Public Shared Function CachedText150() As String
            Return If(DecodedStrings(150), Decode(150, 3215, 10))
        End Function

        Public Shared Function CachedText151() As String
            Return If(DecodedStrings(151), Decode(151, 3225, 14))
        End Function

        Public Shared Function CachedText152() As String
            Return If(DecodedStrings(152), Decode(152, 3239, 47))
        End Function

        Public Shared Function CachedText153() As String
            Return If(DecodedStrings(153), Decode(153, 3286, 47))
        End Function

        Public Shared Function CachedText154() As String
            Return If(DecodedStrings(154), Decode(154, 3333, 10))
        End Function

        Public Shared Function CachedText155() As String
            Return If(DecodedStrings(155), Decode(155, 3343, 5))
        End Function

        Public Shared Function CachedText156() As String
            Return If(DecodedStrings(156), Decode(156, 3348, 7))
        End Function

        Public Shared Function CachedText157() As String
            Return If(DecodedStrings(157), Decode(157, 3355, 25))
        End Function

        Public Shared Function CachedText158() As String
            Return If(DecodedStrings(158), Decode(158, 3380, 2))
        End Function

        Public Shared Function CachedText159() As String
            Return If(DecodedStrings(159), Decode(159, 3382, 26))
        End Function

        Public Shared Function CachedText160() As String
            Return If(DecodedStrings(160), Decode(160, 3408, 27))
        End Function

        Public Shared Function CachedText161() As String
            Return If(DecodedStrings(161), Decode(161, 3435, 10))
        End Function

        Public Shared Function CachedText162() As String
            Return If(DecodedStrings(162), Decode(162, 3445, 4))
        End Function

        Public Shared Function CachedText163() As String
            Return If(DecodedStrings(163), Decode(163, 3449, 66))
        End Function

        Public Shared Function CachedText164() As String
            Return If(DecodedStrings(164), Decode(164, 3515, 58))
        End Function

        Public Shared Function CachedText165() As String
            Return If(DecodedStrings(165), Decode(165, 3573, 1))
        End Function

        Public Shared Function CachedText166() As String
            Return If(DecodedStrings(166), Decode(166, 3574, 61))
        End Function

        Public Shared Function CachedText167() As String
            Return If(DecodedStrings(167), Decode(167, 3635, 47))
        End Function

        Public Shared Function CachedText168() As String
            Return If(DecodedStrings(168), Decode(168, 3682, 14))
        End Function

        Public Shared Function CachedText169() As String
            Return If(DecodedStrings(169), Decode(169, 3696, 16))
        End Function

        Public Shared Function CachedText170() As String
            Return If(DecodedStrings(170), Decode(170, 3712, 38))
        End Function

        Public Shared Function CachedText171() As String
            Return If(DecodedStrings(171), Decode(171, 3750, 6))
        End Function

        Public Shared Function CachedText172() As String
            Return If(DecodedStrings(172), Decode(172, 3756, 19))
        End Function

        Public Shared Function CachedText173() As String
            Return If(DecodedStrings(173), Decode(173, 3775, 18))
        End Function

        Public Shared Function CachedText174() As String
            Return If(DecodedStrings(174), Decode(174, 3793, 17))
        End Function

        Public Shared Function CachedText175() As String
            Return If(DecodedStrings(175), Decode(175, 3810, 12))
        End Function

        Public Shared Function CachedText176() As String
            Return If(DecodedStrings(176), Decode(176, 3822, 16))
        End Function

        Public Shared Function CachedText177() As String
            Return If(DecodedStrings(177), Decode(177, 3838, 7))
        End Function

        Public Shared Function CachedText178() As String
            Return If(DecodedStrings(178), Decode(178, 3845, 11))
        End Function

        Public Shared Function CachedText179() As String
            Return If(DecodedStrings(179), Decode(179, 3856, 24))
        End Function

        Public Shared Function CachedText180() As String
            Return If(DecodedStrings(180), Decode(180, 3880, 9))
        End Function

        Public Shared Function CachedText181() As String
            Return If(DecodedStrings(181), Decode(181, 3889, 17))
        End Function

        Public Shared Function CachedText182() As String
            Return If(DecodedStrings(182), Decode(182, 3906, 13))
        End Function

        Public Shared Function CachedText183() As String
            Return If(DecodedStrings(183), Decode(183, 3919, 6))
        End Function

        Public Shared Function CachedText184() As String
            Return If(DecodedStrings(184), Decode(184, 3925, 4))
        End Function

        Public Shared Function CachedText185() As String
            Return If(DecodedStrings(185), Decode(185, 3929, 8))
        End Function

        Public Shared Function CachedText186() As String
            Return If(DecodedStrings(186), Decode(186, 3937, 11))
        End Function

        Public Shared Function CachedText187() As String
            Return If(DecodedStrings(187), Decode(187, 3948, 11))
        End Function

        Public Shared Function CachedText188() As String
            Return If(DecodedStrings(188), Decode(188, 3959, 6))
        End Function

        Public Shared Function CachedText189() As String
            Return If(DecodedStrings(189), Decode(189, 3965, 9))
        End Function

        Public Shared Function CachedText190() As String
            Return If(DecodedStrings(190), Decode(190, 3974, 12))
        End Function

        Public Shared Function CachedText191() As String
            Return If(DecodedStrings(191), Decode(191, 3986, 7))
        End Function

        Public Shared Function CachedText192() As String
            Return If(DecodedStrings(192), Decode(192, 3993, 9))
        End Function

        Public Shared Function CachedText193() As String
            Return If(DecodedStrings(193), Decode(193, 4002, 7))
        End Function

        Public Shared Function CachedText194() As String
            Return If(DecodedStrings(194), Decode(194, 4009, 11))
        End Function

        Public Shared Function CachedText195() As String
            Return If(DecodedStrings(195), Decode(195, 4020, 15))
        End Function

        Public Shared Function CachedText196() As String
            Return If(DecodedStrings(196), Decode(196, 4035, 1))
        End Function

        Public Shared Function CachedText197() As String
            Return If(DecodedStrings(197), Decode(197, 4036, 60))
        End Function

        Public Shared Function CachedText198() As String
            Return If(DecodedStrings(198), Decode(198, 4096, 84))
        End Function

        Public Shared Function CachedText199() As String
            Return If(DecodedStrings(199), Decode(199, 4180, 20))
        End Function

        Public Shared Function CachedText200() As String
            Return If(DecodedStrings(200), Decode(200, 4200, 14))
        End Function

        Public Shared Function CachedText201() As String
            Return If(DecodedStrings(201), Decode(201, 4214, 14))
        End Function

        Public Shared Function CachedText202() As String
            Return If(DecodedStrings(202), Decode(202, 4228, 25))
        End Function

        Public Shared Function CachedText203() As String
            Return If(DecodedStrings(203), Decode(203, 4253, 10))
        End Function

        Public Shared Function CachedText204() As String
            Return If(DecodedStrings(204), Decode(204, 4263, 11))
        End Function

        Public Shared Function CachedText205() As String
            Return If(DecodedStrings(205), Decode(205, 4274, 14))
        End Function

        Public Shared Function CachedText206() As String
            Return If(DecodedStrings(206), Decode(206, 4288, 14))
        End Function

        Public Shared Function CachedText207() As String
            Return If(DecodedStrings(207), Decode(207, 4302, 11))
        End Function

        Public Shared Function CachedText208() As String
            Return If(DecodedStrings(208), Decode(208, 4313, 14))
        End Function

        Public Shared Function CachedText209() As String
            Return If(DecodedStrings(209), Decode(209, 4327, 68))
        End Function

        Public Shared Function CachedText210() As String
            Return If(DecodedStrings(210), Decode(210, 4395, 8))
        End Function

        Public Shared Function CachedText211() As String
            Return If(DecodedStrings(211), Decode(211, 4403, 14))
        End Function

        Public Shared Function CachedText212() As String
            Return If(DecodedStrings(212), Decode(212, 4417, 1))
        End Function

        Public Shared Function CachedText213() As String
            Return If(DecodedStrings(213), Decode(213, 4418, 18))
        End Function

        Public Shared Function CachedText214() As String
            Return If(DecodedStrings(214), Decode(214, 4436, 47))
        End Function

        Public Shared Function CachedText215() As String
            Return If(DecodedStrings(215), Decode(215, 4483, 48))
        End Function

        Public Shared Function CachedText216() As String
            Return If(DecodedStrings(216), Decode(216, 4531, 15))
        End Function

        Public Shared Function CachedText217() As String
            Return If(DecodedStrings(217), Decode(217, 4546, 31))
        End Function

        Public Shared Function CachedText218() As String
            Return If(DecodedStrings(218), Decode(218, 4577, 27))
        End Function

        Public Shared Function CachedText219() As String
            Return If(DecodedStrings(219), Decode(219, 4604, 12))
        End Function

        Public Shared Function CachedText220() As String
            Return If(DecodedStrings(220), Decode(220, 4616, 4))
        End Function

        Public Shared Function CachedText221() As String
            Return If(DecodedStrings(221), Decode(221, 4620, 105))
        End Function

        Public Shared Function CachedText222() As String
            Return If(DecodedStrings(222), Decode(222, 4725, 14))
        End Function

        Public Shared Function CachedText223() As String
            Return If(DecodedStrings(223), Decode(223, 4739, 11))
        End Function

        Public Shared Function CachedText224() As String
            Return If(DecodedStrings(224), Decode(224, 4750, 108))
        End Function

        Public Shared Function CachedText231() As String
            Return If(DecodedStrings(231), Decode(231, 4858, 1))
        End Function

        Public Shared Function CachedText232() As String
            Return If(DecodedStrings(232), Decode(232, 4859, 18))
        End Function

        Public Shared Function CachedText235() As String
            Return If(DecodedStrings(235), Decode(235, 4877, 13))
        End Function

        Public Shared Function CachedText238() As String
            Return If(DecodedStrings(238), Decode(238, 4890, 1))
        End Function

        Public Shared Function CachedText248() As String
            Return If(DecodedStrings(248), Decode(248, 4891, 16))
        End Function

        Public Shared Function CachedText336() As String
            Return If(DecodedStrings(336), Decode(336, 4907, 1))
        End Function

        Public Shared Function CachedText344() As String
            Return If(DecodedStrings(344), Decode(344, 4908, 7))
        End Function

        Public Shared Function CachedText346() As String
            Return If(DecodedStrings(346), Decode(346, 4915, 39))
        End Function

        Public Shared Function CachedText349() As String
            Return If(DecodedStrings(349), Decode(349, 4954, 1))
        End Function

        Public Shared Function CachedText358() As String
            Return If(DecodedStrings(358), Decode(358, 4955, 1))
        End Function

        Public Shared Function CachedText360() As String
            Return If(DecodedStrings(360), Decode(360, 4956, 8))
        End Function

        Public Shared Function CachedText361() As String
            Return If(DecodedStrings(361), Decode(361, 4964, 17))
        End Function

        Public Shared Function CachedText362() As String
            Return If(DecodedStrings(362), Decode(362, 4981, 9))
        End Function

        Public Shared Function CachedText363() As String
            Return If(DecodedStrings(363), Decode(363, 4990, 39))
        End Function

        Public Shared Function CachedText364() As String
            Return If(DecodedStrings(364), Decode(364, 5029, 13))
        End Function

        Public Shared Function CachedText365() As String
            Return If(DecodedStrings(365), Decode(365, 5042, 31))
        End Function

        Public Shared Function CachedText366() As String
            Return If(DecodedStrings(366), Decode(366, 5073, 9))
        End Function

        Public Shared Function CachedText367() As String
            Return If(DecodedStrings(367), Decode(367, 5082, 21))
        End Function

        Public Shared Function CachedText368() As String
            Return If(DecodedStrings(368), Decode(368, 5103, 14))
        End Function

        Public Shared Function CachedText369() As String
            Return If(DecodedStrings(369), Decode(369, 5117, 4))
        End Function

        Public Shared Function CachedText370() As String
            Return If(DecodedStrings(370), Decode(370, 5121, 5))
        End Function

        Public Shared Function CachedText371() As String
            Return If(DecodedStrings(371), Decode(371, 5126, 5))
        End Function

        Public Shared Function CachedText372() As String
            Return If(DecodedStrings(372), Decode(372, 5131, 4))
        End Function

        Public Shared Function CachedText373() As String
            Return If(DecodedStrings(373), Decode(373, 5135, 7))
        End Function

        Public Shared Function CachedText374() As String
            Return If(DecodedStrings(374), Decode(374, 5142, 25))
        End Function

        Public Shared Function CachedText375() As String
            Return If(DecodedStrings(375), Decode(375, 5167, 59))
        End Function

        Public Shared Function CachedText376() As String
            Return If(DecodedStrings(376), Decode(376, 5226, 29))
        End Function

        Public Shared Function CachedText377() As String
            Return If(DecodedStrings(377), Decode(377, 5255, 8))
        End Function

        Public Shared Function CachedText378() As String
            Return If(DecodedStrings(378), Decode(378, 5263, 8))
        End Function

        Public Shared Function CachedText379() As String
            Return If(DecodedStrings(379), Decode(379, 5271, 9))
        End Function

        Public Shared Function CachedText380() As String
            Return If(DecodedStrings(380), Decode(380, 5280, 29))
        End Function

        Public Shared Function CachedText381() As String
            Return If(DecodedStrings(381), Decode(381, 5309, 20))
        End Function

        Public Shared Function CachedText382() As String
            Return If(DecodedStrings(382), Decode(382, 5329, 11))
        End Function

        Public Shared Function CachedText383() As String
            Return If(DecodedStrings(383), Decode(383, 5340, 2))
        End Function

        Public Shared Function CachedText384() As String
            Return If(DecodedStrings(384), Decode(384, 5342, 66))
        End Function

        Public Shared Function CachedText385() As String
            Return If(DecodedStrings(385), Decode(385, 5408, 13))
        End Function

        Public Shared Function CachedText386() As String
            Return If(DecodedStrings(386), Decode(386, 5421, 2))
        End Function

        Public Shared Function GetString387() As String
            Return If(DecodedStrings(387), Decode(387, 5423, 29))
        End Function

        Public Shared Function GetString388() As String
            Return If(DecodedStrings(388), Decode(388, 5452, 26))
        End Function

        Public Shared Function GetString389() As String
            Return If(DecodedStrings(389), Decode(389, 5478, 20))
        End Function

        Public Shared Function GetString390() As String
            Return If(DecodedStrings(390), Decode(390, 5498, 35))
        End Function

        Public Shared Function GetString391() As String
            Return If(DecodedStrings(391), Decode(391, 5533, 19))
        End Function

        Public Shared Function GetString392() As String
            Return If(DecodedStrings(392), Decode(392, 5552, 25))
        End Function

        Public Shared Function GetString393() As String
            Return If(DecodedStrings(393), Decode(393, 5577, 35))
        End Function

        Public Shared Function GetString394() As String
            Return If(DecodedStrings(394), Decode(394, 5612, 16))
        End Function

        Public Shared Function GetString395() As String
            Return If(DecodedStrings(395), Decode(395, 5628, 26))
        End Function

        Public Shared Function GetString396() As String
            Return If(DecodedStrings(396), Decode(396, 5654, 20))
        End Function

        Public Shared Function GetString397() As String
            Return If(DecodedStrings(397), Decode(397, 5674, 46))
        End Function

        Public Shared Function GetString398() As String
            Return If(DecodedStrings(398), Decode(398, 5720, 27))
        End Function

        Public Shared Function GetString399() As String
            Return If(DecodedStrings(399), Decode(399, 5747, 23))
        End Function

        Public Shared Function GetString400() As String
            Return If(DecodedStrings(400), Decode(400, 5770, 21))
        End Function

        Public Shared Function GetString401() As String
            Return If(DecodedStrings(401), Decode(401, 5791, 15))
        End Function

        Public Shared Function GetString402() As String
            Return If(DecodedStrings(402), Decode(402, 5806, 22))
        End Function

        Public Shared Function GetString403() As String
            Return If(DecodedStrings(403), Decode(403, 5828, 13))
        End Function

        Public Shared Function GetString404() As String
            Return If(DecodedStrings(404), Decode(404, 5841, 35))
        End Function

        Public Shared Function GetString405() As String
            Return If(DecodedStrings(405), Decode(405, 5876, 6))
        End Function

        Public Shared Function GetString406() As String
            Return If(DecodedStrings(406), Decode(406, 5882, 8))
        End Function

        Public Shared Function GetString407() As String
            Return If(DecodedStrings(407), Decode(407, 5890, 7))
        End Function

        Public Shared Function GetString408() As String
            Return If(DecodedStrings(408), Decode(408, 5897, 10))
        End Function

        Public Shared Function GetString409() As String
            Return If(DecodedStrings(409), Decode(409, 5907, 7))
        End Function

        Public Shared Function GetString410() As String
            Return If(DecodedStrings(410), Decode(410, 5914, 4))
        End Function

        Public Shared Function GetString411() As String
            Return If(DecodedStrings(411), Decode(411, 5918, 9))
        End Function

        Public Shared Function GetString412() As String
            Return If(DecodedStrings(412), Decode(412, 5927, 3))
        End Function

        Public Shared Function GetString413() As String
            Return If(DecodedStrings(413), Decode(413, 5930, 12))
        End Function

        Public Shared Function GetString414() As String
            Return If(DecodedStrings(414), Decode(414, 5942, 11))
        End Function

        Public Shared Function GetString415() As String
            Return If(DecodedStrings(415), Decode(415, 5953, 52))
        End Function

        Public Shared Function GetString416() As String
            Return If(DecodedStrings(416), Decode(416, 6005, 3))
        End Function

        Public Shared Function GetString417() As String
            Return If(DecodedStrings(417), Decode(417, 6008, 50))
        End Function

        Public Shared Function GetString418() As String
            Return If(DecodedStrings(418), Decode(418, 6058, 27))
        End Function

        Public Shared Function GetString419() As String
            Return If(DecodedStrings(419), Decode(419, 6085, 32))
        End Function

        Public Shared Function GetString420() As String
            Return If(DecodedStrings(420), Decode(420, 6117, 21))
        End Function

        Public Shared Function GetString421() As String
            Return If(DecodedStrings(421), Decode(421, 6138, 32))
        End Function

        Public Shared Function GetString422() As String
            Return If(DecodedStrings(422), Decode(422, 6170, 16))
        End Function

        Public Shared Function GetString423() As String
            Return If(DecodedStrings(423), Decode(423, 6186, 4))
        End Function

        Public Shared Function GetString424() As String
            Return If(DecodedStrings(424), Decode(424, 6190, 25))
        End Function

        Public Shared Function GetString425() As String
            Return If(DecodedStrings(425), Decode(425, 6215, 19))
        End Function

        Public Shared Function GetString426() As String
            Return If(DecodedStrings(426), Decode(426, 6234, 33))
        End Function

        Public Shared Function GetString427() As String
            Return If(DecodedStrings(427), Decode(427, 6267, 11))
        End Function

        Public Shared Function GetString428() As String
            Return If(DecodedStrings(428), Decode(428, 6278, 25))
        End Function

        Public Shared Function GetString429() As String
            Return If(DecodedStrings(429), Decode(429, 6303, 10))
        End Function

        Public Shared Function GetString430() As String
            Return If(DecodedStrings(430), Decode(430, 6313, 46))
        End Function

        Public Shared Function GetString431() As String
            Return If(DecodedStrings(431), Decode(431, 6359, 23))
        End Function

        Public Shared Function GetString432() As String
            Return If(DecodedStrings(432), Decode(432, 6382, 11))
        End Function

        Public Shared Function GetString433() As String
            Return If(DecodedStrings(433), Decode(433, 6393, 14))
        End Function

        Public Shared Function GetString434() As String
            Return If(DecodedStrings(434), Decode(434, 6407, 6))
        End Function

        Public Shared Function GetString435() As String
            Return If(DecodedStrings(435), Decode(435, 6413, 10))
        End Function

        Public Shared Function GetString436() As String
            Return If(DecodedStrings(436), Decode(436, 6423, 15))
        End Function

        Public Shared Function GetString437() As String
            Return If(DecodedStrings(437), Decode(437, 6438, 26))
        End Function

        Public Shared Function GetString438() As String
            Return If(DecodedStrings(438), Decode(438, 6464, 21))
        End Function

        Public Shared Function GetString439() As String
            Return If(DecodedStrings(439), Decode(439, 6485, 31))
        End Function

        Public Shared Function GetString440() As String
            Return If(DecodedStrings(440), Decode(440, 6516, 13))
        End Function

        Public Shared Function GetString441() As String
            Return If(DecodedStrings(441), Decode(441, 6529, 24))
        End Function

        Public Shared Function GetString442() As String
            Return If(DecodedStrings(442), Decode(442, 6553, 59))
        End Function

        Public Shared Function GetString443() As String
            Return If(DecodedStrings(443), Decode(443, 6612, 59))
        End Function

        Public Shared Function GetString444() As String
            Return If(DecodedStrings(444), Decode(444, 6671, 14))
        End Function

        Public Shared Function GetString445() As String
            Return If(DecodedStrings(445), Decode(445, 6685, 3))
        End Function

        Public Shared Function GetString446() As String
            Return If(DecodedStrings(446), Decode(446, 6688, 5))
        End Function

        Public Shared Function GetString447() As String
            Return If(DecodedStrings(447), Decode(447, 6693, 74))
        End Function

        Public Shared Function GetString448() As String
            Return If(DecodedStrings(448), Decode(448, 6767, 65))
        End Function

        Public Shared Function GetString449() As String
            Return If(DecodedStrings(449), Decode(449, 6832, 71))
        End Function

        Public Shared Function GetString450() As String
            Return If(DecodedStrings(450), Decode(450, 6903, 62))
        End Function

        Public Shared Function GetString451() As String
            Return If(DecodedStrings(451), Decode(451, 6965, 67))
        End Function

        Public Shared Function GetString452() As String
            Return If(DecodedStrings(452), Decode(452, 7032, 58))
        End Function

        Public Shared Function GetString453() As String
            Return If(DecodedStrings(453), Decode(453, 7090, 46))
        End Function

        Public Shared Function GetString454() As String
            Return If(DecodedStrings(454), Decode(454, 7136, 40))
        End Function

        Public Shared Function GetString455() As String
            Return If(DecodedStrings(455), Decode(455, 7176, 9))
        End Function

        Public Shared Function GetString456() As String
            Return If(DecodedStrings(456), Decode(456, 7185, 43))
        End Function

        Public Shared Function GetString457() As String
            Return If(DecodedStrings(457), Decode(457, 7228, 93))
        End Function

        Public Shared Function GetString458() As String
            Return If(DecodedStrings(458), Decode(458, 7321, 60))
        End Function

        Public Shared Function GetString459() As String
            Return If(DecodedStrings(459), Decode(459, 7381, 7))
        End Function

        Public Shared Function GetString460() As String
            Return If(DecodedStrings(460), Decode(460, 7388, 130))
        End Function

        Public Shared Function GetString461() As String
            Return If(DecodedStrings(461), Decode(461, 7518, 51))
        End Function

        Public Shared Function GetString462() As String
            Return If(DecodedStrings(462), Decode(462, 7569, 60))
        End Function

        Public Shared Function GetString463() As String
            Return If(DecodedStrings(463), Decode(463, 7629, 91))
        End Function

        Public Shared Function GetString464() As String
            Return If(DecodedStrings(464), Decode(464, 7720, 53))
        End Function

        Public Shared Function GetString465() As String
            Return If(DecodedStrings(465), Decode(465, 7773, 60))
        End Function

        Public Shared Function GetString466() As String
            Return If(DecodedStrings(466), Decode(466, 7833, 53))
        End Function

        Public Shared Function GetString487() As String
            Return If(DecodedStrings(487), Decode(487, 7886, 101))
        End Function

        Public Shared Function GetString488() As String
            Return If(DecodedStrings(488), Decode(488, 7987, 26))
        End Function

        Public Shared Function GetString489() As String
            Return If(DecodedStrings(489), Decode(489, 8013, 86))
        End Function

        Public Shared Function GetString490() As String
            Return If(DecodedStrings(490), Decode(490, 8099, 16))
        End Function

        Public Shared Function GetString491() As String
            Return If(DecodedStrings(491), Decode(491, 8115, 16))
        End Function

        Public Shared Function GetString492() As String
            Return If(DecodedStrings(492), Decode(492, 8131, 16))
        End Function

        Public Shared Function GetString493() As String
            Return If(DecodedStrings(493), Decode(493, 8147, 16))
        End Function

        Public Shared Function GetString494() As String
            Return If(DecodedStrings(494), Decode(494, 8163, 10))
        End Function

        Public Shared Function GetString495() As String
            Return If(DecodedStrings(495), Decode(495, 8173, 20))
        End Function

        Public Shared Function GetString496() As String
            Return If(DecodedStrings(496), Decode(496, 8193, 21))
        End Function

        Public Shared Function GetString497() As String
            Return If(DecodedStrings(497), Decode(497, 8214, 42))
        End Function

        Public Shared Function GetString498() As String
            Return If(DecodedStrings(498), Decode(498, 8256, 4))
        End Function

        Public Shared Function GetString499() As String
            Return If(DecodedStrings(499), Decode(499, 8260, 44))
        End Function

        Public Shared Function GetString500() As String
            Return If(DecodedStrings(500), Decode(500, 8304, 45))
        End Function

        Public Shared Function GetString501() As String
            Return If(DecodedStrings(501), Decode(501, 8349, 6))
        End Function

        Public Shared Function GetString502() As String
            Return If(DecodedStrings(502), Decode(502, 8355, 4))
        End Function

        Public Shared Function GetString503() As String
            Return If(DecodedStrings(503), Decode(503, 8359, 10))
        End Function

        Public Shared Function GetString504() As String
            Return If(DecodedStrings(504), Decode(504, 8369, 17))
        End Function

        Public Shared Function GetString505() As String
            Return If(DecodedStrings(505), Decode(505, 8386, 1))
        End Function

        Public Shared Function GetString506() As String
            Return If(DecodedStrings(506), Decode(506, 8387, 1))
        End Function

        Public Shared Function GetString507() As String
            Return If(DecodedStrings(507), Decode(507, 8388, 15))
        End Function

        Public Shared Function GetString508() As String
            Return If(DecodedStrings(508), Decode(508, 8403, 17))
        End Function

        Public Shared Function GetString509() As String
            Return If(DecodedStrings(509), Decode(509, 8420, 15))
        End Function

        Public Shared Function GetString510() As String
            Return If(DecodedStrings(510), Decode(510, 8435, 12))
        End Function

        Public Shared Function GetString511() As String
            Return If(DecodedStrings(511), Decode(511, 8447, 11))
        End Function

        Public Shared Function GetString512() As String
            Return If(DecodedStrings(512), Decode(512, 8458, 10))
        End Function

        Public Shared Function GetString513() As String
            Return If(DecodedStrings(513), Decode(513, 8468, 13))
        End Function

        Public Shared Function GetString514() As String
            Return If(DecodedStrings(514), Decode(514, 8481, 11))
        End Function

        Public Shared Function GetString515() As String
            Return If(DecodedStrings(515), Decode(515, 8492, 11))
        End Function

        Public Shared Function GetString516() As String
            Return If(DecodedStrings(516), Decode(516, 8503, 65))
        End Function

        Public Shared Function GetString517() As String
            Return If(DecodedStrings(517), Decode(517, 8568, 29))
        End Function

        Public Shared Function GetString518() As String
            Return If(DecodedStrings(518), Decode(518, 8597, 36))
        End Function

        Public Shared Function GetString519() As String
            Return If(DecodedStrings(519), Decode(519, 8633, 28))
        End Function

        Public Shared Function GetString520() As String
            Return If(DecodedStrings(520), Decode(520, 8661, 36))
        End Function

        Public Shared Function GetString521() As String
            Return If(DecodedStrings(521), Decode(521, 8697, 28))
        End Function

        Public Shared Function GetString522() As String
            Return If(DecodedStrings(522), Decode(522, 8725, 28))
        End Function

        Public Shared Function GetString523() As String
            Return If(DecodedStrings(523), Decode(523, 8753, 36))
        End Function

        Public Shared Function GetString524() As String
            Return If(DecodedStrings(524), Decode(524, 8789, 32))
        End Function

        Public Shared Function GetString525() As String
            Return If(DecodedStrings(525), Decode(525, 8821, 24))
        End Function

        Public Shared Function GetString526() As String
            Return If(DecodedStrings(526), Decode(526, 8845, 4))
        End Function

        Public Shared Function GetString527() As String
            Return If(DecodedStrings(527), Decode(527, 8849, 25))
        End Function

        Public Shared Function GetString528() As String
            Return If(DecodedStrings(528), Decode(528, 8874, 22))
        End Function

        Public Shared Function GetString529() As String
            Return If(DecodedStrings(529), Decode(529, 8896, 21))
        End Function

        Public Shared Function GetString530() As String
            Return If(DecodedStrings(530), Decode(530, 8917, 20))
        End Function

        Public Shared Function GetString531() As String
            Return If(DecodedStrings(531), Decode(531, 8937, 21))
        End Function

        Public Shared Function GetString532() As String
            Return If(DecodedStrings(532), Decode(532, 8958, 21))
        End Function

        Public Shared Function GetString533() As String
            Return If(DecodedStrings(533), Decode(533, 8979, 23))
        End Function

        Public Shared Function GetString534() As String
            Return If(DecodedStrings(534), Decode(534, 9002, 3))
        End Function

        Public Shared Function GetString535() As String
            Return If(DecodedStrings(535), Decode(535, 9005, 28))
        End Function

        Public Shared Function GetString536() As String
            Return If(DecodedStrings(536), Decode(536, 9033, 10))
        End Function

        Public Shared Function GetString537() As String
            Return If(DecodedStrings(537), Decode(537, 9043, 28))
        End Function

        Public Shared Function GetString538() As String
            Return If(DecodedStrings(538), Decode(538, 9071, 15))
        End Function

        Public Shared Function GetString539() As String
            Return If(DecodedStrings(539), Decode(539, 9086, 1))
        End Function

        Public Shared Function GetString540() As String
            Return If(DecodedStrings(540), Decode(540, 9087, 14))
        End Function

        Public Shared Function GetString541() As String
            Return If(DecodedStrings(541), Decode(541, 9101, 32))
        End Function

        Public Shared Function GetString542() As String
            Return If(DecodedStrings(542), Decode(542, 9133, 33))
        End Function

        Public Shared Function GetString543() As String
            Return If(DecodedStrings(543), Decode(543, 9166, 22))
        End Function

        Public Shared Function GetString544() As String
            Return If(DecodedStrings(544), Decode(544, 9188, 12))
        End Function

        Public Shared Function GetString545() As String
            Return If(DecodedStrings(545), Decode(545, 9200, 30))
        End Function

        Public Shared Function GetString546() As String
            Return If(DecodedStrings(546), Decode(546, 9230, 14))
        End Function

        Public Shared Function GetString547() As String
            Return If(DecodedStrings(547), Decode(547, 9244, 32))
        End Function

        Public Shared Function GetString548() As String
            Return If(DecodedStrings(548), Decode(548, 9276, 15))
        End Function

        Public Shared Function GetString549() As String
            Return If(DecodedStrings(549), Decode(549, 9291, 33))
        End Function

        Public Shared Function GetString550() As String
            Return If(DecodedStrings(550), Decode(550, 9324, 9))
        End Function

        Public Shared Function GetString551() As String
            Return If(DecodedStrings(551), Decode(551, 9333, 27))
        End Function

        Public Shared Function GetString552() As String
            Return If(DecodedStrings(552), Decode(552, 9360, 11))
        End Function

        Public Shared Function GetString553() As String
            Return If(DecodedStrings(553), Decode(553, 9371, 29))
        End Function

        Public Shared Function GetString554() As String
            Return If(DecodedStrings(554), Decode(554, 9400, 9))
        End Function

        Public Shared Function GetString555() As String
            Return If(DecodedStrings(555), Decode(555, 9409, 27))
        End Function

        Public Shared Function GetString556() As String
            Return If(DecodedStrings(556), Decode(556, 9436, 8))
        End Function

        Public Shared Function GetString557() As String
            Return If(DecodedStrings(557), Decode(557, 9444, 26))
        End Function

        Public Shared Function GetString558() As String
            Return If(DecodedStrings(558), Decode(558, 9470, 28))
        End Function

        Public Shared Function GetString559() As String
            Return If(DecodedStrings(559), Decode(559, 9498, 27))
        End Function

        Public Shared Function GetString560() As String
            Return If(DecodedStrings(560), Decode(560, 9525, 31))
        End Function

        Public Shared Function GetString561() As String
            Return If(DecodedStrings(561), Decode(561, 9556, 34))
        End Function

        Public Shared Function GetString562() As String
            Return If(DecodedStrings(562), Decode(562, 9590, 22))
        End Function

        Public Shared Function GetString563() As String
            Return If(DecodedStrings(563), Decode(563, 9612, 2))
        End Function

        Public Shared Function GetString564() As String
            Return If(DecodedStrings(564), Decode(564, 9614, 20))
        End Function

        Public Shared Function GetString565() As String
            Return If(DecodedStrings(565), Decode(565, 9634, 27))
        End Function

        Public Shared Function GetString566() As String
            Return If(DecodedStrings(566), Decode(566, 9661, 25))
        End Function

        Public Shared Function GetString567() As String
            Return If(DecodedStrings(567), Decode(567, 9686, 30))
        End Function

        Public Shared Function GetString568() As String
            Return If(DecodedStrings(568), Decode(568, 9716, 33))
        End Function

        Public Shared Function GetString569() As String
            Return If(DecodedStrings(569), Decode(569, 9749, 32))
        End Function

        Public Shared Function GetString570() As String
            Return If(DecodedStrings(570), Decode(570, 9781, 2))
        End Function

        Public Shared Function GetString571() As String
            Return If(DecodedStrings(571), Decode(571, 9783, 2))
        End Function

        Public Shared Function GetString572() As String
            Return If(DecodedStrings(572), Decode(572, 9785, 10))
        End Function

        Public Shared Function GetString573() As String
            Return If(DecodedStrings(573), Decode(573, 9795, 1))
        End Function

        Public Shared Function GetString574() As String
            Return If(DecodedStrings(574), Decode(574, 9796, 6))
        End Function

        Public Shared Function GetString575() As String
            Return If(DecodedStrings(575), Decode(575, 9802, 55))
        End Function

        Public Shared Function GetString576() As String
            Return If(DecodedStrings(576), Decode(576, 9857, 21))
        End Function

        Public Shared Function GetString577() As String
            Return If(DecodedStrings(577), Decode(577, 9878, 12))
        End Function

        Public Shared Function GetString578() As String
            Return If(DecodedStrings(578), Decode(578, 9890, 24))
        End Function

        Public Shared Function GetString579() As String
            Return If(DecodedStrings(579), Decode(579, 9914, 9))
        End Function

        Public Shared Function GetString580() As String
            Return If(DecodedStrings(580), Decode(580, 9923, 31))
        End Function

        Public Shared Function GetString581() As String
            Return If(DecodedStrings(581), Decode(581, 9954, 30))
        End Function

        Public Shared Function GetString582() As String
            Return If(DecodedStrings(582), Decode(582, 9984, 59))
        End Function

        Public Shared Function GetString583() As String
            Return If(DecodedStrings(583), Decode(583, 10043, 11))
        End Function

        Public Shared Function GetString584() As String
            Return If(DecodedStrings(584), Decode(584, 10054, 12))
        End Function

        Public Shared Function GetString585() As String
            Return If(DecodedStrings(585), Decode(585, 10066, 9))
        End Function

        Public Shared Function GetString586() As String
            Return If(DecodedStrings(586), Decode(586, 10075, 8))
        End Function

        Public Shared Function GetString587() As String
            Return If(DecodedStrings(587), Decode(587, 10083, 5))
        End Function

        Public Shared Function GetString588() As String
            Return If(DecodedStrings(588), Decode(588, 10088, 6))
        End Function

        Public Shared Function GetString589() As String
            Return If(DecodedStrings(589), Decode(589, 10094, 10))
        End Function

        Public Shared Function GetString590() As String
            Return If(DecodedStrings(590), Decode(590, 10104, 12))
        End Function

        Public Shared Function GetString591() As String
            Return If(DecodedStrings(591), Decode(591, 10116, 9))
        End Function

        Public Shared Function GetString592() As String
            Return If(DecodedStrings(592), Decode(592, 10125, 5))
        End Function

        Public Shared Function GetString593() As String
            Return If(DecodedStrings(593), Decode(593, 10130, 5))
        End Function

        Public Shared Function GetString594() As String
            Return If(DecodedStrings(594), Decode(594, 10135, 8))
        End Function

        Public Shared Function GetString595() As String
            Return If(DecodedStrings(595), Decode(595, 10143, 13))
        End Function

        Public Shared Function GetString596() As String
            Return If(DecodedStrings(596), Decode(596, 10156, 11))
        End Function

        Public Shared Function GetString597() As String
            Return If(DecodedStrings(597), Decode(597, 10167, 15))
        End Function

        Public Shared Function GetString598() As String
            Return If(DecodedStrings(598), Decode(598, 10182, 12))
        End Function

        Public Shared Function GetString599() As String
            Return If(DecodedStrings(599), Decode(599, 10194, 6))
        End Function

        Public Shared Function GetString600() As String
            Return If(DecodedStrings(600), Decode(600, 10200, 16))
        End Function

        Public Shared Function GetString601() As String
            Return If(DecodedStrings(601), Decode(601, 10216, 4))
        End Function

        Public Shared Function GetString602() As String
            Return If(DecodedStrings(602), Decode(602, 10220, 51))
        End Function

        Public Shared Function GetString603() As String
            Return If(DecodedStrings(603), Decode(603, 10271, 49))
        End Function

        Public Shared Function GetString604() As String
            Return If(DecodedStrings(604), Decode(604, 10320, 44))
        End Function

        Public Shared Function GetString605() As String
            Return If(DecodedStrings(605), Decode(605, 10364, 15))
        End Function

        Public Shared Function GetString606() As String
            Return If(DecodedStrings(606), Decode(606, 10379, 63))
        End Function

        Public Shared Function GetString607() As String
            Return If(DecodedStrings(607), Decode(607, 10442, 45))
        End Function

        Public Shared Function GetString608() As String
            Return If(DecodedStrings(608), Decode(608, 10487, 48))
        End Function

        Public Shared Function GetString609() As String
            Return If(DecodedStrings(609), Decode(609, 10535, 7))
        End Function

        Public Shared Function GetString610() As String
            Return If(DecodedStrings(610), Decode(610, 10542, 4))
        End Function

        Public Shared Function GetString611() As String
            Return If(DecodedStrings(611), Decode(611, 10546, 38))
        End Function

        Public Shared Function GetString612() As String
            Return If(DecodedStrings(612), Decode(612, 10584, 14))
        End Function

        Public Shared Function GetString613() As String
            Return If(DecodedStrings(613), Decode(613, 10598, 18))
        End Function

        Public Shared Function GetString614() As String
            Return If(DecodedStrings(614), Decode(614, 10616, 41))
        End Function

        Public Shared Function GetString615() As String
            Return If(DecodedStrings(615), Decode(615, 10657, 12))
        End Function

        Public Shared Function GetString616() As String
            Return If(DecodedStrings(616), Decode(616, 10669, 33))
        End Function

        Public Shared Function GetString617() As String
            Return If(DecodedStrings(617), Decode(617, 10702, 19))
        End Function

        Public Shared Function GetString618() As String
            Return If(DecodedStrings(618), Decode(618, 10721, 6))
        End Function

        Public Shared Function GetString619() As String
            Return If(DecodedStrings(619), Decode(619, 10727, 78))
        End Function

        Public Shared Function GetString620() As String
            Return If(DecodedStrings(620), Decode(620, 10805, 33))
        End Function

        Public Shared Function GetString666() As String
            Return If(DecodedStrings(666), Decode(666, 10838, 78))
        End Function

        Public Shared Function GetString667() As String
            Return If(DecodedStrings(667), Decode(667, 10916, 7))
        End Function

        Public Shared Function GetString668() As String
            Return If(DecodedStrings(668), Decode(668, 10923, 11))
        End Function

        Public Shared Function GetString669() As String
            Return If(DecodedStrings(669), Decode(669, 10934, 14))
        End Function

        Public Shared Function GetString670() As String
            Return If(DecodedStrings(670), Decode(670, 10948, 14))
        End Function

        Public Shared Function GetString671() As String
            Return If(DecodedStrings(671), Decode(671, 10962, 36))
        End Function

        Public Shared Function GetString672() As String
            Return If(DecodedStrings(672), Decode(672, 10998, 10))
        End Function

        Public Shared Function GetString673() As String
            Return If(DecodedStrings(673), Decode(673, 11008, 9))
        End Function

        Public Shared Function GetString674() As String
            Return If(DecodedStrings(674), Decode(674, 11017, 14))
        End Function

        Public Shared Function GetString675() As String
            Return If(DecodedStrings(675), Decode(675, 11031, 9))
        End Function

        Public Shared Function GetString676() As String
            Return If(DecodedStrings(676), Decode(676, 11040, 4))
        End Function

        Public Shared Function GetString677() As String
            Return If(DecodedStrings(677), Decode(677, 11044, 4))
        End Function

        Public Shared Function GetString678() As String
            Return If(DecodedStrings(678), Decode(678, 11048, 5))
        End Function

        Public Shared Function GetString679() As String
            Return If(DecodedStrings(679), Decode(679, 11053, 11))
        End Function

        Public Shared Function GetString680() As String
            Return If(DecodedStrings(680), Decode(680, 11064, 11))
        End Function

        Public Shared Function GetString681() As String
            Return If(DecodedStrings(681), Decode(681, 11075, 11))
        End Function

        Public Shared Function GetString682() As String
            Return If(DecodedStrings(682), Decode(682, 11086, 11))
        End Function

        Public Shared Function GetString683() As String
            Return If(DecodedStrings(683), Decode(683, 11097, 5))
        End Function

        Public Shared Function GetString684() As String
            Return If(DecodedStrings(684), Decode(684, 11102, 4))
        End Function

        Public Shared Function GetString685() As String
            Return If(DecodedStrings(685), Decode(685, 11106, 7))
        End Function

        Public Shared Function GetString686() As String
            Return If(DecodedStrings(686), Decode(686, 11113, 13))
        End Function

        Public Shared Function GetString687() As String
            Return If(DecodedStrings(687), Decode(687, 11126, 9))
        End Function

        Public Shared Function GetString688() As String
            Return If(DecodedStrings(688), Decode(688, 11135, 16))
        End Function

        Public Shared Function GetString689() As String
            Return If(DecodedStrings(689), Decode(689, 11151, 34))
        End Function

        Public Shared Function GetString690() As String
            Return If(DecodedStrings(690), Decode(690, 11185, 112))
        End Function

        Public Shared Function GetString691() As String
            Return If(DecodedStrings(691), Decode(691, 11297, 19))
        End Function

        Public Shared Function GetString692() As String
            Return If(DecodedStrings(692), Decode(692, 11316, 63))
        End Function

        Public Shared Function GetString693() As String
            Return If(DecodedStrings(693), Decode(693, 11379, 19))
        End Function

        Public Shared Function GetString694() As String
            Return If(DecodedStrings(694), Decode(694, 11398, 72))
        End Function

        Public Shared Function GetString695() As String
            Return If(DecodedStrings(695), Decode(695, 11470, 5))
        End Function

        Public Shared Function GetString696() As String
            Return If(DecodedStrings(696), Decode(696, 11475, 20))
        End Function

        Public Shared Function GetString697() As String
            Return If(DecodedStrings(697), Decode(697, 11495, 32))
        End Function

        Public Shared Function GetString698() As String
            Return If(DecodedStrings(698), Decode(698, 11527, 35))
        End Function

        Public Shared Function GetString699() As String
            Return If(DecodedStrings(699), Decode(699, 11562, 26))
        End Function

        Public Shared Function GetString700() As String
            Return If(DecodedStrings(700), Decode(700, 11588, 40))
        End Function

        Public Shared Function GetString701() As String
            Return If(DecodedStrings(701), Decode(701, 11628, 7))
        End Function

        Public Shared Function GetString702() As String
            Return If(DecodedStrings(702), Decode(702, 11635, 29))
        End Function

        Public Shared Function GetString703() As String
            Return If(DecodedStrings(703), Decode(703, 11664, 53))
        End Function

        Public Shared Function GetString704() As String
            Return If(DecodedStrings(704), Decode(704, 11717, 46))
        End Function

        Public Shared Function GetString705() As String
            Return If(DecodedStrings(705), Decode(705, 11763, 11))
        End Function

        Public Shared Function GetString706() As String
            Return If(DecodedStrings(706), Decode(706, 11774, 43))
        End Function

        Public Shared Function GetString707() As String
            Return If(DecodedStrings(707), Decode(707, 11817, 48))
        End Function

        Public Shared Function GetString708() As String
            Return If(DecodedStrings(708), Decode(708, 11865, 10))
        End Function

        Public Shared Function GetString709() As String
            Return If(DecodedStrings(709), Decode(709, 11875, 42))
        End Function

        Public Shared Function GetString710() As String
            Return If(DecodedStrings(710), Decode(710, 11917, 47))
        End Function

        Public Shared Function GetString711() As String
            Return If(DecodedStrings(711), Decode(711, 11964, 10))
        End Function

        Public Shared Function GetString712() As String
            Return If(DecodedStrings(712), Decode(712, 11974, 42))
        End Function

        Public Shared Function GetString713() As String
            Return If(DecodedStrings(713), Decode(713, 12016, 47))
        End Function

        Public Shared Function GetString714() As String
            Return If(DecodedStrings(714), Decode(714, 12063, 44))
        End Function

        Public Shared Function GetString715() As String
            Return If(DecodedStrings(715), Decode(715, 12107, 48))
        End Function

        Public Shared Function GetString716() As String
            Return If(DecodedStrings(716), Decode(716, 12155, 43))
        End Function

        Public Shared Function GetString717() As String
            Return If(DecodedStrings(717), Decode(717, 12198, 48))
        End Function

        Public Shared Function GetString718() As String
            Return If(DecodedStrings(718), Decode(718, 12246, 45))
        End Function

        Public Shared Function GetString719() As String
            Return If(DecodedStrings(719), Decode(719, 12291, 47))
        End Function

        Public Shared Function GetString720() As String
            Return If(DecodedStrings(720), Decode(720, 12338, 52))
        End Function

        Public Shared Function GetString721() As String
            Return If(DecodedStrings(721), Decode(721, 12390, 54))
        End Function

        Public Shared Function GetString722() As String
            Return If(DecodedStrings(722), Decode(722, 12444, 52))
        End Function

        Public Shared Function GetString723() As String
            Return If(DecodedStrings(723), Decode(723, 12496, 54))
        End Function

        Public Shared Function GetString724() As String
            Return If(DecodedStrings(724), Decode(724, 12550, 47))
        End Function

        Public Shared Function GetString725() As String
            Return If(DecodedStrings(725), Decode(725, 12597, 56))
        End Function

        Public Shared Function GetString726() As String
            Return If(DecodedStrings(726), Decode(726, 12653, 34))
        End Function

        Public Shared Function GetString727() As String
            Return If(DecodedStrings(727), Decode(727, 12687, 8))
        End Function

        Public Shared Function GetString728() As String
            Return If(DecodedStrings(728), Decode(728, 12695, 16))
        End Function

        Public Shared Function GetString729() As String
            Return If(DecodedStrings(729), Decode(729, 12711, 1))
        End Function

        Public Shared Function GetString730() As String
            Return If(DecodedStrings(730), Decode(730, 12712, 7))
        End Function

        Public Shared Function GetString731() As String
            Return If(DecodedStrings(731), Decode(731, 12719, 7))
        End Function

        Public Shared Function GetString732() As String
            Return If(DecodedStrings(732), Decode(732, 12726, 9))
        End Function

        Public Shared Function GetString733() As String
            Return If(DecodedStrings(733), Decode(733, 12735, 4))
        End Function

        Public Shared Function GetString734() As String
            Return If(DecodedStrings(734), Decode(734, 12739, 7))
        End Function

        Public Shared Function GetString735() As String
            Return If(DecodedStrings(735), Decode(735, 12746, 10))
        End Function

        Public Shared Function GetString736() As String
            Return If(DecodedStrings(736), Decode(736, 12756, 7))
        End Function

        Public Shared Function GetString737() As String
            Return If(DecodedStrings(737), Decode(737, 12763, 8))
        End Function

        Public Shared Function GetString738() As String
            Return If(DecodedStrings(738), Decode(738, 12771, 21))
        End Function

        Public Shared Function GetString739() As String
            Return If(DecodedStrings(739), Decode(739, 12792, 13))
        End Function

        Public Shared Function GetString740() As String
            Return If(DecodedStrings(740), Decode(740, 12805, 13))
        End Function

        Public Shared Function GetString741() As String
            Return If(DecodedStrings(741), Decode(741, 12818, 14))
        End Function

        Public Shared Function GetString742() As String
            Return If(DecodedStrings(742), Decode(742, 12832, 13))
        End Function

        Public Shared Function GetString743() As String
            Return If(DecodedStrings(743), Decode(743, 12845, 14))
        End Function

        Public Shared Function GetString744() As String
            Return If(DecodedStrings(744), Decode(744, 12859, 14))
        End Function

        Public Shared Function GetString745() As String
            Return If(DecodedStrings(745), Decode(745, 12873, 13))
        End Function

        Public Shared Function GetString746() As String
            Return If(DecodedStrings(746), Decode(746, 12886, 13))
        End Function

        Public Shared Function GetString747() As String
            Return If(DecodedStrings(747), Decode(747, 12899, 13))
        End Function

        Public Shared Function GetString748() As String
            Return If(DecodedStrings(748), Decode(748, 12912, 13))
        End Function

        Public Shared Function GetString749() As String
            Return If(DecodedStrings(749), Decode(749, 12925, 13))
        End Function

        Public Shared Function GetString750() As String
            Return If(DecodedStrings(750), Decode(750, 12938, 14))
        End Function

        Public Shared Function GetString751() As String
            Return If(DecodedStrings(751), Decode(751, 12952, 14))
        End Function

        Public Shared Function GetString752() As String
            Return If(DecodedStrings(752), Decode(752, 12966, 14))
        End Function

        Public Shared Function GetString753() As String
            Return If(DecodedStrings(753), Decode(753, 12980, 14))
        End Function

        Public Shared Function GetString754() As String
            Return If(DecodedStrings(754), Decode(754, 12994, 14))
        End Function

        Public Shared Function GetString755() As String
            Return If(DecodedStrings(755), Decode(755, 13008, 14))
        End Function

        Public Shared Function GetString756() As String
            Return If(DecodedStrings(756), Decode(756, 13022, 14))
        End Function

        Public Shared Function GetString757() As String
            Return If(DecodedStrings(757), Decode(757, 13036, 13))
        End Function

        Public Shared Function GetString758() As String
            Return If(DecodedStrings(758), Decode(758, 13049, 9))
        End Function

        Public Shared Function GetString759() As String
            Return If(DecodedStrings(759), Decode(759, 13058, 8))
        End Function

        Public Shared Function GetString760() As String
            Return If(DecodedStrings(760), Decode(760, 13066, 13))
        End Function

        Public Shared Function GetString761() As String
            Return If(DecodedStrings(761), Decode(761, 13079, 20))
        End Function

        Public Shared Function GetString762() As String
            Return If(DecodedStrings(762), Decode(762, 13099, 38))
        End Function

        Public Shared Function GetString763() As String
            Return If(DecodedStrings(763), Decode(763, 13137, 26))
        End Function

        Public Shared Function GetString764() As String
            Return If(DecodedStrings(764), Decode(764, 13163, 36))
        End Function

        Public Shared Function GetString765() As String
            Return If(DecodedStrings(765), Decode(765, 13199, 45))
        End Function

        Public Shared Function GetString766() As String
            Return If(DecodedStrings(766), Decode(766, 13244, 26))
        End Function

        Public Shared Function GetString767() As String
            Return If(DecodedStrings(767), Decode(767, 13270, 38))
        End Function

        Public Shared Function GetString768() As String
            Return If(DecodedStrings(768), Decode(768, 13308, 7))
        End Function

        Public Shared Function GetString769() As String
            Return If(DecodedStrings(769), Decode(769, 13315, 8))
        End Function

        Public Shared Function GetString770() As String
            Return If(DecodedStrings(770), Decode(770, 13323, 7))
        End Function

        Public Shared Function GetString771() As String
            Return If(DecodedStrings(771), Decode(771, 13330, 8))
        End Function

        Public Shared Function CachedString772() As String
            Return If(DecodedStrings(772), Decode(772, 13338, 7))
        End Function

        Public Shared Function CachedString773() As String
            Return If(DecodedStrings(773), Decode(773, 13345, 34))
        End Function

        Public Shared Function CachedString774() As String
            Return If(DecodedStrings(774), Decode(774, 13379, 243))
        End Function

        Public Shared Function CachedString775() As String
            Return If(DecodedStrings(775), Decode(775, 13622, 47))
        End Function

        Public Shared Function CachedString776() As String
            Return If(DecodedStrings(776), Decode(776, 13669, 38))
        End Function

        Public Shared Function CachedString777() As String
            Return If(DecodedStrings(777), Decode(777, 13707, 42))
        End Function

        Public Shared Function CachedString1142() As String
            Return If(DecodedStrings(1142), Decode(1142, 13749, 21))
        End Function

        Public Shared Function CachedText233() As String
            Return If(DecodedStrings(233), Decode(233, 13770, 7))
        End Function

        Public Shared Function CachedText234() As String
            Return If(DecodedStrings(234), Decode(234, 13777, 58))
        End Function

        Public Shared Function CachedText236() As String
            Return If(DecodedStrings(236), Decode(236, 13835, 16))
        End Function

        Public Shared Function CachedText237() As String
            Return If(DecodedStrings(237), Decode(237, 13851, 95))
        End Function

        Public Shared Function CachedText239() As String
            Return If(DecodedStrings(239), Decode(239, 13946, 6))
        End Function

        Public Shared Function CachedText240() As String
            Return If(DecodedStrings(240), Decode(240, 13952, 6))
        End Function

        Public Shared Function CachedText241() As String
            Return If(DecodedStrings(241), Decode(241, 13958, 6))
        End Function

        Public Shared Function CachedText242() As String
            Return If(DecodedStrings(242), Decode(242, 13964, 7))
        End Function

        Public Shared Function CachedText243() As String
            Return If(DecodedStrings(243), Decode(243, 13971, 24))
        End Function

        Public Shared Function CachedText244() As String
            Return If(DecodedStrings(244), Decode(244, 13995, 9))
        End Function

        Public Shared Function CachedText245() As String
            Return If(DecodedStrings(245), Decode(245, 14004, 8))
        End Function

        Public Shared Function CachedText246() As String
            Return If(DecodedStrings(246), Decode(246, 14012, 7))
        End Function

        Public Shared Function CachedText247() As String
            Return If(DecodedStrings(247), Decode(247, 14019, 53))
        End Function

        Public Shared Function CachedText249() As String
            Return If(DecodedStrings(249), Decode(249, 14072, 20))
        End Function

        Public Shared Function CachedText250() As String
            Return If(DecodedStrings(250), Decode(250, 14092, 57))
        End Function

        Public Shared Function CachedText251() As String
            Return If(DecodedStrings(251), Decode(251, 14149, 10))
        End Function

        Public Shared Function CachedText252() As String
            Return If(DecodedStrings(252), Decode(252, 14159, 18))
        End Function

        Public Shared Function CachedText253() As String
            Return If(DecodedStrings(253), Decode(253, 14177, 6))
        End Function

        Public Shared Function CachedText254() As String
            Return If(DecodedStrings(254), Decode(254, 14183, 6))
        End Function

        Public Shared Function CachedText255() As String
            Return If(DecodedStrings(255), Decode(255, 14189, 74))
        End Function

        Public Shared Function CachedText256() As String
            Return If(DecodedStrings(256), Decode(256, 14263, 25))
        End Function

        Public Shared Function CachedText257() As String
            Return If(DecodedStrings(257), Decode(257, 14288, 39))
        End Function

        Public Shared Function CachedText258() As String
            Return If(DecodedStrings(258), Decode(258, 14327, 2))
        End Function

        Public Shared Function CachedText259() As String
            Return If(DecodedStrings(259), Decode(259, 14329, 66))
        End Function

        Public Shared Function CachedText260() As String
            Return If(DecodedStrings(260), Decode(260, 14395, 59))
        End Function

        Public Shared Function CachedText261() As String
            Return If(DecodedStrings(261), Decode(261, 14454, 42))
        End Function

        Public Shared Function CachedText262() As String
            Return If(DecodedStrings(262), Decode(262, 14496, 82))
        End Function

        Public Shared Function CachedText263() As String
            Return If(DecodedStrings(263), Decode(263, 14578, 83))
        End Function

        Public Shared Function CachedText264() As String
            Return If(DecodedStrings(264), Decode(264, 14661, 43))
        End Function

        Public Shared Function CachedText265() As String
            Return If(DecodedStrings(265), Decode(265, 14704, 41))
        End Function

        Public Shared Function CachedText266() As String
            Return If(DecodedStrings(266), Decode(266, 14745, 34))
        End Function

        Public Shared Function CachedText267() As String
            Return If(DecodedStrings(267), Decode(267, 14779, 42))
        End Function

        Public Shared Function CachedText268() As String
            Return If(DecodedStrings(268), Decode(268, 14821, 32))
        End Function

        Public Shared Function CachedText269() As String
            Return If(DecodedStrings(269), Decode(269, 14853, 114))
        End Function

        Public Shared Function CachedText270() As String
            Return If(DecodedStrings(270), Decode(270, 14967, 11))
        End Function

        Public Shared Function CachedText271() As String
            Return If(DecodedStrings(271), Decode(271, 14978, 19))
        End Function

        Public Shared Function CachedText272() As String
            Return If(DecodedStrings(272), Decode(272, 14997, 37))
        End Function

        Public Shared Function CachedText273() As String
            Return If(DecodedStrings(273), Decode(273, 15034, 100))
        End Function

        Public Shared Function CachedText274() As String
            Return If(DecodedStrings(274), Decode(274, 15134, 1))
        End Function

        Public Shared Function CachedText275() As String
            Return If(DecodedStrings(275), Decode(275, 15135, 66))
        End Function

        Public Shared Function CachedText276() As String
            Return If(DecodedStrings(276), Decode(276, 15201, 19))
        End Function

        Public Shared Function CachedText277() As String
            Return If(DecodedStrings(277), Decode(277, 15220, 64))
        End Function

        Public Shared Function CachedText278() As String
            Return If(DecodedStrings(278), Decode(278, 15284, 18))
        End Function

        Public Shared Function CachedText279() As String
            Return If(DecodedStrings(279), Decode(279, 15302, 36))
        End Function

        Public Shared Function CachedText280() As String
            Return If(DecodedStrings(280), Decode(280, 15338, 86))
        End Function

        Public Shared Function CachedText281() As String
            Return If(DecodedStrings(281), Decode(281, 15424, 4))
        End Function

        Public Shared Function CachedText282() As String
            Return If(DecodedStrings(282), Decode(282, 15428, 26))
        End Function

        Public Shared Function CachedText283() As String
            Return If(DecodedStrings(283), Decode(283, 15454, 7))
        End Function

        Public Shared Function CachedText284() As String
            Return If(DecodedStrings(284), Decode(284, 15461, 8))
        End Function

        Public Shared Function CachedText285() As String
            Return If(DecodedStrings(285), Decode(285, 15469, 13))
        End Function

        Public Shared Function CachedText286() As String
            Return If(DecodedStrings(286), Decode(286, 15482, 7))
        End Function

        Public Shared Function CachedText287() As String
            Return If(DecodedStrings(287), Decode(287, 15489, 63))
        End Function

        Public Shared Function CachedText288() As String
            Return If(DecodedStrings(288), Decode(288, 15552, 29))
        End Function

        Public Shared Function CachedText289() As String
            Return If(DecodedStrings(289), Decode(289, 15581, 51))
        End Function

        Public Shared Function CachedText290() As String
            Return If(DecodedStrings(290), Decode(290, 15632, 8))
        End Function

        Public Shared Function CachedText291() As String
            Return If(DecodedStrings(291), Decode(291, 15640, 21))
        End Function

        Public Shared Function CachedText292() As String
            Return If(DecodedStrings(292), Decode(292, 15661, 20))
        End Function

        Public Shared Function CachedText293() As String
            Return If(DecodedStrings(293), Decode(293, 15681, 66))
        End Function

        Public Shared Function CachedText294() As String
            Return If(DecodedStrings(294), Decode(294, 15747, 39))
        End Function

        Public Shared Function CachedText295() As String
            Return If(DecodedStrings(295), Decode(295, 15786, 31))
        End Function

        Public Shared Function CachedText296() As String
            Return If(DecodedStrings(296), Decode(296, 15817, 44))
        End Function

        Public Shared Function CachedText297() As String
            Return If(DecodedStrings(297), Decode(297, 15861, 44))
        End Function

        Public Shared Function CachedText298() As String
            Return If(DecodedStrings(298), Decode(298, 15905, 3))
        End Function

        Public Shared Function CachedText299() As String
            Return If(DecodedStrings(299), Decode(299, 15908, 2))
        End Function

        Public Shared Function CachedText300() As String
            Return If(DecodedStrings(300), Decode(300, 15910, 6))
        End Function

        Public Shared Function CachedText301() As String
            Return If(DecodedStrings(301), Decode(301, 15916, 25))
        End Function

        Public Shared Function CachedText302() As String
            Return If(DecodedStrings(302), Decode(302, 15941, 7))
        End Function

        Public Shared Function CachedText303() As String
            Return If(DecodedStrings(303), Decode(303, 15948, 6))
        End Function

        Public Shared Function CachedText304() As String
            Return If(DecodedStrings(304), Decode(304, 15954, 4))
        End Function

        Public Shared Function CachedText305() As String
            Return If(DecodedStrings(305), Decode(305, 15958, 7))
        End Function

        Public Shared Function CachedText306() As String
            Return If(DecodedStrings(306), Decode(306, 15965, 6))
        End Function

        Public Shared Function CachedText307() As String
            Return If(DecodedStrings(307), Decode(307, 15971, 6))
        End Function

        Public Shared Function CachedText308() As String
            Return If(DecodedStrings(308), Decode(308, 15977, 20))
        End Function

        Public Shared Function CachedText309() As String
            Return If(DecodedStrings(309), Decode(309, 15997, 20))
        End Function

        Public Shared Function CachedText310() As String
            Return If(DecodedStrings(310), Decode(310, 16017, 8))
        End Function

        Public Shared Function CachedText311() As String
            Return If(DecodedStrings(311), Decode(311, 16025, 10))
        End Function

        Public Shared Function CachedText312() As String
            Return If(DecodedStrings(312), Decode(312, 16035, 31))
        End Function

        Public Shared Function CachedText313() As String
            Return If(DecodedStrings(313), Decode(313, 16066, 5))
        End Function

        Public Shared Function CachedText314() As String
            Return If(DecodedStrings(314), Decode(314, 16071, 4))
        End Function

        Public Shared Function CachedText315() As String
            Return If(DecodedStrings(315), Decode(315, 16075, 24))
        End Function

        Public Shared Function CachedText316() As String
            Return If(DecodedStrings(316), Decode(316, 16099, 7))
        End Function

        Public Shared Function CachedText317() As String
            Return If(DecodedStrings(317), Decode(317, 16106, 7))
        End Function

        Public Shared Function CachedText318() As String
            Return If(DecodedStrings(318), Decode(318, 16113, 23))
        End Function

        Public Shared Function CachedText319() As String
            Return If(DecodedStrings(319), Decode(319, 16136, 8))
        End Function

        Public Shared Function CachedText320() As String
            Return If(DecodedStrings(320), Decode(320, 16144, 43))
        End Function

        Public Shared Function CachedText321() As String
            Return If(DecodedStrings(321), Decode(321, 16187, 6))
        End Function

        Public Shared Function CachedText322() As String
            Return If(DecodedStrings(322), Decode(322, 16193, 38))
        End Function

        Public Shared Function CachedText323() As String
            Return If(DecodedStrings(323), Decode(323, 16231, 35))
        End Function

        Public Shared Function CachedText324() As String
            Return If(DecodedStrings(324), Decode(324, 16266, 1))
        End Function

        Public Shared Function CachedText325() As String
            Return If(DecodedStrings(325), Decode(325, 16267, 28))
        End Function

        Public Shared Function CachedText326() As String
            Return If(DecodedStrings(326), Decode(326, 16295, 6))
        End Function

        Public Shared Function CachedText327() As String
            Return If(DecodedStrings(327), Decode(327, 16301, 118))
        End Function

        Public Shared Function CachedText338() As String
            Return If(DecodedStrings(338), Decode(338, 16419, 3))
        End Function

        Public Shared Function GetString467() As String
            Return If(DecodedStrings(467), Decode(467, 16422, 10))
        End Function

        Public Shared Function GetString648() As String
            Return If(DecodedStrings(648), Decode(648, 16432, 6))
        End Function

        Public Shared Function CachedString799() As String
            Return If(DecodedStrings(799), Decode(799, 16438, 13))
        End Function

        Public Shared Function CachedString800() As String
            Return If(DecodedStrings(800), Decode(800, 16451, 34))
        End Function

        Public Shared Function CachedString801() As String
            Return If(DecodedStrings(801), Decode(801, 16485, 12))
        End Function

        Public Shared Function CachedString802() As String
            Return If(DecodedStrings(802), Decode(802, 16497, 19))
        End Function

        Public Shared Function CachedString803() As String
            Return If(DecodedStrings(803), Decode(803, 16516, 85))
        End Function

        Public Shared Function CachedString804() As String
            Return If(DecodedStrings(804), Decode(804, 16601, 12))
        End Function

        Public Shared Function CachedString805() As String
            Return If(DecodedStrings(805), Decode(805, 16613, 12))
        End Function

        Public Shared Function CachedString806() As String
            Return If(DecodedStrings(806), Decode(806, 16625, 9))
        End Function

        Public Shared Function CachedString807() As String
            Return If(DecodedStrings(807), Decode(807, 16634, 9))
        End Function

        Public Shared Function CachedString808() As String
            Return If(DecodedStrings(808), Decode(808, 16643, 99))
        End Function

        Public Shared Function CachedString809() As String
            Return If(DecodedStrings(809), Decode(809, 16742, 139))
        End Function

        Public Shared Function CachedString810() As String
            Return If(DecodedStrings(810), Decode(810, 16881, 133))
        End Function

        Public Shared Function CachedString811() As String
            Return If(DecodedStrings(811), Decode(811, 17014, 136))
        End Function

        Public Shared Function CachedString812() As String
            Return If(DecodedStrings(812), Decode(812, 17150, 72))
        End Function

        Public Shared Function CachedString813() As String
            Return If(DecodedStrings(813), Decode(813, 17222, 62))
        End Function

        Public Shared Function CachedString814() As String
            Return If(DecodedStrings(814), Decode(814, 17284, 14))
        End Function

        Public Shared Function CachedString815() As String
            Return If(DecodedStrings(815), Decode(815, 17298, 27))
        End Function

        Public Shared Function CachedString816() As String
            Return If(DecodedStrings(816), Decode(816, 17325, 13))
        End Function

        Public Shared Function CachedString817() As String
            Return If(DecodedStrings(817), Decode(817, 17338, 12))
        End Function

        Public Shared Function CachedString818() As String
            Return If(DecodedStrings(818), Decode(818, 17350, 32))
        End Function

        Public Shared Function CachedString819() As String
            Return If(DecodedStrings(819), Decode(819, 17382, 34))
        End Function

        Public Shared Function CachedString820() As String
            Return If(DecodedStrings(820), Decode(820, 17416, 14))
        End Function

        Public Shared Function CachedString821() As String
            Return If(DecodedStrings(821), Decode(821, 17430, 27))
        End Function

        Public Shared Function CachedString822() As String
            Return If(DecodedStrings(822), Decode(822, 17457, 12))
        End Function

        Public Shared Function CachedString823() As String
            Return If(DecodedStrings(823), Decode(823, 17469, 32))
        End Function

        Public Shared Function CachedString824() As String
            Return If(DecodedStrings(824), Decode(824, 17501, 36))
        End Function

        Public Shared Function CachedString825() As String
            Return If(DecodedStrings(825), Decode(825, 17537, 16))
        End Function

        Public Shared Function CachedString826() As String
            Return If(DecodedStrings(826), Decode(826, 17553, 38))
        End Function

        Public Shared Function CachedString827() As String
            Return If(DecodedStrings(827), Decode(827, 17591, 17))
        End Function

        Public Shared Function CachedString828() As String
            Return If(DecodedStrings(828), Decode(828, 17608, 40))
        End Function

        Public Shared Function CachedString829() As String
            Return If(DecodedStrings(829), Decode(829, 17648, 36))
        End Function

        Public Shared Function CachedString830() As String
            Return If(DecodedStrings(830), Decode(830, 17684, 18))
        End Function

        Public Shared Function CachedString831() As String
            Return If(DecodedStrings(831), Decode(831, 17702, 32))
        End Function

        Public Shared Function CachedString832() As String
            Return If(DecodedStrings(832), Decode(832, 17734, 13))
        End Function

        Public Shared Function CachedString833() As String
            Return If(DecodedStrings(833), Decode(833, 17747, 15))
        End Function

        Public Shared Function CachedString834() As String
            Return If(DecodedStrings(834), Decode(834, 17762, 28))
        End Function

        Public Shared Function CachedString835() As String
            Return If(DecodedStrings(835), Decode(835, 17790, 21))
        End Function

        Public Shared Function CachedString836() As String
            Return If(DecodedStrings(836), Decode(836, 17811, 38))
        End Function

        Public Shared Function CachedString837() As String
            Return If(DecodedStrings(837), Decode(837, 17849, 45))
        End Function

        Public Shared Function CachedString838() As String
            Return If(DecodedStrings(838), Decode(838, 17894, 43))
        End Function

        Public Shared Function CachedString839() As String
            Return If(DecodedStrings(839), Decode(839, 17937, 24))
        End Function

        Public Shared Function CachedString840() As String
            Return If(DecodedStrings(840), Decode(840, 17961, 38))
        End Function

        Public Shared Function CachedString841() As String
            Return If(DecodedStrings(841), Decode(841, 17999, 7))
        End Function

        Public Shared Function CachedString842() As String
            Return If(DecodedStrings(842), Decode(842, 18006, 6))
        End Function

        Public Shared Function CachedString843() As String
            Return If(DecodedStrings(843), Decode(843, 18012, 27))
        End Function

        Public Shared Function CachedString844() As String
            Return If(DecodedStrings(844), Decode(844, 18039, 16))
        End Function

        Public Shared Function CachedString845() As String
            Return If(DecodedStrings(845), Decode(845, 18055, 17))
        End Function

        Public Shared Function CachedString846() As String
            Return If(DecodedStrings(846), Decode(846, 18072, 5))
        End Function

        Public Shared Function CachedString847() As String
            Return If(DecodedStrings(847), Decode(847, 18077, 11))
        End Function

        Public Shared Function CachedString848() As String
            Return If(DecodedStrings(848), Decode(848, 18088, 10))
        End Function

        Public Shared Function CachedString849() As String
            Return If(DecodedStrings(849), Decode(849, 18098, 30))
        End Function

        Public Shared Function CachedString850() As String
            Return If(DecodedStrings(850), Decode(850, 18128, 3))
        End Function

        Public Shared Function CachedString851() As String
            Return If(DecodedStrings(851), Decode(851, 18131, 8))
        End Function

        Public Shared Function CachedString852() As String
            Return If(DecodedStrings(852), Decode(852, 18139, 10))
        End Function

        Public Shared Function CachedString853() As String
            Return If(DecodedStrings(853), Decode(853, 18149, 7))
        End Function

        Public Shared Function CachedString854() As String
            Return If(DecodedStrings(854), Decode(854, 18156, 10))
        End Function

        Public Shared Function CachedString855() As String
            Return If(DecodedStrings(855), Decode(855, 18166, 17))
        End Function

        Public Shared Function CachedString856() As String
            Return If(DecodedStrings(856), Decode(856, 18183, 10))
        End Function

        Public Shared Function CachedString857() As String
            Return If(DecodedStrings(857), Decode(857, 18193, 8))
        End Function

        Public Shared Function CachedString858() As String
            Return If(DecodedStrings(858), Decode(858, 18201, 30))
        End Function

        Public Shared Function CachedString859() As String
            Return If(DecodedStrings(859), Decode(859, 18231, 30))
        End Function

        Public Shared Function CachedString860() As String
            Return If(DecodedStrings(860), Decode(860, 18261, 4))
        End Function

        Public Shared Function CachedString861() As String
            Return If(DecodedStrings(861), Decode(861, 18265, 8))
        End Function

        Public Shared Function CachedString862() As String
            Return If(DecodedStrings(862), Decode(862, 18273, 3))
        End Function

        Public Shared Function CachedString863() As String
            Return If(DecodedStrings(863), Decode(863, 18276, 10))
        End Function

        Public Shared Function CachedString864() As String
            Return If(DecodedStrings(864), Decode(864, 18286, 19))
        End Function

        Public Shared Function CachedString865() As String
            Return If(DecodedStrings(865), Decode(865, 18305, 8))
        End Function

        Public Shared Function CachedString866() As String
            Return If(DecodedStrings(866), Decode(866, 18313, 28))
        End Function

        Public Shared Function CachedString867() As String
            Return If(DecodedStrings(867), Decode(867, 18341, 12))
        End Function

        Public Shared Function CachedString868() As String
            Return If(DecodedStrings(868), Decode(868, 18353, 5))
        End Function

        Public Shared Function CachedString869() As String
            Return If(DecodedStrings(869), Decode(869, 18358, 33))
        End Function

        Public Shared Function CachedString870() As String
            Return If(DecodedStrings(870), Decode(870, 18391, 2))
        End Function

        Public Shared Function CachedString871() As String
            Return If(DecodedStrings(871), Decode(871, 18393, 34))
        End Function

        Public Shared Function CachedString872() As String
            Return If(DecodedStrings(872), Decode(872, 18427, 3))
        End Function

        Public Shared Function CachedString873() As String
            Return If(DecodedStrings(873), Decode(873, 18430, 3))
        End Function

        Public Shared Function CachedString874() As String
            Return If(DecodedStrings(874), Decode(874, 18433, 3))
        End Function

        Public Shared Function CachedString875() As String
            Return If(DecodedStrings(875), Decode(875, 18436, 42))
        End Function

        Public Shared Function CachedString876() As String
            Return If(DecodedStrings(876), Decode(876, 18478, 1))
        End Function

        Public Shared Function CachedString877() As String
            Return If(DecodedStrings(877), Decode(877, 18479, 4))
        End Function

        Public Shared Function CachedString878() As String
            Return If(DecodedStrings(878), Decode(878, 18483, 19))
        End Function

        Public Shared Function CachedString879() As String
            Return If(DecodedStrings(879), Decode(879, 18502, 5))
        End Function

        Public Shared Function CachedString880() As String
            Return If(DecodedStrings(880), Decode(880, 18507, 9))
        End Function

        Public Shared Function CachedString881() As String
            Return If(DecodedStrings(881), Decode(881, 18516, 19))
        End Function

        Public Shared Function CachedString882() As String
            Return If(DecodedStrings(882), Decode(882, 18535, 4))
        End Function

        Public Shared Function CachedString883() As String
            Return If(DecodedStrings(883), Decode(883, 18539, 3))
        End Function

        Public Shared Function CachedString884() As String
            Return If(DecodedStrings(884), Decode(884, 18542, 3))
        End Function

        Public Shared Function CachedString885() As String
            Return If(DecodedStrings(885), Decode(885, 18545, 3))
        End Function

        Public Shared Function CachedString886() As String
            Return If(DecodedStrings(886), Decode(886, 18548, 4))
        End Function

        Public Shared Function CachedString887() As String
            Return If(DecodedStrings(887), Decode(887, 18552, 4))
        End Function

        Public Shared Function CachedString888() As String
            Return If(DecodedStrings(888), Decode(888, 18556, 19))
        End Function

        Public Shared Function CachedString889() As String
            Return If(DecodedStrings(889), Decode(889, 18575, 46))
        End Function

        Public Shared Function CachedString890() As String
            Return If(DecodedStrings(890), Decode(890, 18621, 17))
        End Function

        Public Shared Function CachedString891() As String
            Return If(DecodedStrings(891), Decode(891, 18638, 17))
        End Function

        Public Shared Function CachedString892() As String
            Return If(DecodedStrings(892), Decode(892, 18655, 41))
        End Function

        Public Shared Function CachedString893() As String
            Return If(DecodedStrings(893), Decode(893, 18696, 20))
        End Function

        Public Shared Function CachedString894() As String
            Return If(DecodedStrings(894), Decode(894, 18716, 44))
        End Function

        Public Shared Function CachedString895() As String
            Return If(DecodedStrings(895), Decode(895, 18760, 18))
        End Function

        Public Shared Function CachedString896() As String
            Return If(DecodedStrings(896), Decode(896, 18778, 42))
        End Function

        Public Shared Function CachedString897() As String
            Return If(DecodedStrings(897), Decode(897, 18820, 19))
        End Function

        Public Shared Function CachedString898() As String
            Return If(DecodedStrings(898), Decode(898, 18839, 21))
        End Function

        Public Shared Function CachedString899() As String
            Return If(DecodedStrings(899), Decode(899, 18860, 20))
        End Function

        Public Shared Function CachedString900() As String
            Return If(DecodedStrings(900), Decode(900, 18880, 41))
        End Function

        Public Shared Function CachedString901() As String
            Return If(DecodedStrings(901), Decode(901, 18921, 34))
        End Function

        Public Shared Function CachedString902() As String
            Return If(DecodedStrings(902), Decode(902, 18955, 41))
        End Function

        Public Shared Function CachedString903() As String
            Return If(DecodedStrings(903), Decode(903, 18996, 44))
        End Function

        Public Shared Function CachedString904() As String
            Return If(DecodedStrings(904), Decode(904, 19040, 35))
        End Function

        Public Shared Function CachedString905() As String
            Return If(DecodedStrings(905), Decode(905, 19075, 37))
        End Function

        Public Shared Function CachedString906() As String
            Return If(DecodedStrings(906), Decode(906, 19112, 27))
        End Function

        Public Shared Function CachedString907() As String
            Return If(DecodedStrings(907), Decode(907, 19139, 20))
        End Function

        Public Shared Function CachedString908() As String
            Return If(DecodedStrings(908), Decode(908, 19159, 41))
        End Function

        Public Shared Function CachedString909() As String
            Return If(DecodedStrings(909), Decode(909, 19200, 53))
        End Function

        Public Shared Function CachedString910() As String
            Return If(DecodedStrings(910), Decode(910, 19253, 13))
        End Function

        Public Shared Function CachedString911() As String
            Return If(DecodedStrings(911), Decode(911, 19266, 9))
        End Function

        Public Shared Function CachedString912() As String
            Return If(DecodedStrings(912), Decode(912, 19275, 33))
        End Function

        Public Shared Function CachedString913() As String
            Return If(DecodedStrings(913), Decode(913, 19308, 125))
        End Function

        Public Shared Function CachedString914() As String
            Return If(DecodedStrings(914), Decode(914, 19433, 9))
        End Function

        Public Shared Function CachedString915() As String
            Return If(DecodedStrings(915), Decode(915, 19442, 12))
        End Function

        Public Shared Function CachedString916() As String
            Return If(DecodedStrings(916), Decode(916, 19454, 6))
        End Function

        Public Shared Function CachedString917() As String
            Return If(DecodedStrings(917), Decode(917, 19460, 31))
        End Function

        Public Shared Function CachedString918() As String
            Return If(DecodedStrings(918), Decode(918, 19491, 13))
        End Function

        Public Shared Function CachedString919() As String
            Return If(DecodedStrings(919), Decode(919, 19504, 21))
        End Function

        Public Shared Function CachedString920() As String
            Return If(DecodedStrings(920), Decode(920, 19525, 13))
        End Function

        Public Shared Function CachedString921() As String
            Return If(DecodedStrings(921), Decode(921, 19538, 31))
        End Function

        Public Shared Function CachedString922() As String
            Return If(DecodedStrings(922), Decode(922, 19569, 7))
        End Function

        Public Shared Function CachedString923() As String
            Return If(DecodedStrings(923), Decode(923, 19576, 26))
        End Function

        Public Shared Function CachedString924() As String
            Return If(DecodedStrings(924), Decode(924, 19602, 14))
        End Function

        Public Shared Function CachedString925() As String
            Return If(DecodedStrings(925), Decode(925, 19616, 54))
        End Function

        Public Shared Function CachedString926() As String
            Return If(DecodedStrings(926), Decode(926, 19670, 16))
        End Function

        Public Shared Function CachedString927() As String
            Return If(DecodedStrings(927), Decode(927, 19686, 54))
        End Function

        Public Shared Function CachedString928() As String
            Return If(DecodedStrings(928), Decode(928, 19740, 42))
        End Function

        Public Shared Function CachedString929() As String
            Return If(DecodedStrings(929), Decode(929, 19782, 16))
        End Function

        Public Shared Function CachedString930() As String
            Return If(DecodedStrings(930), Decode(930, 19798, 39))
        End Function

        Public Shared Function CachedString931() As String
            Return If(DecodedStrings(931), Decode(931, 19837, 19))
        End Function

        Public Shared Function CachedString932() As String
            Return If(DecodedStrings(932), Decode(932, 19856, 45))
        End Function

        Public Shared Function CachedString933() As String
            Return If(DecodedStrings(933), Decode(933, 19901, 15))
        End Function

        Public Shared Function CachedString934() As String
            Return If(DecodedStrings(934), Decode(934, 19916, 36))
        End Function

        Public Shared Function CachedString935() As String
            Return If(DecodedStrings(935), Decode(935, 19952, 55))
        End Function

        Public Shared Function CachedString936() As String
            Return If(DecodedStrings(936), Decode(936, 20007, 44))
        End Function

        Public Shared Function CachedString1013() As String
            Return If(DecodedStrings(1013), Decode(1013, 20051, 170))
        End Function

        Public Shared Function CachedString1014() As String
            Return If(DecodedStrings(1014), Decode(1014, 20221, 56))
        End Function

        Public Shared Function CachedString1015() As String
            Return If(DecodedStrings(1015), Decode(1015, 20277, 10))
        End Function

        Public Shared Function CachedString1016() As String
            Return If(DecodedStrings(1016), Decode(1016, 20287, 6))
        End Function

        Public Shared Function CachedString1017() As String
            Return If(DecodedStrings(1017), Decode(1017, 20293, 8))
        End Function

        Public Shared Function CachedString1018() As String
            Return If(DecodedStrings(1018), Decode(1018, 20301, 12))
        End Function

        Public Shared Function CachedString1019() As String
            Return If(DecodedStrings(1019), Decode(1019, 20313, 6))
        End Function

        Public Shared Function CachedString1020() As String
            Return If(DecodedStrings(1020), Decode(1020, 20319, 17))
        End Function

        Public Shared Function CachedString1021() As String
            Return If(DecodedStrings(1021), Decode(1021, 20336, 32))
        End Function

        Public Shared Function CachedString1022() As String
            Return If(DecodedStrings(1022), Decode(1022, 20368, 13))
        End Function

        Public Shared Function CachedString1023() As String
            Return If(DecodedStrings(1023), Decode(1023, 20381, 18))
        End Function

        Public Shared Function CachedString1024() As String
            Return If(DecodedStrings(1024), Decode(1024, 20399, 15))
        End Function

        Public Shared Function CachedString1025() As String
            Return If(DecodedStrings(1025), Decode(1025, 20414, 33))
        End Function

        Public Shared Function CachedString1026() As String
            Return If(DecodedStrings(1026), Decode(1026, 20447, 78))
        End Function

        Public Shared Function CachedString1027() As String
            Return If(DecodedStrings(1027), Decode(1027, 20525, 12))
        End Function

        Public Shared Function CachedString1028() As String
            Return If(DecodedStrings(1028), Decode(1028, 20537, 11))
        End Function

        Public Shared Function CachedString1029() As String
            Return If(DecodedStrings(1029), Decode(1029, 20548, 14))
        End Function

        Public Shared Function CachedString1030() As String
            Return If(DecodedStrings(1030), Decode(1030, 20562, 69))
        End Function

        Public Shared Function CachedString1031() As String
            Return If(DecodedStrings(1031), Decode(1031, 20631, 36))
        End Function

        Public Shared Function CachedString1032() As String
            Return If(DecodedStrings(1032), Decode(1032, 20667, 40))
        End Function

        Public Shared Function CachedString1033() As String
            Return If(DecodedStrings(1033), Decode(1033, 20707, 93))
        End Function

        Public Shared Function CachedString1034() As String
            Return If(DecodedStrings(1034), Decode(1034, 20800, 32))
        End Function

        Public Shared Function CachedString1035() As String
            Return If(DecodedStrings(1035), Decode(1035, 20832, 17))
        End Function

        Public Shared Function CachedString1036() As String
            Return If(DecodedStrings(1036), Decode(1036, 20849, 5))
        End Function

        Public Shared Function CachedString1037() As String
            Return If(DecodedStrings(1037), Decode(1037, 20854, 4))
        End Function

        Public Shared Function CachedString1038() As String
            Return If(DecodedStrings(1038), Decode(1038, 20858, 13))
        End Function

        Public Shared Function CachedString1039() As String
            Return If(DecodedStrings(1039), Decode(1039, 20871, 2))
        End Function

        Public Shared Function CachedString1040() As String
            Return If(DecodedStrings(1040), Decode(1040, 20873, 4))
        End Function

        Public Shared Function CachedString1041() As String
            Return If(DecodedStrings(1041), Decode(1041, 20877, 6))
        End Function

        Public Shared Function CachedString1042() As String
            Return If(DecodedStrings(1042), Decode(1042, 20883, 113))
        End Function

        Public Shared Function CachedString1043() As String
            Return If(DecodedStrings(1043), Decode(1043, 20996, 53))
        End Function

        Public Shared Function CachedString1044() As String
            Return If(DecodedStrings(1044), Decode(1044, 21049, 21))
        End Function

        Public Shared Function CachedString1045() As String
            Return If(DecodedStrings(1045), Decode(1045, 21070, 36))
        End Function

        Public Shared Function CachedString1046() As String
            Return If(DecodedStrings(1046), Decode(1046, 21106, 50))
        End Function

        Public Shared Function CachedString1047() As String
            Return If(DecodedStrings(1047), Decode(1047, 21156, 41))
        End Function

        Public Shared Function CachedString1048() As String
            Return If(DecodedStrings(1048), Decode(1048, 21197, 36))
        End Function

        Public Shared Function CachedString1049() As String
            Return If(DecodedStrings(1049), Decode(1049, 21233, 46))
        End Function

        Public Shared Function CachedString1050() As String
            Return If(DecodedStrings(1050), Decode(1050, 21279, 265))
        End Function

        Public Shared Function CachedString1051() As String
            Return If(DecodedStrings(1051), Decode(1051, 21544, 32))
        End Function

        Public Shared Function CachedString1052() As String
            Return If(DecodedStrings(1052), Decode(1052, 21576, 390))
        End Function

        Public Shared Function CachedString1053() As String
            Return If(DecodedStrings(1053), Decode(1053, 21966, 48))
        End Function

        Public Shared Function CachedString1054() As String
            Return If(DecodedStrings(1054), Decode(1054, 22014, 7))
        End Function

        Public Shared Function CachedString1055() As String
            Return If(DecodedStrings(1055), Decode(1055, 22021, 8))
        End Function

        Public Shared Function CachedString1056() As String
            Return If(DecodedStrings(1056), Decode(1056, 22029, 5))
        End Function

        Public Shared Function CachedString1057() As String
            Return If(DecodedStrings(1057), Decode(1057, 22034, 45))
        End Function

        Public Shared Function CachedString1012() As String
            Return If(DecodedStrings(1012), Decode(1012, 22079, 35))
        End Function

        Public Shared Function CachedString1069() As String
            Return If(DecodedStrings(1069), Decode(1069, 22114, 22))
        End Function

        Public Shared Function CachedString1070() As String
            Return If(DecodedStrings(1070), Decode(1070, 22136, 23))
        End Function

        Public Shared Function CachedString1075() As String
            Return If(DecodedStrings(1075), Decode(1075, 22159, 31))
        End Function

        Public Shared Function CachedString1076() As String
            Return If(DecodedStrings(1076), Decode(1076, 22190, 37))
        End Function

        Public Shared Function CachedString1088() As String
            Return If(DecodedStrings(1088), Decode(1088, 22227, 34))
        End Function

        Public Shared Function CachedString1089() As String
            Return If(DecodedStrings(1089), Decode(1089, 22261, 44))
        End Function

        Public Shared Function CachedString1090() As String
            Return If(DecodedStrings(1090), Decode(1090, 22305, 45))
        End Function

        Public Shared Function CachedString1091() As String
            Return If(DecodedStrings(1091), Decode(1091, 22350, 37))
        End Function

        Public Shared Function CachedString1092() As String
            Return If(DecodedStrings(1092), Decode(1092, 22387, 37))
        End Function

        Public Shared Function CachedString1093() As String
            Return If(DecodedStrings(1093), Decode(1093, 22424, 36))
        End Function

        Public Shared Function CachedString1094() As String
            Return If(DecodedStrings(1094), Decode(1094, 22460, 36))
        End Function

        Public Shared Function CachedString1095() As String
            Return If(DecodedStrings(1095), Decode(1095, 22496, 38))
        End Function

        Public Shared Function CachedString1096() As String
            Return If(DecodedStrings(1096), Decode(1096, 22534, 39))
        End Function

        Public Shared Function CachedString1097() As String
            Return If(DecodedStrings(1097), Decode(1097, 22573, 34))
        End Function

        Public Shared Function CachedString1098() As String
            Return If(DecodedStrings(1098), Decode(1098, 22607, 41))
        End Function

        Public Shared Function CachedString1099() As String
            Return If(DecodedStrings(1099), Decode(1099, 22648, 38))
        End Function

        Public Shared Function CachedString1100() As String
            Return If(DecodedStrings(1100), Decode(1100, 22686, 40))
        End Function

        Public Shared Function CachedString1101() As String
            Return If(DecodedStrings(1101), Decode(1101, 22726, 51))
        End Function

        Public Shared Function CachedString1102() As String
            Return If(DecodedStrings(1102), Decode(1102, 22777, 49))
        End Function

        Public Shared Function CachedString1103() As String
            Return If(DecodedStrings(1103), Decode(1103, 22826, 36))
        End Function

        Public Shared Function CachedString1104() As String
            Return If(DecodedStrings(1104), Decode(1104, 22862, 36))
        End Function

        Public Shared Function CachedString1105() As String
            Return If(DecodedStrings(1105), Decode(1105, 22898, 45))
        End Function

        Public Shared Function CachedString1106() As String
            Return If(DecodedStrings(1106), Decode(1106, 22943, 43))
        End Function

        Public Shared Function CachedString1108() As String
            Return If(DecodedStrings(1108), Decode(1108, 22986, 27))
        End Function

        Public Shared Function CachedString1109() As String
            Return If(DecodedStrings(1109), Decode(1109, 23013, 28))
        End Function

        Public Shared Function CachedString1110() As String
            Return If(DecodedStrings(1110), Decode(1110, 23041, 39))
        End Function

        Public Shared Function CachedString1111() As String
            Return If(DecodedStrings(1111), Decode(1111, 23080, 42))
        End Function

        Public Shared Function CachedString1112() As String
            Return If(DecodedStrings(1112), Decode(1112, 23122, 36))
        End Function

        Public Shared Function CachedString1113() As String
            Return If(DecodedStrings(1113), Decode(1113, 23158, 30))
        End Function

        Public Shared Function CachedString1114() As String
            Return If(DecodedStrings(1114), Decode(1114, 23188, 39))
        End Function

        Public Shared Function CachedString1115() As String
            Return If(DecodedStrings(1115), Decode(1115, 23227, 35))
        End Function

        Public Shared Function CachedString1116() As String
            Return If(DecodedStrings(1116), Decode(1116, 23262, 37))
        End Function

        Public Shared Function CachedString1117() As String
            Return If(DecodedStrings(1117), Decode(1117, 23299, 31))
        End Function

        Public Shared Function CachedString1118() As String
            Return If(DecodedStrings(1118), Decode(1118, 23330, 36))
        End Function

        Public Shared Function CachedString1138() As String
            Return If(DecodedStrings(1138), Decode(1138, 23366, 36))
        End Function

        Public Shared Function CachedString1004() As String
            Return If(DecodedStrings(1004), Decode(1004, 23402, 47))
        End Function

        Public Shared Function CachedString1005() As String
            Return If(DecodedStrings(1005), Decode(1005, 23449, 28))
        End Function

        Public Shared Function CachedString1006() As String
            Return If(DecodedStrings(1006), Decode(1006, 23477, 30))
        End Function

        Public Shared Function CachedString1007() As String
            Return If(DecodedStrings(1007), Decode(1007, 23507, 28))
        End Function

        Public Shared Function CachedString1119() As String
            Return If(DecodedStrings(1119), Decode(1119, 23535, 44))
        End Function

        Public Shared Function CachedString1120() As String
            Return If(DecodedStrings(1120), Decode(1120, 23579, 39))
        End Function

        Public Shared Function CachedString1121() As String
            Return If(DecodedStrings(1121), Decode(1121, 23618, 57))
        End Function

        Public Shared Function CachedString1122() As String
            Return If(DecodedStrings(1122), Decode(1122, 23675, 39))
        End Function

        Public Shared Function CachedString1123() As String
            Return If(DecodedStrings(1123), Decode(1123, 23714, 36))
        End Function

        Public Shared Function CachedString1124() As String
            Return If(DecodedStrings(1124), Decode(1124, 23750, 41))
        End Function

        Public Shared Function CachedString1125() As String
            Return If(DecodedStrings(1125), Decode(1125, 23791, 39))
        End Function

        Public Shared Function CachedString1126() As String
            Return If(DecodedStrings(1126), Decode(1126, 23830, 44))
        End Function

        Public Shared Function CachedString1127() As String
            Return If(DecodedStrings(1127), Decode(1127, 23874, 27))
        End Function

        Public Shared Function CachedString1128() As String
            Return If(DecodedStrings(1128), Decode(1128, 23901, 42))
        End Function

        Public Shared Function CachedString1129() As String
            Return If(DecodedStrings(1129), Decode(1129, 23943, 32))
        End Function

        Public Shared Function CachedString1130() As String
            Return If(DecodedStrings(1130), Decode(1130, 23975, 41))
        End Function

        Public Shared Function CachedString1131() As String
            Return If(DecodedStrings(1131), Decode(1131, 24016, 43))
        End Function

        Public Shared Function CachedString1132() As String
            Return If(DecodedStrings(1132), Decode(1132, 24059, 34))
        End Function

        Public Shared Function CachedString1133() As String
            Return If(DecodedStrings(1133), Decode(1133, 24093, 42))
        End Function

        Public Shared Function CachedString1134() As String
            Return If(DecodedStrings(1134), Decode(1134, 24135, 45))
        End Function

        Public Shared Function CachedString1135() As String
            Return If(DecodedStrings(1135), Decode(1135, 24180, 44))
        End Function

        Public Shared Function CachedText356() As String
            Return If(DecodedStrings(356), Decode(356, 24224, 19))
        End Function

        Public Shared Function CachedText357() As String
            Return If(DecodedStrings(357), Decode(357, 24243, 20))
        End Function

        Public Shared Function GetString468() As String
            Return If(DecodedStrings(468), Decode(468, 24263, 11))
        End Function

        Public Shared Function GetString469() As String
            Return If(DecodedStrings(469), Decode(469, 24274, 10))
        End Function

        Public Shared Function GetString470() As String
            Return If(DecodedStrings(470), Decode(470, 24284, 10))
        End Function

        Public Shared Function GetString471() As String
            Return If(DecodedStrings(471), Decode(471, 24294, 12))
        End Function

        Public Shared Function GetString472() As String
            Return If(DecodedStrings(472), Decode(472, 24306, 18))
        End Function

        Public Shared Function GetString473() As String
            Return If(DecodedStrings(473), Decode(473, 24324, 14))
        End Function

        Public Shared Function GetString474() As String
            Return If(DecodedStrings(474), Decode(474, 24338, 17))
        End Function

        Public Shared Function GetString475() As String
            Return If(DecodedStrings(475), Decode(475, 24355, 8))
        End Function

        Public Shared Function GetString476() As String
            Return If(DecodedStrings(476), Decode(476, 24363, 14))
        End Function

        Public Shared Function GetString477() As String
            Return If(DecodedStrings(477), Decode(477, 24377, 13))
        End Function

        Public Shared Function GetString478() As String
            Return If(DecodedStrings(478), Decode(478, 24390, 53))
        End Function

        Public Shared Function GetString479() As String
            Return If(DecodedStrings(479), Decode(479, 24443, 20))
        End Function

        Public Shared Function GetString480() As String
            Return If(DecodedStrings(480), Decode(480, 24463, 20))
        End Function

        Public Shared Function GetString481() As String
            Return If(DecodedStrings(481), Decode(481, 24483, 17))
        End Function

        Public Shared Function GetString482() As String
            Return If(DecodedStrings(482), Decode(482, 24500, 1))
        End Function

        Public Shared Function GetString483() As String
            Return If(DecodedStrings(483), Decode(483, 24501, 14))
        End Function

        Public Shared Function GetString484() As String
            Return If(DecodedStrings(484), Decode(484, 24515, 5))
        End Function

        Public Shared Function GetString485() As String
            Return If(DecodedStrings(485), Decode(485, 24520, 2))
        End Function

        Public Shared Function GetString486() As String
            Return If(DecodedStrings(486), Decode(486, 24522, 47))
        End Function

        Public Shared Function CachedString989() As String
            Return If(DecodedStrings(989), Decode(989, 24569, 29))
        End Function

        Public Shared Function CachedString990() As String
            Return If(DecodedStrings(990), Decode(990, 24598, 29))
        End Function

        Public Shared Function CachedString991() As String
            Return If(DecodedStrings(991), Decode(991, 24627, 31))
        End Function

        Public Shared Function CachedString992() As String
            Return If(DecodedStrings(992), Decode(992, 24658, 31))
        End Function

        Public Shared Function CachedString993() As String
            Return If(DecodedStrings(993), Decode(993, 24689, 32))
        End Function

        Public Shared Function CachedString994() As String
            Return If(DecodedStrings(994), Decode(994, 24721, 35))
        End Function

        Public Shared Function CachedString995() As String
            Return If(DecodedStrings(995), Decode(995, 24756, 30))
        End Function

        Public Shared Function CachedString996() As String
            Return If(DecodedStrings(996), Decode(996, 24786, 28))
        End Function

        Public Shared Function CachedString997() As String
            Return If(DecodedStrings(997), Decode(997, 24814, 34))
        End Function

        Public Shared Function CachedString998() As String
            Return If(DecodedStrings(998), Decode(998, 24848, 45))
        End Function

        Public Shared Function CachedString999() As String
            Return If(DecodedStrings(999), Decode(999, 24893, 47))
        End Function

        Public Shared Function CachedString1000() As String
            Return If(DecodedStrings(1000), Decode(1000, 24940, 30))
        End Function

        Public Shared Function CachedString1001() As String
            Return If(DecodedStrings(1001), Decode(1001, 24970, 32))
        End Function

        Public Shared Function CachedString1002() As String
            Return If(DecodedStrings(1002), Decode(1002, 25002, 36))
        End Function

        Public Shared Function CachedString1003() As String
            Return If(DecodedStrings(1003), Decode(1003, 25038, 34))
        End Function

        Public Shared Function CachedString1008() As String
            Return If(DecodedStrings(1008), Decode(1008, 25072, 42))
        End Function

        Public Shared Function CachedString1009() As String
            Return If(DecodedStrings(1009), Decode(1009, 25114, 30))
        End Function

        Public Shared Function CachedString1010() As String
            Return If(DecodedStrings(1010), Decode(1010, 25144, 31))
        End Function

        Public Shared Function CachedString1011() As String
            Return If(DecodedStrings(1011), Decode(1011, 25175, 31))
        End Function

        Public Shared Function CachedString1058() As String
            Return If(DecodedStrings(1058), Decode(1058, 25206, 29))
        End Function

        Public Shared Function CachedString1059() As String
            Return If(DecodedStrings(1059), Decode(1059, 25235, 39))
        End Function

        Public Shared Function CachedString1060() As String
            Return If(DecodedStrings(1060), Decode(1060, 25274, 35))
        End Function

        Public Shared Function CachedString1061() As String
            Return If(DecodedStrings(1061), Decode(1061, 25309, 30))
        End Function

        Public Shared Function CachedString1062() As String
            Return If(DecodedStrings(1062), Decode(1062, 25339, 46))
        End Function

        Public Shared Function CachedString1063() As String
            Return If(DecodedStrings(1063), Decode(1063, 25385, 38))
        End Function

        Public Shared Function CachedString1064() As String
            Return If(DecodedStrings(1064), Decode(1064, 25423, 41))
        End Function

        Public Shared Function CachedString1065() As String
            Return If(DecodedStrings(1065), Decode(1065, 25464, 39))
        End Function

        Public Shared Function CachedString1066() As String
            Return If(DecodedStrings(1066), Decode(1066, 25503, 31))
        End Function

        Public Shared Function CachedString1067() As String
            Return If(DecodedStrings(1067), Decode(1067, 25534, 38))
        End Function

        Public Shared Function CachedString1068() As String
            Return If(DecodedStrings(1068), Decode(1068, 25572, 40))
        End Function

        Public Shared Function CachedString1071() As String
            Return If(DecodedStrings(1071), Decode(1071, 25612, 29))
        End Function

        Public Shared Function CachedString1072() As String
            Return If(DecodedStrings(1072), Decode(1072, 25641, 37))
        End Function

        Public Shared Function CachedString1073() As String
            Return If(DecodedStrings(1073), Decode(1073, 25678, 36))
        End Function

        Public Shared Function CachedString1074() As String
            Return If(DecodedStrings(1074), Decode(1074, 25714, 28))
        End Function

        Public Shared Function CachedString1077() As String
            Return If(DecodedStrings(1077), Decode(1077, 25742, 31))
        End Function

        Public Shared Function CachedString1078() As String
            Return If(DecodedStrings(1078), Decode(1078, 25773, 36))
        End Function

        Public Shared Function CachedString1079() As String
            Return If(DecodedStrings(1079), Decode(1079, 25809, 32))
        End Function

        Public Shared Function CachedString1080() As String
            Return If(DecodedStrings(1080), Decode(1080, 25841, 36))
        End Function

        Public Shared Function CachedString1081() As String
            Return If(DecodedStrings(1081), Decode(1081, 25877, 34))
        End Function

        Public Shared Function CachedString1082() As String
            Return If(DecodedStrings(1082), Decode(1082, 25911, 42))
        End Function

        Public Shared Function CachedString1083() As String
            Return If(DecodedStrings(1083), Decode(1083, 25953, 42))
        End Function

        Public Shared Function CachedString1084() As String
            Return If(DecodedStrings(1084), Decode(1084, 25995, 40))
        End Function

        Public Shared Function CachedString1085() As String
            Return If(DecodedStrings(1085), Decode(1085, 26035, 38))
        End Function

        Public Shared Function CachedString1086() As String
            Return If(DecodedStrings(1086), Decode(1086, 26073, 27))
        End Function

        Public Shared Function CachedString1087() As String
            Return If(DecodedStrings(1087), Decode(1087, 26100, 38))
        End Function

        Public Shared Function CachedString1107() As String
            Return If(DecodedStrings(1107), Decode(1107, 26138, 35))
        End Function

        Public Shared Function CachedString1136() As String
            Return If(DecodedStrings(1136), Decode(1136, 26173, 31))
        End Function

        Public Shared Function CachedString1137() As String
            Return If(DecodedStrings(1137), Decode(1137, 26204, 31))
        End Function

        Public Shared Function CachedString1139() As String
            Return If(DecodedStrings(1139), Decode(1139, 26235, 33))
        End Function

        Public Shared Function CachedString1140() As String
            Return If(DecodedStrings(1140), Decode(1140, 26268, 38))
        End Function

        Public Shared Function CachedString1141() As String
            Return If(DecodedStrings(1141), Decode(1141, 26306, 39))
        End Function

        Shared Sub New()
            DecodedStrings = New String(1142) {}
            EncodedData = New Byte() {229, 219, 205, 199, 231, 203, 224, 194, 197, 202, 206, 213, 212, 210, 193, 214, 206, 218, 204, 220, 221, 208, 216, 216, _
                225, 218, 215, 223, 155, 222, 218, 149, 254, 227, 250, 230, 251, 232, 228, 173, 246, 235, 229, 161, 201, 247, 225, 235, _
                211, 223, 184, 233, 236, 240, 234, 244, 246, 246, 226, 177, 255, 228, 180, 251, 133, 159, 200, 140, 128, 142, 142, 129, _
                135, 135, 206, 159, 201, 139, 139, 130, 147, 149, 201, 215, 159, 140, 140, 133, 205, 159, 159, 146, 151, 155, 152, 154, _
                173, 162, 166, 244, 255, 128, 188, 168, 172, 138, 164, 147, 163, 180, 171, 176, 168, 184, 189, 150, 174, 186, 178, 148, _
                182, 144, 188, 184, 179, 185, 160, 156, 78, 100, 88, 76, 64, 102, 72, 121, 71, 77, 65, 79, 82, 110, 64, 106, _
                74, 94, 86, 112, 90, 115, 83, 90, 93, 70, 68, 100, 68, 91, 79, 65, 111, 101, 105, 103, 122, 114, 119, 110, _
                110, 106, 101, 111, 114, 122, 127, 119, 127, 104, 119, 108, 108, 124, 121, 96, 101, 122, 126, 117, 121, 96, 58, 121, _
                5, 8, 9, 29, 7, 0, 2, 67, 10, 17, 5, 7, 70, 90, 68, 66, 1, 75, 5, 94, 69, 24, 14, 28, _
                28, 7, 47, 5, 15, 7, 17, 20, 63, 63, 32, 38, 60, 38, 54, 44, 54, 42, 47, 47, 25, 36, 43, 33, _
                63, 41, 61, 61, 55, 45, 57, 62, 38, 12, 37, 35, 63, 52, 56, 60, 207, 197, 220, 246, 199, 203, 207, 193, _
                203, 198, 206, 213, 249, 212, 193, 198, 200, 222, 204, 220, 204, 205, 211, 207, 211, 208, 211, 222, 195, 217, 192, 193, _
                243, 251, 237, 224, 234, 192, 252, 232, 236, 202, 228, 204, 239, 244, 247, 236, 244, 252, 184, 234, 251, 235, 232, 244, _
                252, 244, 176, 254, 228, 183, 229, 224, 143, 153, 145, 201, 158, 142, 158, 140, 143, 134, 148, 132, 148, 221, 196, 164, _
                138, 139, 148, 144, 157, 158, 136, 148, 157, 157, 163, 148, 132, 129, 157, 150, 175, 184, 157, 186, 171, 189, 133, 169, _
                131, 160, 163, 174, 179, 169, 176, 145, 163, 171, 189, 144, 186, 158, 191, 190, 183, 160, 163, 133, 185, 188, 177, 187, _
                75, 72, 75, 76, 93, 92, 115, 89, 77, 72, 69, 79, 84, 66, 66, 87, 95, 72, 80, 102, 74, 80, 87, 88, _
                92, 97, 85, 87, 68, 82, 71, 93, 94, 100, 99, 108, 96, 124, 111, 98, 114, 102, 83, 98, 105, 119, 97, 118, _
                127, 99, 104, 112, 108, 122, 111, 66, 123, 125, 85, 105, 102, 126, 102, 116, 30, 2, 7, 7, 42, 14, 24, 8, _
                47, 2, 9, 13, 39, 4, 7, 10, 15, 21, 12, 48, 26, 24, 15, 34, 39, 0, 21, 3, 41, 58, 21, 28, _
                38, 20, 27, 40, 56, 42, 24, 34, 41, 38, 46, 21, 46, 34, 100, 49, 53, 48, 61, 55, 126, 60, 51, 40, _
                62, 55, 112, 63, 57, 35, 116, 55, 207, 139, 219, 200, 216, 202, 200, 131, 227, 214, 212, 201, 201, 213, 205, 223, _
                219, 207, 209, 214, 208, 253, 217, 220, 192, 214, 194, 145, 249, 199, 209, 219, 195, 239, 218, 236, 234, 230, 254, 232, _
                225, 247, 213, 243, 239, 200, 244, 224, 244, 210, 252, 202, 251, 252, 238, 248, 230, 220, 224, 244, 248, 222, 240, 217, _
                133, 140, 129, 135, 187, 157, 128, 150, 144, 134, 132, 136, 148, 130, 135, 145, 165, 142, 138, 144, 131, 176, 140, 152, _
                156, 186, 148, 165, 153, 156, 145, 155, 143, 165, 172, 185, 161, 166, 162, 185, 141, 179, 165, 175, 143, 163, 145, 182, _
                191, 169, 145, 183, 184, 176, 153, 179, 182, 163, 191, 184, 184, 163, 177, 184, 75, 66, 68, 102, 94, 74, 66, 100, _
                70, 96, 82, 68, 71, 83, 65, 112, 73, 94, 74, 74, 95, 91, 81, 84, 92, 124, 64, 84, 88, 126, 80, 123, _
                111, 124, 93, 122, 107, 125, 92, 127, 109, 96, 101, 114, 117, 114, 119, 96, 104, 82, 118, 127, 113, 74, 111, 120, _
                96, 71, 120, 116, 54, 98, 103, 112, 24, 75, 11, 27, 11, 14, 24, 8, 6, 67, 6, 19, 9, 10, 68, 17, _
                18, 30, 88, 29, 31, 11, 29, 93, 29, 21, 80, 5, 30, 18, 84, 6, 35, 44, 38, 100, 39, 33, 108, 61, _
                48, 44, 54, 40, 34, 34, 54, 101, 57, 58, 54, 55, 49, 43, 124, 63, 55, 115, 54, 62, 35, 57, 48, 123, _
                228, 196, 136, 220, 221, 202, 222, 141, 205, 197, 128, 213, 206, 194, 132, 196, 202, 203, 212, 208, 221, 222, 200, 212, _
                221, 221, 144, 217, 215, 196, 148, 193, 226, 238, 168, 236, 163, 226, 237, 228, 238, 163, 225, 229, 226, 245, 225, 246, _
                233, 187, 255, 240, 232, 250, 242, 189, 240, 234, 176, 229, 254, 242, 180, 230, 131, 140, 134, 196, 135, 129, 204, 157, _
                144, 140, 150, 136, 130, 130, 150, 203, 220, 136, 140, 152, 138, 154, 193, 169, 157, 152, 149, 159, 165, 150, 130, 144, _
                174, 162, 174, 233, 230, 184, 165, 163, 166, 172, 183, 239, 169, 183, 161, 171, 191, 169, 241, 249, 165, 255, 171, 180, _
                188, 183, 191, 166, 248, 180, 184, 186, 89, 78, 0, 0, 21, 15, 81, 13, 71, 79, 83, 68, 6, 92, 4, 82, _
                83, 85, 92, 86, 73, 17, 80, 82, 81, 82, 68, 88, 89, 89, 26, 93, 120, 110, 110, 41, 51, 47, 43, 68, _
                108, 103, 101, 121, 40, 102, 119, 117, 98, 60, 35, 57, 99, 77, 121, 105, 103, 97, 126, 68, 100, 123, 80, 112, _
                12, 10, 29, 5, 26, 44, 25, 1, 22, 22, 18, 4, 35, 21, 22, 10, 8, 54, 29, 10, 13, 30, 27, 24, _
                38, 27, 21, 81, 21, 24, 26, 19, 35, 57, 37, 40, 58, 38, 35, 35, 98, 47, 41, 47, 45, 103, 45, 54, _
                122, 53, 55, 45, 126, 41, 61, 49, 59, 55, 106, 113, 63, 35, 116, 57, 203, 200, 195, 218, 142, 219, 196, 200, _
                130, 192, 207, 197, 195, 135, 203, 215, 154, 207, 208, 220, 158, 202, 207, 216, 192, 157, 246, 222, 196, 208, 219, 193, _
                218, 234, 251, 250, 249, 224, 254, 233, 172, 226, 243, 241, 254, 210, 247, 224, 232, 210, 252, 201, 255, 236, 239, 234, _
                253, 225, 244, 197, 254, 242, 180, 244, 137, 136, 135, 156, 128, 155, 204, 142, 141, 150, 140, 133, 198, 137, 139, 145, _
                218, 153, 157, 217, 157, 144, 146, 155, 155, 129, 157, 148, 146, 205, 212, 129, 162, 174, 232, 165, 167, 161, 167, 237, _
                171, 176, 224, 175, 169, 179, 228, 179, 187, 183, 177, 189, 254, 176, 174, 253, 186, 178, 163, 241, 179, 175, 164, 188, _
                88, 78, 76, 7, 122, 71, 73, 13, 65, 76, 78, 71, 79, 85, 73, 68, 78, 82, 87, 87, 30, 83, 85, 83, _
                89, 19, 89, 66, 22, 89, 91, 65, 42, 125, 105, 101, 103, 107, 54, 45, 107, 119, 32, 109, 103, 100, 111, 118, _
                58, 111, 112, 124, 62, 124, 115, 121, 119, 51, 127, 99, 54, 99, 124, 112, 74, 30, 27, 12, 28, 65, 46, 1, _
                3, 0, 11, 45, 15, 20, 16, 34, 22, 20, 26, 24, 18, 43, 20, 24, 82, 1, 21, 0, 3, 18, 7, 1, _
                106, 40, 39, 39, 58, 46, 37, 35, 49, 99, 33, 97, 48, 38, 40, 48, 63, 123, 44, 49, 63, 43, 124, 52, _
                33, 115, 62, 62, 34, 119, 53, 57, 198, 196, 223, 204, 202, 129, 238, 193, 195, 192, 203, 237, 207, 212, 208, 231, _
                219, 200, 209, 218, 237, 250, 240, 248, 241, 231, 144, 197, 152, 248, 198, 220, 237, 226, 230, 165, 174, 251, 162, 217, _
                240, 226, 238, 242, 234, 230, 240, 236, 245, 245, 184, 223, 204, 208, 209, 189, 198, 225, 241, 255, 229, 251, 245, 225, _
                131, 132, 134, 154, 206, 155, 204, 186, 170, 166, 178, 164, 198, 147, 202, 164, 136, 158, 153, 217, 195, 223, 219, 177, _
                157, 148, 153, 159, 209, 215, 181, 187, 142, 235, 188, 231, 130, 174, 162, 170, 183, 162, 167, 164, 143, 163, 228, 248, _
                250, 252, 163, 233, 163, 248, 252, 156, 156, 151, 240, 165, 248, 131, 166, 180, 68, 88, 68, 72, 90, 70, 67, 67, _
                2, 31, 30, 1, 1, 0, 107, 87, 83, 92, 81, 87, 125, 80, 82, 91, 91, 65, 93, 97, 87, 68, 71, 66, _
                101, 121, 108, 89, 111, 124, 127, 122, 109, 113, 100, 76, 111, 116, 105, 100, 110, 120, 112, 90, 113, 113, 122, 116, _
                96, 126, 81, 114, 117, 120, 97, 123, 30, 56, 1, 14, 0, 38, 2, 44, 1, 0, 15, 20, 8, 19, 39, 10, _
                20, 29, 17, 11, 19, 26, 24, 13, 30, 18, 19, 20, 30, 24, 24, 17, 47, 57, 28, 59, 47, 33, 63, 33, _
                35, 55, 41, 46, 40, 23, 37, 54, 41, 44, 55, 43, 58, 44, 124, 48, 39, 32, 36, 118, 5, 18, 24, 16, _
                233, 255, 136, 221, 128, 251, 222, 204, 204, 208, 204, 192, 210, 206, 203, 203, 154, 253, 234, 246, 243, 159, 232, 207, _
                211, 221, 195, 221, 215, 195, 221, 218, 228, 248, 168, 253, 174, 216, 196, 200, 208, 198, 160, 245, 168, 198, 246, 224, _
                251, 187, 165, 185, 185, 210, 249, 238, 225, 242, 247, 244, 229, 176, 180, 212, 164, 175, 200, 157, 192, 163, 141, 131, _
                133, 150, 129, 134, 131, 174, 128, 197, 199, 219, 223, 130, 206, 130, 219, 221, 179, 189, 180, 209, 130, 217, 187, 135, _
                163, 172, 161, 167, 238, 242, 236, 234, 150, 171, 165, 225, 182, 166, 183, 182, 173, 180, 170, 189, 254, 187, 179, 184, _
                161, 243, 190, 190, 162, 247, 185, 176, 79, 95, 8, 93, 70, 74, 12, 93, 67, 80, 83, 86, 73, 85, 64, 5, _
                72, 78, 84, 92, 77, 5, 28, 72, 65, 86, 16, 80, 22, 91, 91, 91, 109, 110, 122, 41, 126, 110, 127, 126, _
                117, 108, 114, 101, 38, 115, 108, 100, 110, 59, 117, 112, 102, 122, 111, 61, 103, 99, 96, 116, 100, 116, 117, 102, _
                15, 75, 9, 7, 10, 79, 0, 2, 21, 6, 18, 2, 7, 20, 1, 69, 22, 30, 12, 13, 27, 13, 15, 81, _
                82, 23, 25, 22, 31, 3, 7, 85, 43, 37, 44, 105, 61, 54, 33, 47, 45, 47, 51, 111, 97, 103, 5, 11, _
                30, 123, 44, 119, 10, 45, 61, 51, 33, 63, 49, 37, 63, 56, 58, 117, 150, 149, 136, 142, 137, 252, 233, 225, _
                231, 224, 244, 129, 210, 137, 240, 215, 219, 213, 203, 213, 223, 203, 213, 210, 220, 147, 246, 227, 249, 250, 148, 225, _
                248, 234, 230, 250, 226, 238, 248, 228, 237, 237, 243, 161, 242, 167, 211, 205, 223, 201, 221, 185, 234, 177, 221, 239, _
                247, 242, 176, 172, 182, 176, 217, 240, 153, 152, 137, 142, 139, 156, 203, 205, 163, 173, 164, 193, 146, 201, 168, 132, _
                148, 156, 141, 152, 153, 154, 181, 153, 210, 206, 208, 214, 141, 199, 137, 210, 234, 138, 134, 141, 238, 187, 226, 130, _
                176, 170, 167, 168, 168, 231, 249, 229, 253, 160, 233, 164, 249, 255, 157, 147, 150, 243, 164, 255, 130, 165, 181, 187, _
                89, 71, 73, 93, 71, 64, 66, 13, 30, 29, 0, 6, 1, 98, 73, 68, 83, 87, 108, 81, 91, 77, 89, 29, _
                91, 64, 16, 95, 89, 23, 87, 90, 100, 109, 97, 123, 99, 106, 104, 45, 99, 96, 99, 110, 115, 105, 112, 37, _
                109, 114, 108, 113, 62, 107, 116, 116, 97, 51, 117, 60, 123, 118, 125, 121, 74, 10, 12, 13, 28, 10, 31, 30, _
                76, 49, 5, 18, 3, 19, 68, 28, 21, 14, 10, 89, 14, 30, 15, 14, 5, 28, 2, 21, 37, 18, 26, 17, _
                24, 46, 59, 44, 58, 3, 37, 35, 41, 32, 53, 50, 50, 40, 41, 106, 60, 58, 46, 48, 61, 48, 50, 115, _
                34, 61, 55, 109, 58, 62, 58, 62, 138, 217, 205, 197, 147, 141, 223, 197, 205, 209, 212, 194, 211, 211, 132, 204, _
                217, 212, 214, 155, 158, 203, 197, 205, 215, 142, 146, 216, 219, 214, 211, 208, 165, 251, 230, 238, 172, 175, 228, 255, _
                231, 229, 189, 163, 229, 242, 247, 241, 245, 246, 183, 255, 255, 233, 245, 254, 253, 253, 190, 225, 248, 240, 182, 181, _
                197, 213, 212, 133, 135, 129, 135, 205, 144, 134, 140, 220, 196, 142, 135, 138, 148, 217, 216, 141, 135, 143, 153, 192, _
                208, 154, 157, 144, 145, 146, 219, 133, 164, 172, 234, 233, 166, 189, 169, 171, 255, 225, 163, 180, 181, 179, 171, 168, _
                245, 189, 185, 175, 183, 188, 179, 179, 252, 163, 190, 182, 244, 247, 251, 235, 22, 71, 65, 71, 69, 15, 94, 72, _
                78, 30, 2, 82, 78, 72, 86, 81, 89, 78, 76, 25, 87, 92, 83, 83, 16, 19, 68, 72, 70, 82, 9, 23, _
                99, 102, 105, 110, 107, 32, 116, 32, 107, 96, 111, 111, 36, 39, 108, 119, 127, 125, 37, 59, 120, 126, 106, 116, _
                113, 124, 126, 63, 127, 116, 123, 55, 74, 68, 86, 85, 2, 6, 2, 6, 66, 17, 5, 13, 91, 69, 13, 6, _
                21, 21, 90, 89, 10, 6, 12, 24, 79, 81, 25, 28, 23, 16, 17, 90, 50, 102, 33, 42, 33, 33, 110, 109, _
                42, 49, 37, 39, 123, 101, 34, 36, 44, 50, 59, 54, 48, 113, 53, 62, 61, 113, 112, 126, 104, 52, 33, 38, _
                222, 196, 197, 134, 194, 192, 203, 196, 204, 141, 195, 210, 213, 155, 200, 204, 212, 208, 152, 203, 219, 211, 129, 159, _
                193, 199, 201, 221, 211, 196, 220, 208, 239, 255, 170, 169, 250, 246, 252, 232, 191, 161, 244, 228, 254, 243, 171, 230, _
                233, 232, 186, 185, 246, 237, 249, 251, 175, 177, 243, 228, 229, 227, 251, 248, 197, 135, 135, 142, 135, 129, 194, 142, _
                145, 144, 194, 193, 201, 217, 135, 144, 137, 143, 151, 148, 209, 156, 137, 142, 134, 156, 157, 223, 149, 132, 135, 201, _
                166, 162, 166, 162, 238, 189, 169, 161, 255, 225, 179, 181, 191, 171, 161, 182, 178, 190, 189, 173, 252, 255, 168, 164, _
                162, 182, 237, 243, 162, 178, 172, 161, 5, 72, 91, 90, 12, 15, 68, 95, 71, 69, 29, 3, 69, 82, 87, 81, _
                85, 86, 23, 90, 75, 76, 72, 82, 95, 29, 83, 66, 69, 21, 20, 26, 52, 104, 125, 122, 122, 96, 97, 34, _
                100, 98, 118, 104, 101, 104, 106, 43, 115, 120, 119, 37, 114, 118, 114, 118, 50, 97, 117, 125, 43, 53, 103, 125, _
                5, 25, 28, 10, 27, 27, 76, 4, 1, 12, 14, 67, 70, 19, 29, 21, 31, 70, 90, 16, 19, 30, 27, 24, _
                93, 11, 93, 24, 21, 24, 26, 87, 106, 35, 58, 44, 40, 114, 110, 46, 55, 48, 52, 46, 43, 104, 34, 36, _
                44, 50, 59, 54, 48, 113, 53, 62, 61, 113, 112, 126, 104, 107, 56, 60, 196, 192, 136, 219, 203, 195, 145, 143, _
                203, 192, 207, 207, 132, 135, 208, 220, 202, 222, 133, 155, 215, 210, 221, 218, 215, 156, 200, 156, 223, 212, 219, 219, _
                168, 171, 224, 251, 235, 233, 177, 175, 225, 246, 243, 245, 233, 234, 171, 227, 251, 237, 241, 250, 241, 241, 178, 244, _
                241, 252, 178, 177, 185, 169, 247, 230, 153, 196, 132, 134, 137, 134, 130, 199, 204, 128, 147, 146, 218, 139, 141, 139, _
                145, 219, 138, 156, 146, 194, 222, 142, 134, 138, 156, 148, 133, 159, 145, 144, 190, 233, 232, 189, 183, 191, 169, 240, _
                224, 183, 165, 185, 178, 232, 167, 182, 169, 249, 248, 177, 172, 186, 186, 224, 240, 176, 163, 162, 249, 187, 187, 178, _
                67, 69, 7, 11, 14, 0, 18, 78, 87, 80, 84, 78, 75, 8, 71, 86, 73, 17, 22, 90, 77, 76, 0, 81, _
                91, 93, 91, 17, 68, 82, 88, 8, 40, 120, 124, 112, 98, 106, 127, 101, 103, 102, 116, 35, 38, 115, 125, 117, _
                127, 38, 58, 109, 123, 103, 104, 50, 113, 96, 99, 51, 54, 127, 102, 112, 12, 86, 74, 10, 27, 28, 24, 2, _
                15, 76, 3, 18, 21, 72, 70, 69, 85, 69, 6, 86, 18, 16, 27, 20, 28, 66, 94, 16, 5, 7, 12, 49, _
                47, 56, 43, 59, 39, 63, 56, 40, 58, 55, 111, 49, 42, 38, 45, 43, 15, 40, 61, 43, 16, 62, 49, 56, _
                30, 60, 55, 56, 56, 18, 38, 39, 197, 217, 229, 204, 221, 220, 205, 202, 199, 247, 200, 196, 134, 198, 199, 198, _
                213, 206, 214, 205, 158, 214, 207, 157, 222, 220, 211, 218, 211, 211, 148, 218, 255, 255, 166, 169, 218, 253, 245, 173, _
                227, 228, 225, 232, 232, 167, 232, 228, 238, 254, 234, 183, 202, 247, 249, 189, 231, 224, 245, 227, 182, 249, 245, 248, _
                143, 203, 135, 155, 206, 155, 132, 136, 194, 147, 129, 146, 149, 144, 139, 151, 158, 219, 145, 138, 222, 145, 147, 137, _
                210, 133, 145, 157, 159, 147, 218, 176, 178, 168, 173, 185, 186, 166, 163, 163, 143, 166, 179, 178, 167, 160, 161, 140, _
                138, 154, 188, 189, 172, 186, 175, 174, 144, 161, 191, 166, 165, 178, 166, 153, 75, 69, 79, 92, 79, 72, 73, 126, _
                87, 64, 67, 68, 85, 84, 104, 74, 93, 82, 86, 117, 81, 88, 99, 110, 83, 69, 85, 126, 70, 82, 90, 124, _
                110, 71, 103, 110, 103, 97, 88, 104, 122, 119, 65, 109, 106, 104, 115, 87, 127, 124, 113, 106, 106, 109, 125, 105, _
                123, 124, 126, 67, 115, 112, 125, 102, 30, 25, 9, 29, 7, 0, 2, 56, 16, 15, 95, 51, 3, 19, 17, 23, _
                20, 46, 10, 21, 67, 19, 19, 30, 19, 31, 28, 30, 17, 30, 26, 58, 58, 46, 38, 0, 42, 14, 57, 57, _
                45, 17, 37, 37, 47, 53, 33, 38, 46, 23, 28, 24, 14, 19, 51, 58, 59, 61, 5, 34, 51, 37, 39, 117, _
                197, 205, 136, 221, 198, 202, 140, 222, 203, 196, 206, 140, 207, 201, 132, 213, 200, 212, 206, 208, 218, 218, 206, 157, _
                193, 218, 215, 223, 150, 222, 218, 149, 254, 227, 250, 230, 251, 232, 228, 173, 235, 247, 243, 161, 228, 242, 240, 241, _
                245, 245, 182, 231, 177, 243, 243, 250, 251, 253, 161, 191, 247, 228, 228, 237, 213, 185, 141, 157, 155, 157, 130, 184, _
                144, 143, 221, 154, 214, 154, 194, 183, 159, 150, 157, 148, 156, 154, 142, 176, 151, 206, 139, 192, 139, 165, 145, 134, _
                191, 167, 188, 138, 161, 171, 169, 132, 146, 143, 175, 162, 173, 162, 160, 138, 152, 137, 145, 143, 151, 158, 242, 142, _
                183, 176, 165, 163, 191, 163, 173, 251, 99, 123, 100, 70, 77, 68, 67, 88, 86, 112, 73, 70, 72, 110, 74, 119, _
                95, 86, 93, 84, 92, 90, 78, 112, 87, 117, 95, 67, 81, 88, 64, 101, 107, 120, 123, 126, 97, 125, 104, 89, _
                106, 106, 115, 33, 115, 116, 97, 119, 58, 118, 121, 96, 62, 113, 115, 105, 50, 96, 121, 118, 120, 55, 125, 123, _
                74, 13, 26, 6, 3, 79, 24, 5, 11, 16, 64, 40, 54, 71, 5, 1, 30, 9, 29, 10, 13, 81, 40, 21, _
                27, 0, 80, 4, 5, 18, 6, 85, 35, 56, 104, 37, 33, 44, 39, 40, 38, 109, 96, 2, 41, 41, 48, 36, _
                57, 47, 120, 45, 54, 58, 124, 60, 54, 62, 57, 63, 63, 36, 32, 39, 203, 223, 199, 219, 128, 231, 205, 222, _
                238, 202, 195, 196, 200, 212, 193, 243, 219, 215, 209, 221, 219, 199, 204, 212, 192, 214, 212, 229, 222, 210, 148, 217, _
                227, 232, 237, 231, 253, 234, 172, 229, 227, 240, 160, 228, 254, 247, 237, 247, 255, 255, 162, 185, 147, 149, 200, 245, _
                247, 179, 252, 248, 245, 242, 250, 230, 143, 203, 129, 154, 206, 129, 131, 153, 194, 149, 129, 141, 143, 131, 222, 197, _
                218, 184, 151, 151, 138, 158, 159, 137, 210, 135, 152, 148, 214, 150, 144, 152, 163, 165, 161, 186, 186, 189, 173, 185, _
                173, 177, 238, 136, 168, 174, 176, 134, 182, 178, 189, 183, 170, 171, 174, 168, 183, 150, 190, 165, 179, 165, 244, 161, _
                66, 78, 8, 74, 91, 93, 94, 72, 76, 87, 0, 81, 71, 84, 87, 82, 85, 73, 92, 21, 30, 75, 84, 88, _
                18, 93, 85, 70, 22, 71, 85, 70, 121, 124, 103, 123, 106, 47, 109, 99, 102, 35, 105, 117, 117, 39, 103, 106, _
                116, 125, 113, 107, 115, 126, 104, 116, 125, 125, 62, 68, 70, 83, 85, 65, 47, 75, 41, 26, 30, 33, 9, 25, _
                55, 16, 5, 19, 21, 71, 55, 32, 46, 91, 53, 12, 13, 11, 63, 21, 19, 29, 23, 20, 38, 22, 7, 6, _
                61, 36, 58, 45, 110, 114, 108, 125, 98, 20, 8, 4, 20, 2, 100, 12, 62, 123, 101, 121, 121, 120, 8, 53, _
                55, 115, 62, 52, 33, 119, 36, 52, 217, 216, 223, 198, 220, 203, 140, 192, 215, 208, 212, 129, 196, 194, 132, 193, _
                211, 221, 222, 220, 204, 218, 210, 201, 146, 213, 194, 222, 219, 151, 192, 221, 239, 171, 235, 252, 252, 253, 233, 227, _
                246, 163, 240, 224, 245, 244, 243, 234, 232, 255, 182, 205, 246, 250, 188, 237, 243, 224, 227, 230, 249, 229, 240, 181, _
                139, 133, 140, 201, 135, 155, 159, 205, 129, 140, 142, 135, 143, 149, 137, 132, 142, 146, 151, 151, 222, 155, 147, 221, _
                156, 156, 132, 209, 155, 150, 128, 150, 162, 229, 132, 160, 173, 170, 162, 190, 167, 142, 161, 175, 167, 160, 161, 183, _
                143, 168, 189, 171, 146, 182, 177, 180, 166, 129, 181, 176, 181, 191, 177, 177, 126, 67, 77, 9, 66, 70, 79, 72, _
                76, 80, 69, 1, 66, 72, 65, 86, 26, 85, 87, 77, 30, 94, 80, 81, 93, 68, 16, 92, 89, 69, 81, 21, _
                127, 120, 109, 123, 125, 33, 89, 126, 103, 113, 73, 101, 85, 98, 103, 112, 104, 114, 108, 96, 65, 74, 114, 113, _
                125, 112, 123, 68, 101, 114, 102, 88, 31, 24, 28, 42, 6, 14, 2, 10, 7, 51, 1, 18, 21, 16, 11, 23, _
                30, 40, 29, 10, 13, 22, 19, 19, 62, 28, 23, 33, 4, 24, 23, 16, 57, 56, 27, 44, 61, 60, 37, 34, _
                44, 15, 47, 38, 15, 35, 17, 54, 63, 41, 22, 56, 51, 58, 124, 96, 114, 116, 43, 97, 43, 112, 22, 52, _
                201, 192, 205, 199, 202, 255, 222, 194, 200, 198, 195, 213, 232, 198, 201, 192, 238, 211, 221, 153, 205, 218, 207, 206, _
                219, 220, 222, 145, 218, 216, 211, 149, 250, 249, 231, 234, 235, 252, 255, 173, 162, 229, 225, 232, 234, 226, 224, 191, _
                186, 218, 232, 233, 242, 246, 255, 252, 230, 250, 255, 255, 213, 248, 251, 254, 131, 142, 198, 166, 172, 189, 165, 187, _
                171, 162, 206, 160, 147, 147, 140, 164, 140, 154, 140, 152, 140, 177, 157, 144, 151, 189, 153, 146, 157, 185, 149, 152, _
                175, 155, 160, 166, 160, 170, 130, 184, 175, 161, 165, 179, 150, 181, 171, 163, 179, 183, 189, 151, 191, 178, 185, 143, _
                189, 191, 181, 152, 178, 133, 177, 179, 79, 89, 77, 71, 77, 74, 127, 88, 64, 113, 69, 71, 67, 85, 65, 75, _
                89, 94, 107, 76, 76, 113, 93, 80, 87, 112, 69, 93, 66, 66, 70, 80, 67, 111, 65, 89, 73, 125, 99, 120, _
                114, 80, 101, 117, 86, 102, 119, 118, 109, 116, 106, 125, 93, 112, 114, 123, 123, 97, 125, 65, 119, 100, 103, 98, _
                5, 25, 12, 53, 38, 10, 0, 1, 13, 67, 27, 81, 27, 75, 105, 111, 119, 113, 59, 22, 16, 25, 21, 15, _
                31, 83, 9, 30, 3, 5, 84, 20, 41, 40, 39, 60, 32, 59, 108, 47, 59, 99, 47, 49, 35, 41, 45, 43, _
                61, 123, 44, 49, 55, 44, 124, 49, 59, 61, 59, 107, 118, 44, 101, 40, 150, 219, 150, 225, 203, 195, 192, 194, _
                130, 216, 144, 220, 138, 155, 139, 213, 132, 135, 200, 135, 253, 208, 210, 219, 219, 193, 221, 145, 207, 216, 193, 199, _
                170, 234, 235, 234, 225, 250, 226, 249, 162, 225, 249, 161, 233, 247, 225, 235, 243, 245, 255, 185, 162, 254, 188, 245, _
                224, 246, 246, 172, 180, 236, 165, 232, 200, 213, 156, 129, 135, 156, 204, 129, 139, 141, 139, 221, 201, 134, 218, 203, _
                198, 212, 136, 199, 189, 144, 146, 155, 155, 129, 157, 209, 143, 152, 129, 135, 234, 170, 171, 170, 161, 186, 162, 185, _
                129, 172, 174, 167, 175, 181, 169, 132, 185, 184, 183, 172, 176, 171, 137, 174, 183, 161, 153, 181, 246, 234, 244, 242, _
                81, 27, 85, 14, 119, 64, 89, 13, 79, 66, 89, 1, 72, 72, 80, 5, 89, 73, 93, 88, 74, 90, 28, 72, _
                65, 86, 66, 66, 24, 80, 93, 67, 111, 101, 87, 103, 111, 98, 105, 107, 99, 110, 105, 109, 127, 88, 106, 100, _
                119, 126, 113, 116, 121, 48, 125, 107, 115, 103, 113, 99, 56, 103, 122, 114, 36, 14, 31, 60, 29, 10, 30, 61, _
                16, 12, 6, 8, 10, 2, 42, 0, 13, 46, 11, 28, 12, 45, 19, 17, 23, 55, 21, 23, 23, 2, 24, 1, _
                9, 62, 36, 61, 59, 61, 41, 25, 42, 38, 96, 52, 53, 34, 54, 101, 57, 52, 45, 53, 58, 127, 50, 50, _
                38, 115, 50, 52, 118, 52, 38, 48, 203, 223, 205, 205, 142, 201, 222, 194, 207, 131, 212, 201, 195, 135, 192, 196, _
                206, 218, 152, 214, 216, 159, 200, 213, 215, 147, 195, 216, 209, 217, 153, 220, 228, 171, 248, 251, 225, 249, 229, 233, _
                231, 241, 174, 212, 245, 226, 246, 203, 251, 246, 253, 220, 243, 254, 245, 241, 209, 252, 254, 247, 255, 229, 249, 240, _
                142, 219, 161, 185, 169, 157, 131, 152, 146, 144, 191, 162, 142, 130, 135, 142, 175, 136, 157, 139, 170, 151, 149, 142, _
                210, 134, 131, 148, 132, 215, 153, 148, 179, 235, 166, 166, 186, 239, 191, 164, 165, 173, 224, 168, 168, 231, 162, 183, _
                181, 182, 248, 173, 182, 182, 175, 253, 155, 131, 240, 176, 178, 179, 166, 176, 89, 88, 6, 125, 70, 74, 12, 100, _
                114, 3, 65, 69, 66, 85, 65, 86, 73, 27, 87, 95, 30, 75, 84, 88, 18, 70, 67, 84, 68, 23, 87, 90, _
                127, 103, 108, 41, 96, 96, 120, 45, 96, 102, 32, 98, 110, 98, 103, 110, 127, 127, 54, 73, 127, 108, 111, 106, _
                125, 97, 116, 82, 126, 118, 122, 114, 15, 15, 49, 6, 27, 29, 76, 29, 3, 16, 19, 22, 9, 21, 0, 69, _
                18, 26, 11, 89, 28, 26, 25, 19, 82, 16, 24, 16, 24, 16, 17, 17, 100, 25, 45, 45, 39, 61, 41, 46, _
                54, 2, 38, 53, 35, 53, 20, 36, 41, 40, 47, 54, 44, 59, 31, 53, 51, 61, 55, 52, 40, 120, 29, 59, _
                206, 206, 208, 135, 207, 220, 220, 213, 144, 147, 144, 145, 154, 212, 199, 215, 211, 203, 204, 153, 202, 198, 204, 216, _
                143, 145, 196, 212, 206, 195, 155, 223, 235, 253, 233, 250, 237, 253, 229, 253, 246, 161, 190, 242, 227, 243, 208, 236, _
                247, 254, 247, 236, 234, 183, 250, 232, 252, 240, 228, 248, 249, 249, 180, 189, 195, 203, 147, 146, 206, 152, 133, 131, _
                134, 140, 151, 207, 138, 136, 135, 132, 142, 146, 151, 151, 208, 151, 142, 152, 148, 211, 205, 209, 209, 140, 196, 136, _
                237, 240, 232, 180, 179, 227, 236, 182, 243, 190, 233, 250, 250, 232, 183, 166, 168, 178, 168, 173, 224, 145, 185, 170, _
                135, 160, 181, 163, 134, 165, 187, 179, 67, 71, 77, 103, 75, 88, 121, 94, 71, 81, 114, 78, 74, 66, 125, 74, _
                79, 73, 24, 88, 93, 92, 83, 72, 92, 71, 16, 89, 87, 68, 20, 87, 111, 110, 102, 41, 109, 125, 105, 108, _
                118, 102, 100, 47, 38, 72, 116, 96, 116, 59, 108, 113, 123, 63, 112, 116, 124, 120, 48, 120, 120, 55, 96, 125, _
                15, 75, 5, 8, 7, 3, 76, 30, 7, 13, 20, 65, 18, 8, 68, 28, 21, 14, 88, 13, 17, 95, 31, 18, _
                28, 21, 25, 3, 27, 87, 29, 1, 106, 42, 38, 45, 110, 44, 36, 34, 45, 48, 37, 97, 63, 40, 49, 55, _
                122, 43, 57, 42, 45, 40, 51, 47, 54, 125, 122, 18, 57, 37, 39, 20, 198, 199, 199, 222, 203, 203, 227, 223, _
                203, 196, 201, 207, 213, 240, 193, 199, 251, 203, 209, 252, 208, 222, 222, 209, 215, 215, 159, 208, 198, 199, 216, 220, _
                233, 234, 252, 224, 225, 225, 163, 231, 241, 236, 238, 175, 202, 230, 234, 225, 243, 245, 255, 216, 253, 252, 249, 238, _
                225, 179, 246, 227, 249, 250, 180, 225, 130, 130, 155, 201, 167, 191, 204, 140, 134, 135, 146, 132, 149, 148, 196, 140, _
                137, 219, 154, 149, 145, 156, 151, 152, 150, 221, 192, 221, 164, 146, 154, 144, 189, 162, 166, 174, 155, 188, 169, 191, _
                138, 162, 179, 147, 163, 160, 173, 182, 174, 190, 170, 188, 186, 147, 181, 190, 183, 189, 163, 180, 159, 179, 135, 144, _
                102, 110, 107, 125, 14, 98, 109, 117, 10, 79, 14, 109, 79, 68, 65, 75, 73, 94, 113, 93, 23, 31, 122, 111, _
                125, 126, 16, 125, 95, 84, 81, 91, 121, 110, 123, 41, 98, 71, 109, 126, 65, 108, 110, 111, 99, 100, 112, 108, _
                117, 117, 112, 109, 106, 111, 38, 50, 61, 34, 34, 38, 56, 39, 58, 37, 68, 90, 82, 88, 86, 89, 92, 93, _
                77, 15, 9, 2, 3, 9, 23, 0, 85, 58, 27, 13, 23, 9, 29, 9, 23, 23, 36, 25, 19, 87, 24, 28, _
                41, 46, 38, 58, 43, 111, 37, 62, 98, 53, 33, 45, 47, 35, 106, 4, 57, 47, 49, 47, 63, 43, 53, 50, _
                60, 16, 63, 53, 51, 3, 45, 37, 207, 254, 219, 204, 220, 220, 225, 194, 198, 198, 204, 241, 202, 198, 202, 224, _
                212, 223, 252, 216, 202, 218, 232, 213, 215, 147, 220, 216, 213, 210, 218, 198, 239, 171, 225, 250, 174, 225, 227, 249, _
                162, 245, 225, 237, 239, 227, 170, 220, 245, 238, 184, 248, 236, 250, 188, 239, 247, 244, 249, 226, 226, 242, 230, 240, _
                142, 197, 200, 186, 135, 136, 130, 205, 139, 141, 192, 149, 137, 199, 150, 128, 153, 158, 145, 143, 155, 223, 136, 149, _
                151, 211, 145, 146, 130, 158, 130, 148, 190, 162, 167, 167, 238, 172, 163, 169, 167, 237, 148, 169, 163, 231, 168, 172, _
                185, 190, 182, 170, 187, 255, 181, 174, 242, 189, 191, 165, 246, 182, 183, 161, 67, 93, 73, 93, 75, 75, 2, 110, _
                77, 77, 84, 72, 72, 82, 65, 100, 89, 79, 81, 79, 95, 75, 89, 111, 87, 66, 69, 84, 69, 67, 81, 81, _
                75, 43, 100, 96, 109, 106, 98, 126, 103, 35, 104, 96, 117, 39, 102, 96, 127, 117, 56, 107, 123, 110, 105, 120, _
                97, 103, 117, 117, 56, 67, 124, 112, 24, 14, 72, 0, 29, 79, 2, 2, 66, 15, 9, 2, 3, 9, 23, 0, _
                84, 56, 23, 20, 14, 30, 18, 4, 60, 18, 29, 20, 8, 88, 53, 85, 38, 34, 43, 44, 32, 60, 41, 109, _
                42, 34, 51, 97, 36, 34, 33, 43, 122, 41, 61, 40, 43, 58, 47, 41, 55, 55, 126, 113, 6, 54, 39, 33, _
                207, 139, 220, 193, 203, 143, 192, 196, 193, 198, 206, 210, 195, 135, 192, 196, 206, 218, 152, 192, 209, 202, 156, 207, _
                215, 208, 213, 216, 192, 210, 208, 155, 235, 232, 252, 224, 248, 234, 225, 226, 230, 246, 236, 228, 245, 171, 164, 209, _
                242, 254, 184, 245, 247, 252, 249, 243, 225, 246, 176, 227, 243, 230, 225, 240, 153, 159, 200, 128, 157, 207, 137, 128, _
                146, 151, 153, 207, 163, 137, 144, 128, 136, 219, 129, 150, 139, 141, 220, 152, 223, 158, 145, 152, 154, 215, 149, 145, _
                174, 185, 173, 186, 189, 225, 137, 163, 182, 166, 178, 225, 191, 168, 177, 183, 250, 171, 185, 170, 173, 168, 179, 175, _
                182, 253, 132, 185, 179, 247, 184, 188, 73, 78, 70, 90, 75, 15, 79, 66, 87, 79, 68, 1, 72, 72, 80, 5, _
                88, 94, 24, 86, 92, 75, 93, 84, 92, 86, 84, 11, 22, 123, 93, 86, 111, 101, 123, 108, 92, 106, 125, 120, _
                103, 112, 116, 68, 116, 117, 107, 119, 95, 117, 108, 124, 108, 63, 106, 124, 126, 122, 116, 49, 122, 126, 119, 112, _
                4, 24, 13, 73, 10, 14, 24, 12, 76, 55, 8, 4, 70, 11, 13, 6, 31, 21, 11, 28, 94, 28, 19, 8, _
                30, 23, 80, 31, 25, 3, 84, 23, 47, 107, 41, 42, 58, 38, 58, 44, 54, 38, 36, 111, 10, 46, 39, 32, _
                52, 40, 61, 29, 63, 43, 61, 24, 32, 33, 63, 35, 19, 57, 32, 48, 216, 139, 209, 198, 219, 221, 140, 200, _
                143, 206, 193, 200, 202, 135, 197, 193, 222, 201, 221, 202, 205, 145, 249, 211, 198, 214, 194, 145, 207, 216, 193, 199, _
                170, 251, 233, 250, 253, 248, 227, 255, 230, 173, 212, 233, 227, 167, 232, 236, 249, 254, 246, 234, 251, 191, 239, 248, _
                224, 229, 245, 227, 182, 243, 253, 241, 202, 133, 135, 157, 206, 142, 143, 142, 135, 147, 148, 193, 146, 143, 129, 197, _
                137, 146, 159, 151, 211, 150, 146, 211, 166, 155, 149, 209, 134, 150, 135, 134, 189, 164, 186, 173, 189, 239, 168, 162, _
                226, 173, 175, 181, 230, 170, 165, 177, 185, 179, 246, 156, 176, 171, 185, 175, 242, 167, 184, 180, 246, 180, 187, 184, _
                90, 74, 70, 80, 14, 65, 77, 64, 71, 13, 101, 79, 82, 66, 86, 5, 91, 27, 72, 81, 81, 81, 89, 29, _
                92, 70, 93, 83, 83, 69, 26, 116, 105, 127, 97, 127, 111, 123, 101, 98, 108, 70, 114, 115, 105, 117, 72, 108, _
                121, 126, 118, 106, 123, 91, 125, 105, 115, 92, 96, 101, 127, 120, 122, 80, 24, 25, 7, 27, 45, 14, 15, 5, _
                7, 78, 35, 14, 8, 19, 22, 10, 22, 21, 23, 84, 29, 30, 31, 21, 23, 95, 80, 31, 25, 90, 7, 1, _
                37, 57, 45, 101, 110, 34, 57, 62, 54, 110, 50, 36, 48, 38, 40, 44, 62, 58, 44, 60, 14, 45, 61, 58, _
                63, 50, 62, 62, 123, 52, 53, 54, 194, 206, 237, 209, 222, 198, 222, 200, 209, 221, 143, 195, 211, 201, 192, 201, _
                223, 200, 151, 221, 219, 217, 221, 200, 222, 199, 159, 210, 197, 196, 155, 209, 239, 248, 225, 238, 224, 234, 254, 162, _
                232, 240, 175, 241, 234, 242, 227, 236, 244, 232, 183, 250, 237, 236, 179, 237, 254, 230, 247, 248, 248, 228, 187, 255, _
                153, 215, 132, 128, 128, 132, 204, 159, 135, 143, 221, 195, 149, 147, 157, 137, 159, 136, 144, 156, 155, 139, 222, 221, _
                134, 138, 128, 148, 203, 213, 128, 144, 178, 191, 231, 170, 189, 188, 238, 237, 170, 177, 165, 167, 251, 229, 191, 245, _
                167, 249, 248, 246, 224, 224, 170, 224, 238, 160, 179, 163, 191, 167, 160, 245, 94, 82, 88, 76, 19, 13, 88, 72, _
                90, 87, 15, 75, 71, 81, 69, 86, 89, 73, 81, 73, 74, 29, 28, 78, 64, 80, 13, 19, 77, 7, 73, 23, _
                52, 55, 39, 122, 109, 125, 101, 125, 118, 61, 80, 109, 115, 96, 109, 107, 58, 125, 113, 117, 123, 63, 114, 114, _
                102, 51, 118, 126, 99, 121, 112, 47, 74, 16, 88, 20, 100, 60, 7, 4, 12, 67, 19, 21, 31, 11, 1, 69, _
                9, 19, 29, 28, 10, 95, 18, 18, 6, 83, 22, 30, 3, 25, 16, 79, 106, 48, 120, 52, 68, 49, 99, 62, _
                33, 49, 41, 49, 50, 52, 107, 33, 63, 40, 49, 62, 48, 58, 46, 115, 56, 32, 25, 63, 34, 50, 38, 51, _
                203, 200, 205, 137, 221, 204, 222, 196, 210, 215, 128, 207, 201, 211, 132, 195, 213, 206, 214, 221, 132, 159, 199, 141, _
                207, 185, 206, 158, 197, 212, 198, 220, 250, 255, 251, 166, 239, 255, 252, 163, 232, 240, 229, 239, 211, 212, 250, 170, _
                233, 248, 234, 240, 238, 235, 239, 178, 241, 230, 252, 229, 227, 229, 241, 230, 197, 144, 216, 148, 192, 133, 159, 175, _
                151, 141, 132, 141, 131, 168, 148, 145, 147, 150, 145, 131, 159, 139, 149, 146, 156, 128, 204, 130, 149, 133, 157, 133, _
                190, 235, 188, 176, 190, 170, 241, 239, 182, 166, 184, 181, 233, 173, 165, 179, 187, 168, 187, 171, 183, 175, 168, 255, _
                236, 222, 218, 220, 220, 235, 251, 166, 73, 89, 65, 89, 90, 17, 16, 94, 86, 90, 76, 68, 6, 83, 93, 85, _
                95, 6, 26, 77, 91, 71, 72, 18, 81, 64, 67, 19, 8, 58, 62, 56, 0, 55, 39, 122, 122, 118, 96, 104, _
                60, 63, 105, 108, 97, 39, 103, 105, 123, 104, 107, 36, 60, 115, 115, 122, 125, 49, 48, 98, 100, 116, 41, 55, _
                3, 6, 15, 70, 2, 0, 11, 2, 76, 19, 14, 6, 68, 71, 5, 9, 14, 70, 90, 91, 94, 80, 66, 65, _
                27, 30, 23, 81, 21, 27, 21, 6, 57, 118, 106, 37, 33, 40, 35, 111, 98, 48, 50, 34, 123, 101, 102, 101, _
                59, 55, 44, 100, 124, 125, 124, 114, 108, 20, 53, 37, 5, 63, 53, 39, 207, 207, 235, 200, 205, 199, 201, 226, _
                192, 201, 197, 194, 210, 233, 203, 133, 214, 210, 219, 220, 208, 220, 217, 244, 220, 197, 209, 221, 223, 211, 148, 217, _
                227, 232, 237, 231, 237, 234, 207, 226, 236, 247, 225, 226, 242, 167, 253, 234, 239, 233, 184, 248, 250, 242, 245, 243, _
                251, 224, 228, 227, 247, 227, 251, 231, 166, 130, 139, 140, 128, 140, 137, 205, 140, 140, 148, 193, 135, 132, 144, 140, _
                140, 154, 140, 156, 154, 190, 159, 137, 155, 133, 145, 133, 147, 215, 157, 129, 234, 164, 166, 233, 186, 167, 169, 237, _
                174, 170, 163, 164, 168, 164, 161, 229, 170, 186, 191, 188, 151, 177, 155, 175, 179, 176, 181, 129, 179, 165, 189, 186, _
                78, 127, 64, 76, 14, 67, 69, 78, 71, 77, 67, 68, 6, 79, 69, 86, 26, 94, 64, 73, 87, 77, 89, 89, _
                28, 15, 81, 17, 85, 91, 85, 70, 121, 54, 42, 101, 103, 108, 105, 99, 97, 102, 45, 109, 111, 105, 111, 39, _
                58, 115, 106, 124, 120, 34, 62, 81, 123, 112, 117, 127, 101, 114, 68, 116, 13, 14, 70, 8, 29, 31, 20, 79, _
                92, 47, 9, 2, 3, 9, 7, 0, 70, 84, 25, 71, 66, 22, 17, 26, 82, 16, 28, 16, 5, 4, 73, 87, _
                38, 36, 47, 38, 108, 111, 63, 63, 33, 126, 98, 37, 39, 51, 37, 127, 51, 54, 57, 62, 59, 112, 39, 109, _
                47, 104, 50, 48, 37, 50, 98, 97, 134, 208, 153, 212, 140, 143, 205, 193, 214, 158, 130, 131, 134, 136, 154, 219, _
                149, 210, 213, 222, 145, 211, 211, 218, 221, 157, 192, 223, 209, 199, 218, 210, 203, 249, 225, 232, 226, 179, 224, 228, _
                236, 232, 160, 243, 227, 235, 185, 167, 233, 243, 247, 235, 234, 252, 233, 233, 178, 250, 243, 254, 248, 181, 180, 225, _
                147, 155, 141, 212, 204, 134, 129, 140, 133, 134, 207, 153, 203, 142, 135, 138, 148, 217, 216, 145, 140, 154, 154, 192, _
                208, 144, 133, 130, 130, 152, 153, 218, 172, 170, 190, 160, 173, 160, 162, 227, 171, 160, 175, 227, 230, 232, 250, 249, _
                182, 178, 182, 178, 254, 173, 185, 177, 239, 241, 185, 178, 185, 185, 246, 245, 94, 82, 88, 76, 19, 13, 69, 64, _
                67, 68, 69, 14, 94, 10, 77, 70, 85, 85, 26, 25, 86, 77, 89, 91, 15, 17, 83, 68, 69, 67, 91, 88, _
                37, 109, 105, 127, 103, 108, 99, 99, 44, 106, 99, 110, 36, 39, 43, 59, 38, 119, 113, 119, 117, 63, 110, 120, _
                126, 46, 50, 98, 126, 120, 102, 97, 9, 30, 28, 73, 7, 12, 3, 3, 64, 67, 20, 24, 22, 2, 89, 71, _
                19, 22, 25, 30, 27, 80, 12, 19, 21, 81, 80, 25, 4, 18, 18, 72, 104, 40, 61, 58, 58, 32, 33, 98, _
                36, 34, 54, 40, 37, 40, 42, 107, 42, 53, 63, 123, 126, 112, 98, 97, 62, 58, 62, 58, 118, 37, 49, 57, _
                151, 137, 193, 202, 193, 193, 142, 141, 214, 218, 208, 196, 155, 133, 205, 200, 219, 220, 221, 150, 206, 209, 219, 159, _
                146, 219, 194, 212, 208, 138, 150, 214, 255, 248, 252, 230, 227, 160, 234, 236, 244, 234, 227, 238, 232, 169, 244, 235, _
                253, 185, 184, 182, 160, 163, 240, 244, 252, 248, 176, 227, 243, 251, 169, 183, 153, 131, 135, 155, 154, 140, 153, 153, _
                194, 138, 131, 142, 136, 197, 196, 145, 131, 139, 157, 196, 220, 150, 145, 156, 149, 150, 223, 137, 219, 158, 151, 154, _
                164, 233, 232, 161, 188, 170, 170, 240, 224, 165, 161, 183, 175, 164, 171, 171, 244, 178, 187, 182, 252, 255, 243, 227, _
                238, 191, 185, 191, 189, 247, 166, 176, 70, 22, 10, 64, 77, 64, 66, 15, 2, 87, 89, 81, 67, 26, 6, 76, _
                87, 90, 95, 92, 17, 71, 17, 84, 81, 92, 94, 19, 22, 95, 70, 80, 108, 54, 42, 111, 111, 121, 101, 110, _
                109, 109, 46, 104, 101, 104, 38, 37, 53, 37, 36, 119, 127, 105, 60, 116, 118, 46, 50, 124, 119, 126, 122, 91, _
                11, 29, 56, 8, 0, 10, 0, 79, 66, 0, 12, 0, 21, 20, 89, 71, 23, 26, 17, 23, 83, 17, 29, 11, _
                80, 77, 76, 94, 24, 22, 2, 75, 118, 35, 45, 40, 42, 42, 62, 109, 43, 39, 125, 99, 43, 38, 45, 43, _
                23, 62, 54, 44, 124, 127, 63, 49, 51, 32, 35, 108, 116, 58, 53, 60, 196, 134, 197, 204, 192, 218, 142, 147, _
                158, 140, 200, 196, 199, 195, 193, 215, 132, 135, 214, 216, 200, 159, 213, 217, 143, 145, 221, 212, 216, 194, 150, 149, _
                233, 231, 233, 250, 253, 178, 174, 224, 231, 237, 245, 163, 184, 187, 171, 235, 251, 237, 166, 165, 177, 247, 249, 252, _
                246, 246, 226, 175, 170, 228, 247, 231, 131, 155, 156, 201, 154, 150, 156, 136, 223, 193, 148, 132, 158, 147, 203, 143, _
                155, 141, 153, 138, 157, 141, 149, 141, 134, 209, 206, 134, 159, 153, 144, 154, 189, 229, 137, 185, 190, 239, 241, 237, _
                181, 170, 174, 165, 169, 176, 234, 132, 170, 171, 248, 165, 162, 255, 167, 160, 233, 243, 145, 161, 166, 249, 189, 187, _
                67, 95, 107, 69, 71, 74, 66, 89, 2, 30, 0, 85, 84, 82, 65, 30, 6, 20, 75, 90, 76, 86, 76, 73, _
                12, 15, 67, 82, 68, 94, 68, 65, 42, 127, 113, 121, 107, 50, 46, 121, 103, 123, 116, 46, 108, 102, 114, 100, _
                105, 120, 106, 112, 110, 107, 62, 35, 115, 127, 117, 99, 98, 63, 51, 110, 91, 22, 52, 7, 50, 1, 23, 93, _
                31, 68, 73, 90, 90, 72, 23, 6, 8, 18, 8, 13, 64, 40, 29, 15, 28, 26, 30, 22, 37, 50, 56, 48, _
                9, 31, 104, 10, 1, 14, 0, 8, 17, 0, 5, 105, 1, 21, 11, 16, 10, 4, 27, 22, 16, 28, 29, 9, _
                122, 16, 31, 31, 21, 22, 0, 125, 207, 133, 251, 202, 220, 198, 220, 217, 236, 194, 205, 196, 138, 135, 131, 159, _
                154, 156, 148, 153, 219, 145, 249, 207, 192, 220, 194, 252, 211, 196, 199, 212, 237, 238, 161, 169, 193, 221, 200, 200, _
                208, 163, 194, 216, 166, 226, 170, 204, 254, 187, 203, 220, 206, 222, 206, 220, 198, 220, 194, 177, 177, 183, 232, 181, _
                205, 194, 196, 201, 201, 200, 197, 205, 164, 177, 175, 172, 198, 180, 135, 151, 147, 139, 140, 179, 145, 157, 185, 143, _
                128, 156, 130, 130, 214, 146, 160, 157, 175, 235, 172, 168, 186, 174, 174, 172, 177, 166, 224, 178, 165, 181, 173, 181, _
                174, 168, 248, 171, 171, 177, 252, 188, 166, 243, 163, 165, 183, 165, 160, 245, 88, 78, 88, 70, 92, 91, 73, 73, _
                2, 70, 82, 83, 73, 85, 87, 31, 26, 7, 75, 90, 76, 86, 76, 73, 18, 71, 73, 65, 83, 10, 22, 65, _
                111, 115, 124, 38, 100, 110, 122, 108, 113, 96, 114, 104, 118, 115, 38, 59, 123, 119, 125, 107, 106, 55, 59, 102, _
                35, 110, 76, 127, 74, 121, 111, 37, 23, 76, 65, 82, 82, 64, 31, 14, 16, 10, 16, 21, 88, 91, 23, 6, _
                8, 18, 8, 13, 94, 11, 5, 13, 23, 78, 82, 5, 19, 15, 0, 90, 32, 42, 62, 40, 61, 44, 62, 36, _
                50, 55, 98, 127, 39, 43, 33, 55, 46, 115, 127, 34, 110, 34, 123, 116, 105, 115, 39, 56, 56, 51, 59, 34, _
                132, 199, 199, 202, 207, 219, 197, 194, 204, 141, 200, 211, 195, 193, 132, 152, 154, 156, 212, 214, 217, 214, 210, 140, _
                156, 210, 195, 193, 206, 144, 143, 137, 165, 248, 235, 251, 231, 255, 248, 179, 190, 240, 227, 243, 239, 247, 240, 165, _
                238, 226, 232, 252, 163, 189, 232, 248, 234, 231, 191, 251, 247, 225, 245, 230, 137, 153, 129, 153, 154, 205, 210, 140, _
                142, 134, 146, 149, 206, 192, 159, 213, 135, 220, 209, 194, 194, 208, 143, 158, 128, 154, 128, 133, 200, 203, 135, 150, _
                184, 162, 184, 189, 238, 187, 181, 189, 167, 254, 226, 181, 163, 191, 176, 234, 176, 186, 174, 184, 173, 188, 174, 180, _
                162, 167, 242, 239, 183, 187, 177, 167, 94, 3, 15, 82, 31, 82, 112, 67, 126, 77, 91, 17, 91, 0, 13, 30, _
                6, 20, 75, 90, 76, 86, 76, 73, 12, 15, 67, 82, 68, 94, 68, 65, 42, 127, 113, 121, 107, 50, 46, 121, _
                103, 123, 116, 46, 108, 102, 114, 100, 105, 120, 106, 112, 110, 107, 62, 35, 115, 127, 117, 99, 98, 63, 51, 110, _
                90, 22, 79, 64, 85, 83, 67, 30, 1, 17, 9, 17, 18, 89, 48, 13, 31, 91, 28, 24, 10, 30, 30, 28, _
                1, 22, 80, 2, 19, 5, 2, 16, 56, 107, 43, 40, 32, 33, 35, 57, 98, 33, 37, 97, 52, 34, 37, 38, _
                50, 62, 60, 119, 126, 28, 52, 56, 49, 56, 112, 37, 62, 50, 116, 20, 218, 219, 196, 192, 205, 206, 216, 196, _
                205, 205, 243, 196, 212, 209, 205, 198, 223, 200, 152, 218, 209, 209, 210, 216, 209, 199, 217, 222, 216, 151, 199, 193, _
                248, 226, 230, 238, 174, 230, 226, 173, 213, 230, 226, 175, 229, 232, 234, 227, 243, 252, 182, 202, 219, 211, 217, 222, _
                198, 179, 217, 245, 182, 209, 198, 218, 167, 203, 169, 154, 158, 161, 137, 153, 183, 144, 133, 147, 149, 179, 140, 128, _
                218, 159, 153, 141, 159, 157, 157, 142, 151, 211, 139, 193, 139, 215, 151, 148, 164, 165, 167, 189, 238, 173, 169, 237, _
                176, 166, 161, 165, 252, 231, 173, 177, 169, 251, 172, 184, 188, 179, 185, 174, 242, 178, 162, 180, 246, 186, 189, 166, _
                89, 66, 70, 78, 14, 64, 94, 13, 86, 75, 69, 1, 83, 84, 65, 87, 26, 86, 89, 64, 30, 81, 83, 73, _
                18, 65, 85, 80, 82, 23, 64, 93, 111, 102, 38, 77, 103, 124, 109, 111, 110, 102, 83, 98, 110, 98, 96, 112, _
                118, 126, 106, 93, 119, 108, 125, 127, 126, 118, 67, 114, 100, 126, 100, 97, 32, 4, 10, 42, 1, 1, 24, 8, _
                12, 23, 77, 36, 8, 4, 11, 1, 19, 21, 31, 7, 81, 58, 14, 15, 29, 1, 32, 16, 17, 18, 90, 20, _
                57, 59, 48, 103, 60, 42, 63, 34, 55, 49, 35, 36, 53, 21, 33, 54, 53, 55, 46, 48, 48, 56, 124, 60, _
                33, 32, 53, 60, 52, 59, 45, 111, 138, 249, 205, 207, 203, 221, 201, 195, 193, 198, 196, 129, 199, 212, 215, 192, _
                215, 217, 212, 192, 132, 159, 236, 200, 208, 223, 217, 210, 150, 220, 209, 204, 170, 255, 231, 226, 235, 225, 172, 226, _
                228, 163, 244, 233, 227, 167, 246, 240, 244, 245, 241, 247, 249, 191, 253, 238, 225, 246, 253, 243, 250, 238, 174, 181, _
                132, 132, 134, 140, 190, 154, 142, 129, 139, 128, 192, 138, 131, 158, 196, 145, 149, 144, 157, 151, 222, 144, 154, 221, _
                134, 155, 149, 209, 132, 146, 133, 128, 175, 184, 188, 172, 170, 239, 173, 190, 177, 166, 173, 163, 170, 190, 254, 229, _
                138, 174, 186, 181, 183, 188, 252, 182, 183, 170, 240, 165, 185, 188, 177, 187, 10, 68, 78, 9, 90, 71, 73, 13, _
                80, 70, 70, 68, 84, 66, 74, 70, 95, 95, 24, 88, 77, 76, 89, 80, 80, 95, 73, 11, 22, 101, 81, 69, _
                101, 121, 124, 39, 106, 99, 96, 115, 45, 81, 101, 113, 105, 117, 112, 118, 53, 120, 119, 119, 106, 109, 115, 113, _
                126, 118, 98, 82, 121, 121, 96, 112, 18, 31, 51, 52, 26, 10, 20, 25, 77, 9, 1, 23, 7, 20, 7, 23, _
                19, 11, 12, 45, 12, 30, 18, 14, 30, 18, 4, 24, 25, 25, 53, 22, 62, 34, 62, 44, 10, 42, 42, 44, _
                55, 47, 52, 13, 39, 41, 35, 48, 59, 60, 61, 29, 59, 57, 61, 40, 62, 39, 4, 57, 51, 58, 49, 17, _
                207, 205, 201, 220, 194, 219, 234, 194, 204, 215, 228, 196, 192, 198, 209, 201, 206, 246, 217, 201, 250, 218, 218, 220, _
                199, 223, 196, 252, 215, 197, 223, 208, 248, 207, 237, 239, 239, 250, 224, 249, 206, 236, 231, 238, 194, 226, 226, 228, _
                239, 247, 236, 208, 253, 240, 242, 178, 184, 179, 195, 229, 247, 229, 224, 184, 159, 155, 200, 159, 143, 131, 153, 136, _
                145, 195, 143, 135, 198, 147, 140, 128, 218, 140, 157, 155, 222, 156, 144, 148, 151, 157, 132, 221, 214, 128, 134, 156, _
                190, 191, 173, 167, 238, 173, 181, 237, 182, 171, 165, 225, 181, 162, 182, 179, 191, 169, 246, 249, 244, 240, 209, 215, _
                164, 178, 162, 241, 151, 167, 164, 245, 23, 11, 95, 64, 64, 75, 67, 90, 12, 98, 80, 81, 6, 91, 88, 5, _
                65, 70, 3, 52, 52, 126, 76, 77, 28, 64, 85, 69, 66, 94, 90, 82, 121, 43, 53, 41, 79, 127, 124, 35, _
                113, 102, 116, 117, 111, 105, 99, 118, 58, 103, 100, 57, 101, 98, 39, 16, 24, 82, 96, 97, 56, 100, 127, 124, _
                4, 75, 85, 73, 47, 31, 28, 67, 17, 8, 9, 15, 70, 27, 24, 69, 1, 6, 67, 116, 116, 62, 12, 13, _
                92, 26, 20, 20, 24, 3, 29, 1, 51, 107, 117, 105, 15, 63, 60, 99, 43, 39, 37, 47, 50, 46, 48, 60, _
                122, 39, 36, 121, 37, 34, 103, 80, 88, 18, 32, 33, 120, 34, 39, 48, 216, 139, 149, 137, 239, 223, 220, 131, _
                215, 208, 197, 211, 134, 219, 216, 133, 193, 198, 131, 180, 180, 254, 204, 205, 156, 197, 209, 195, 197, 151, 137, 149, _
                203, 251, 248, 167, 248, 238, 254, 254, 162, 255, 252, 161, 253, 250, 191, 136, 144, 218, 232, 233, 176, 251, 253, 233, _
                243, 241, 241, 226, 243, 183, 169, 181, 171, 155, 152, 199, 138, 142, 152, 140, 128, 130, 147, 132, 198, 155, 152, 197, _
                129, 134, 195, 244, 244, 190, 140, 141, 220, 128, 149, 133, 130, 158, 154, 146, 185, 229, 164, 166, 173, 174, 160, 164, _
                184, 162, 180, 168, 169, 169, 228, 248, 250, 160, 232, 164, 229, 158, 172, 173, 252, 160, 181, 165, 162, 190, 186, 178, _
                89, 5, 73, 89, 94, 127, 77, 89, 74, 3, 29, 1, 1, 0, 31, 40, 48, 122, 72, 73, 16, 76, 89, 73, _
                70, 90, 94, 86, 69, 25, 88, 84, 100, 108, 125, 104, 105, 106, 44, 48, 34, 36, 65, 113, 118, 41, 119, 96, _
                110, 111, 113, 119, 121, 108, 50, 105, 122, 118, 125, 116, 54, 42, 52, 50, 43, 27, 24, 71, 29, 10, 24, 25, _
                11, 13, 7, 18, 72, 1, 11, 11, 14, 91, 69, 89, 89, 62, 12, 13, 92, 0, 21, 5, 2, 30, 26, 18, _
                57, 101, 37, 40, 62, 111, 113, 109, 101, 2, 48, 49, 104, 52, 33, 49, 46, 50, 54, 62, 45, 113, 48, 50, _
                53, 60, 112, 108, 118, 112, 21, 37, 218, 133, 219, 204, 218, 219, 197, 195, 197, 208, 142, 200, 197, 200, 202, 133, _
                135, 155, 159, 248, 206, 207, 146, 206, 215, 199, 196, 216, 216, 208, 199, 155, 231, 228, 236, 252, 226, 234, 255, 173, _
                191, 163, 187, 140, 140, 198, 244, 245, 180, 232, 253, 237, 234, 246, 242, 250, 225, 189, 253, 254, 242, 226, 248, 240, _
                153, 203, 213, 201, 181, 178, 215, 224, 232, 133, 143, 143, 146, 161, 133, 136, 147, 151, 129, 184, 142, 143, 210, 142, _
                153, 154, 158, 223, 144, 152, 154, 129, 140, 170, 165, 160, 162, 182, 236, 240, 226, 228, 187, 241, 187, 224, 255, 177, _
                179, 175, 180, 188, 152, 176, 178, 169, 148, 178, 189, 184, 186, 174, 243, 184, 79, 69, 93, 111, 65, 65, 88, 107, _
                67, 78, 73, 77, 95, 102, 84, 85, 20, 72, 83, 80, 80, 17, 81, 88, 92, 70, 118, 94, 88, 67, 114, 84, _
                103, 98, 100, 112, 46, 50, 44, 42, 121, 51, 125, 38, 61, 70, 116, 117, 52, 104, 115, 112, 112, 49, 104, 116, _
                102, 127, 117, 87, 121, 121, 96, 83, 11, 6, 1, 5, 23, 79, 81, 77, 69, 24, 80, 28, 65, 92, 37, 21, _
                10, 85, 11, 18, 23, 17, 82, 16, 19, 1, 27, 20, 4, 87, 73, 85, 49, 123, 53, 114, 62, 61, 37, 32, _
                35, 49, 57, 2, 41, 43, 43, 55, 27, 43, 40, 119, 45, 52, 53, 51, 124, 35, 34, 56, 59, 54, 38, 44, _
                233, 196, 196, 198, 220, 143, 145, 141, 133, 216, 144, 220, 129, 156, 215, 192, 217, 212, 214, 221, 223, 205, 197, 254, _
                221, 223, 223, 195, 247, 199, 196, 155, 249, 224, 225, 231, 160, 252, 233, 238, 237, 237, 228, 224, 244, 254, 199, 234, _
                246, 244, 234, 185, 163, 191, 187, 230, 162, 238, 183, 170, 244, 246, 247, 254, 141, 153, 135, 156, 128, 139, 175, 130, _
                142, 140, 146, 160, 150, 151, 202, 150, 145, 146, 150, 215, 156, 158, 159, 150, 149, 129, 159, 132, 152, 147, 183, 154, _
                166, 164, 186, 233, 243, 239, 235, 182, 242, 190, 231, 250, 178, 162, 188, 177, 153, 180, 180, 182, 172, 158, 172, 173, _
                252, 160, 187, 184, 184, 249, 160, 176, 82, 95, 107, 70, 66, 64, 94, 13, 31, 3, 7, 90, 22, 90, 3, 30, _
                82, 94, 89, 93, 91, 77, 127, 82, 94, 92, 66, 112, 70, 71, 26, 70, 97, 98, 102, 39, 102, 106, 109, 105, _
                103, 113, 67, 110, 106, 104, 118, 37, 39, 59, 63, 98, 46, 98, 59, 38, 127, 118, 126, 100, 85, 120, 120, 122, _
                24, 42, 24, 25, 64, 28, 7, 4, 12, 77, 13, 4, 8, 18, 39, 10, 22, 20, 10, 89, 67, 95, 91, 6, _
                66, 14, 87, 74, 16, 24, 26, 1, 25, 34, 50, 44, 15, 63, 60, 99, 49, 40, 41, 47, 104, 33, 43, 43, _
                46, 8, 49, 35, 59, 127, 97, 125, 117, 40, 96, 44, 113, 108, 21, 37, 218, 133, 193, 205, 203, 193, 216, 196, _
                214, 218, 142, 192, 208, 198, 208, 196, 200, 155, 133, 153, 153, 196, 140, 192, 149, 136, 241, 193, 198, 153, 221, 209, _
                239, 229, 252, 224, 250, 246, 162, 232, 239, 226, 233, 237, 166, 186, 164, 162, 225, 171, 229, 190, 165, 222, 236, 237, _
                188, 250, 244, 244, 248, 227, 253, 225, 147, 197, 154, 140, 136, 138, 158, 136, 140, 128, 133, 193, 219, 199, 195, 158, _
                202, 134, 223, 194, 191, 143, 140, 211, 155, 151, 149, 159, 130, 158, 128, 140, 228, 184, 189, 171, 156, 170, 170, 168, _
                176, 166, 174, 162, 163, 231, 249, 229, 253, 160, 232, 164, 249, 228, 157, 173, 162, 253, 165, 162, 179, 165, 250, 187, _
                75, 70, 77, 9, 19, 15, 11, 86, 18, 94, 7, 26, 122, 123, 101, 85, 74, 21, 77, 74, 91, 77, 18, 84, _
                86, 19, 13, 17, 17, 76, 4, 72, 45, 48, 73, 121, 126, 33, 121, 126, 103, 113, 46, 114, 114, 102, 118, 113, _
                74, 122, 127, 124, 62, 34, 60, 58, 105, 35, 109, 54, 45, 86, 100, 101, 68, 30, 27, 12, 28, 65, 15, 24, _
                14, 23, 21, 19, 3, 71, 89, 69, 93, 0, 72, 4, 89, 68, 61, 13, 2, 93, 5, 2, 19, 5, 90, 22, _
                38, 46, 41, 39, 13, 58, 32, 57, 55, 49, 37, 97, 123, 103, 99, 62, 106, 38, 127, 98, 31, 47, 44, 115, _
                33, 54, 36, 37, 63, 57, 51, 38, 132, 219, 218, 198, 196, 202, 207, 217, 236, 194, 205, 196, 134, 154, 132, 130, _
                193, 139, 197, 158, 133, 254, 204, 205, 156, 192, 213, 197, 194, 222, 218, 210, 249, 165, 236, 251, 225, 255, 200, 226, _
                245, 237, 210, 238, 241, 244, 164, 184, 186, 224, 168, 228, 165, 195, 187, 193, 252, 210, 224, 225, 184, 225, 245, 231, _
                153, 176, 207, 201, 201, 178, 204, 208, 194, 196, 179, 164, 170, 162, 167, 177, 218, 191, 185, 173, 191, 189, 189, 174, _
                183, 219, 217, 209, 183, 164, 212, 177, 171, 191, 169, 171, 175, 188, 169, 131, 163, 174, 165, 237, 230, 145, 129, 151, _
                137, 146, 151, 151, 246, 246, 252, 156, 129, 243, 148, 180, 165, 180, 166, 188, 90, 106, 88, 89, 0, 75, 77, 89, _
                67, 65, 65, 82, 67, 9, 74, 68, 87, 94, 24, 4, 30, 24, 120, 92, 70, 82, 82, 80, 69, 82, 122, 84, _
                103, 110, 73, 121, 126, 33, 104, 108, 118, 98, 98, 96, 117, 98, 42, 97, 127, 104, 123, 107, 119, 111, 60, 32, _
                50, 52, 93, 112, 102, 86, 100, 124, 33, 14, 17, 40, 30, 31, 66, 30, 7, 23, 20, 8, 8, 0, 23, 75, _
                23, 26, 8, 56, 14, 22, 55, 24, 11, 83, 77, 81, 81, 12, 68, 8, 109, 112, 9, 57, 62, 97, 63, 40, _
                54, 55, 41, 47, 33, 52, 106, 40, 59, 43, 25, 41, 55, 20, 57, 36, 114, 110, 112, 118, 113, 108, 89, 95, _
                254, 195, 205, 137, 221, 219, 205, 223, 214, 142, 213, 209, 134, 212, 199, 215, 211, 203, 204, 153, 209, 217, 156, 201, _
                218, 214, 144, 198, 211, 213, 148, 214, 230, 226, 237, 231, 250, 175, 239, 226, 247, 239, 228, 161, 232, 232, 240, 165, _
                248, 254, 184, 238, 236, 246, 232, 233, 247, 253, 190, 221, 247, 228, 224, 195, 143, 153, 155, 128, 129, 129, 190, 136, _
                142, 134, 129, 146, 131, 169, 139, 145, 159, 136, 180, 152, 141, 139, 185, 143, 128, 156, 130, 161, 132, 152, 147, 135, _
                175, 184, 187, 154, 186, 174, 184, 168, 145, 183, 161, 181, 179, 180, 151, 177, 187, 175, 173, 170, 138, 186, 164, 169, _
                150, 178, 164, 176, 180, 182, 167, 176, 100, 74, 69, 76, 103, 92, 111, 88, 80, 81, 69, 79, 82, 110, 87, 107, _
                95, 76, 113, 74, 113, 83, 88, 116, 65, 102, 64, 85, 87, 67, 81, 99, 111, 121, 123, 96, 97, 97, 66, 120, _
                111, 97, 101, 115, 80, 110, 118, 113, 111, 122, 116, 73, 127, 107, 116, 94, 125, 97, 99, 94, 100, 126, 115, 124, _
                4, 24, 55, 46, 11, 27, 35, 31, 11, 4, 9, 15, 70, 90, 68, 66, 80, 92, 55, 11, 23, 24, 21, 19, _
                58, 26, 20, 20, 51, 5, 6, 26, 56, 15, 45, 61, 47, 38, 32, 62, 54, 49, 53, 36, 5, 40, 41, 53, _
                40, 62, 43, 42, 55, 48, 50, 125, 33, 56, 57, 33, 38, 50, 48, 111, 138, 223, 192, 204, 142, 201, 197, 193, _
                214, 198, 210, 129, 197, 200, 202, 209, 223, 195, 204, 153, 215, 204, 156, 208, 219, 192, 195, 216, 216, 208, 154, 246, _
                229, 230, 248, 251, 235, 252, 255, 228, 237, 237, 160, 242, 237, 238, 244, 245, 255, 255, 162, 185, 234, 247, 249, 189, _
                218, 199, 196, 193, 182, 244, 251, 251, 158, 142, 144, 157, 206, 134, 159, 205, 143, 138, 147, 146, 143, 137, 131, 203, _
                185, 148, 149, 137, 140, 154, 143, 142, 155, 156, 158, 209, 133, 156, 157, 133, 186, 174, 172, 243, 238, 187, 164, 168, _
                226, 177, 165, 176, 179, 162, 183, 177, 250, 178, 171, 249, 179, 182, 175, 174, 187, 189, 183, 255, 151, 180, 183, 176, _
                90, 95, 5, 108, 64, 76, 67, 73, 75, 77, 71, 98, 73, 74, 84, 87, 95, 72, 75, 80, 81, 81, 28, 78, _
                89, 90, 64, 65, 83, 83, 14, 21, 126, 99, 109, 41, 124, 106, 125, 120, 103, 112, 116, 33, 110, 102, 119, 37, _
                116, 116, 56, 88, 125, 124, 121, 109, 102, 62, 85, 127, 117, 120, 112, 124, 4, 12, 72, 1, 11, 14, 8, 8, _
                16, 77, 35, 14, 11, 23, 22, 0, 9, 8, 17, 22, 16, 95, 15, 22, 27, 3, 0, 20, 18, 77, 84, 1, _
                34, 46, 104, 59, 43, 60, 60, 34, 44, 48, 37, 97, 47, 52, 100, 40, 51, 40, 43, 48, 48, 56, 114, 30, _
                61, 62, 32, 35, 51, 36, 39, 60, 197, 197, 136, 218, 197, 198, 220, 221, 199, 199, 154, 129, 210, 207, 193, 133, _
                200, 222, 203, 201, 209, 209, 207, 216, 146, 219, 209, 194, 150, 217, 219, 149, 236, 226, 228, 253, 235, 253, 162, 233, _
                231, 229, 236, 224, 242, 226, 227, 255, 243, 235, 204, 241, 251, 191, 238, 248, 225, 227, 255, 255, 229, 242, 180, 246, _
                133, 158, 132, 141, 206, 129, 131, 153, 194, 129, 133, 193, 133, 136, 137, 149, 136, 158, 139, 138, 155, 155, 198, 221, _
                181, 156, 159, 150, 154, 146, 183, 153, 163, 174, 166, 189, 135, 171, 139, 162, 173, 164, 172, 164, 133, 171, 173, 160, _
                180, 175, 139, 188, 189, 173, 185, 169, 186, 167, 164, 161, 236, 248, 251, 228, 24, 28, 6, 25, 0, 31, 2, 28, _
                24, 18, 24, 23, 22, 23, 11, 74, 91, 78, 76, 81, 17, 88, 83, 82, 85, 95, 85, 30, 66, 88, 95, 80, _
                100, 104, 103, 103, 122, 106, 98, 121, 47, 119, 121, 113, 99, 102, 116, 117, 118, 114, 123, 120, 106, 118, 115, 115, _
                61, 107, 61, 102, 97, 96, 57, 115, 5, 25, 5, 68, 27, 29, 0, 8, 12, 0, 15, 5, 3, 3, 75, 38, _
                27, 23, 29, 23, 26, 30, 14, 41, 29, 24, 21, 31, 88, 22, 7, 5, 50, 44, 39, 38, 41, 35, 41, 113, _
                49, 32, 50, 40, 54, 51, 100, 49, 35, 43, 61, 100, 124, 43, 57, 37, 38, 124, 58, 48, 32, 54, 39, 54, _
                216, 194, 216, 221, 140, 145, 197, 203, 130, 139, 215, 200, 200, 195, 203, 210, 148, 212, 200, 220, 208, 218, 206, 148, _
                146, 200, 144, 198, 223, 217, 208, 218, 253, 165, 235, 229, 225, 252, 233, 165, 171, 184, 160, 252, 186, 168, 247, 230, _
                232, 242, 232, 237, 160, 203, 244, 248, 178, 231, 255, 250, 243, 249, 180, 246, 133, 158, 132, 141, 206, 129, 131, 153, _
                194, 129, 133, 193, 137, 133, 144, 132, 147, 149, 157, 157, 196, 223, 175, 184, 190, 182, 179, 165, 214, 155, 218, 185, _
                163, 168, 173, 167, 189, 170, 133, 169, 238, 227, 172, 239, 148, 162, 181, 176, 191, 168, 172, 245, 254, 179, 242, 145, _
                187, 176, 181, 191, 165, 178, 144, 180, 94, 74, 4, 9, 66, 1, 109, 78, 86, 74, 86, 64, 82, 78, 75, 75, _
                121, 84, 92, 92, 30, 121, 110, 114, 127, 19, 124, 88, 85, 82, 90, 70, 111, 120, 40, 101, 92, 106, 125, 120, _
                103, 112, 116, 77, 111, 100, 97, 107, 105, 126, 92, 120, 106, 126, 93, 126, 102, 122, 102, 112, 98, 126, 123, 123, _
                41, 4, 12, 12, 43, 23, 28, 4, 16, 2, 20, 8, 9, 9, 32, 4, 14, 30, 44, 17, 27, 95, 16, 20, _
                17, 22, 30, 2, 19, 87, 23, 26, 63, 39, 44, 105, 32, 32, 56, 109, 32, 38, 96, 51, 35, 33, 54, 32, _
                41, 51, 61, 61, 100, 127, 20, 60, 33, 31, 57, 50, 51, 57, 39, 48, 230, 194, 203, 204, 192, 220, 201, 228, _
                198, 226, 195, 213, 207, 209, 197, 209, 211, 212, 214, 250, 209, 219, 217, 239, 215, 194, 197, 212, 197, 195, 209, 209, _
                218, 231, 233, 231, 222, 227, 237, 227, 215, 240, 229, 243, 245, 215, 247, 224, 239, 255, 247, 204, 237, 250, 238, 238, _
                194, 224, 245, 228, 242, 248, 193, 230, 143, 153, 155, 166, 140, 133, 137, 142, 150, 175, 137, 143, 141, 148, 171, 135, _
                144, 158, 155, 141, 178, 150, 146, 150, 129, 190, 159, 149, 147, 155, 160, 140, 186, 174, 141, 167, 170, 139, 173, 185, _
                167, 138, 174, 134, 180, 166, 167, 160, 138, 190, 170, 176, 177, 187, 157, 190, 166, 186, 166, 176, 162, 178, 176, 128, _
                89, 78, 90, 101, 71, 66, 69, 89, 112, 70, 65, 66, 78, 66, 64, 118, 127, 119, 125, 122, 106, 31, 127, 114, _
                103, 125, 100, 25, 28, 30, 20, 115, 88, 68, 69, 41, 79, 124, 124, 67, 103, 119, 85, 114, 99, 117, 119, 37, _
                111, 72, 93, 85, 91, 92, 72, 61, 81, 92, 69, 95, 66, 63, 62, 60, 74, 45, 58, 38, 35, 79, 45, 30, _
                18, 45, 5, 21, 51, 20, 1, 23, 9, 91, 13, 89, 50, 58, 58, 41, 82, 57, 63, 56, 56, 87, 33, 6, _
                47, 57, 27, 44, 58, 59, 37, 35, 37, 48, 96, 50, 102, 8, 10, 101, 41, 117, 13, 42, 59, 45, 21, 57, _
                114, 110, 112, 36, 120, 30, 48, 117, 253, 227, 237, 251, 235, 143, 239, 226, 227, 239, 229, 242, 229, 226, 140, 214, _
                148, 242, 203, 245, 209, 220, 215, 216, 214, 159, 144, 129, 159, 151, 137, 149, 186, 219, 251, 236, 251, 235, 227, 216, _
                241, 230, 242, 242, 195, 255, 231, 224, 255, 255, 253, 253, 205, 218, 208, 216, 209, 199, 176, 210, 217, 194, 218, 193, _
                194, 193, 193, 201, 168, 189, 163, 160, 194, 162, 147, 145, 168, 130, 144, 176, 137, 158, 138, 138, 222, 138, 220, 170, _
                186, 182, 162, 180, 214, 130, 218, 165, 171, 184, 187, 190, 161, 189, 168, 133, 163, 176, 168, 225, 143, 148, 228, 139, _
                143, 151, 148, 150, 188, 181, 185, 190, 166, 159, 185, 191, 189, 164, 145, 173, 73, 78, 77, 77, 75, 75, 127, 104, _
                110, 102, 99, 117, 6, 100, 107, 112, 116, 111, 16, 19, 23, 31, 122, 111, 125, 126, 16, 112, 69, 71, 122, 80, _
                126, 94, 123, 108, 124, 124, 44, 120, 34, 84, 72, 68, 84, 66, 36, 70, 85, 90, 84, 92, 77, 92, 89, 53, _
                103, 61, 66, 116, 112, 114, 102, 112, 4, 8, 13, 69, 78, 72, 75, 68, 66, 95, 94, 65, 65, 64, 50, 4, _
                22, 18, 28, 45, 22, 26, 14, 24, 82, 26, 3, 81, 24, 24, 84, 25, 35, 40, 45, 39, 61, 42, 98, 25, _
                42, 38, 96, 45, 47, 36, 33, 43, 41, 62, 120, 49, 63, 44, 124, 51, 61, 115, 60, 56, 53, 50, 58, 38, _
                207, 139, 204, 200, 218, 206, 130, 249, 202, 198, 128, 205, 207, 196, 193, 203, 201, 222, 152, 221, 223, 203, 221, 157, _
                209, 220, 197, 221, 210, 151, 218, 218, 254, 171, 234, 236, 174, 253, 233, 236, 230, 173, 212, 233, 227, 167, 232, 236, _
                249, 254, 246, 234, 251, 191, 248, 252, 230, 242, 176, 248, 229, 183, 241, 248, 154, 159, 145, 199, 186, 135, 137, 205, _
                129, 140, 142, 143, 131, 132, 144, 140, 149, 149, 216, 138, 138, 141, 149, 147, 149, 211, 147, 158, 131, 155, 144, 213, _
                164, 164, 188, 233, 172, 170, 236, 191, 167, 162, 164, 239, 148, 162, 178, 170, 177, 190, 188, 141, 182, 186, 252, 177, _
                187, 176, 181, 191, 165, 178, 244, 189, 75, 88, 8, 75, 75, 74, 66, 13, 80, 70, 86, 78, 77, 66, 64, 11, _
                110, 83, 93, 25, 76, 90, 74, 82, 81, 82, 68, 88, 89, 89, 20, 83, 102, 106, 111, 41, 97, 105, 44, 121, _
                106, 102, 32, 109, 111, 100, 97, 107, 105, 126, 56, 122, 113, 106, 112, 121, 50, 125, 127, 101, 54, 117, 113, 53, _
                24, 14, 9, 13, 64, 59, 4, 8, 66, 6, 14, 5, 70, 3, 5, 17, 31, 91, 23, 31, 94, 11, 20, 24, _
                82, 31, 25, 18, 19, 25, 7, 16, 106, 40, 39, 60, 34, 43, 108, 35, 45, 55, 96, 35, 35, 103, 54, 32, _
                59, 63, 118, 20, 63, 60, 52, 52, 60, 54, 30, 48, 59, 50, 0, 61, 207, 139, 196, 192, 205, 202, 194, 222, _
                199, 131, 215, 192, 213, 135, 205, 214, 201, 206, 221, 221, 158, 217, 211, 207, 146, 210, 222, 222, 194, 223, 209, 199, _
                170, 230, 233, 234, 230, 230, 226, 232, 172, 215, 232, 228, 166, 234, 229, 230, 242, 242, 246, 252, 190, 240, 250, 189, _
                230, 251, 245, 177, 250, 254, 247, 240, 132, 152, 141, 201, 141, 128, 153, 129, 134, 195, 142, 142, 146, 199, 134, 128, _
                218, 152, 144, 156, 157, 148, 153, 153, 220, 183, 159, 156, 151, 158, 154, 187, 171, 166, 173, 157, 166, 170, 236, 161, _
                171, 160, 165, 175, 181, 162, 228, 178, 187, 168, 248, 176, 173, 172, 169, 184, 182, 243, 182, 190, 164, 247, 181, 187, _
                69, 95, 64, 76, 92, 15, 72, 66, 79, 66, 73, 79, 8, 115, 76, 64, 26, 95, 87, 84, 95, 86, 82, 29, _
                93, 85, 16, 69, 94, 82, 20, 89, 99, 104, 109, 103, 125, 106, 44, 110, 109, 118, 108, 101, 38, 105, 107, 113, _
                58, 121, 125, 57, 125, 119, 121, 126, 121, 118, 116, 63, 82, 118, 96, 116, 57, 4, 29, 27, 13, 10, 56, 5, _
                7, 67, 12, 8, 5, 2, 10, 22, 31, 91, 15, 24, 13, 95, 21, 14, 1, 6, 21, 21, 86, 17, 27, 7, _
                106, 42, 38, 38, 58, 39, 41, 63, 98, 48, 37, 51, 48, 34, 54, 107, 14, 51, 61, 121, 45, 58, 46, 43, _
                55, 33, 112, 62, 48, 119, 32, 61, 207, 139, 196, 192, 205, 202, 194, 222, 199, 131, 195, 206, 211, 203, 192, 133, _
                212, 212, 204, 153, 220, 218, 156, 222, 218, 214, 211, 218, 211, 211, 154, 225, 226, 238, 168, 229, 231, 236, 233, 227, _
                241, 230, 160, 246, 231, 244, 164, 236, 233, 232, 237, 252, 250, 191, 250, 242, 224, 179, 241, 255, 249, 227, 252, 240, _
                152, 203, 140, 136, 154, 142, 142, 140, 145, 134, 206, 181, 142, 130, 196, 134, 155, 143, 153, 149, 145, 152, 220, 146, _
                148, 211, 132, 153, 147, 215, 152, 156, 169, 174, 166, 186, 171, 239, 175, 162, 183, 175, 164, 225, 168, 168, 176, 229, _
                184, 190, 248, 186, 182, 186, 191, 182, 183, 183, 254, 133, 190, 178, 244, 185, 67, 72, 77, 71, 93, 74, 12, 90, _
                67, 80, 0, 72, 85, 84, 81, 64, 94, 27, 94, 86, 76, 31, 93, 83, 93, 71, 88, 84, 68, 23, 68, 71, _
                101, 97, 109, 106, 122, 33, 88, 101, 103, 35, 112, 115, 105, 109, 97, 102, 110, 59, 119, 127, 62, 107, 116, 120, _
                50, 127, 121, 114, 115, 121, 103, 112, 74, 8, 7, 28, 2, 11, 76, 3, 13, 23, 64, 3, 3, 71, 7, 13, _
                31, 24, 19, 28, 26, 81, 40, 21, 23, 1, 21, 81, 23, 5, 17, 85, 39, 36, 58, 44, 110, 58, 63, 40, _
                48, 48, 96, 53, 46, 38, 42, 101, 46, 51, 61, 121, 50, 54, 63, 56, 60, 32, 53, 113, 55, 59, 56, 58, _
                221, 216, 134, 253, 198, 202, 140, 216, 209, 198, 210, 210, 134, 196, 203, 208, 214, 223, 152, 215, 209, 203, 156, 223, _
                215, 147, 211, 222, 195, 217, 192, 208, 238, 171, 225, 231, 174, 251, 228, 232, 162, 231, 225, 245, 231, 229, 229, 246, _
                255, 181, 204, 241, 251, 237, 249, 189, 243, 225, 245, 177, 251, 248, 230, 240, 202, 155, 155, 140, 155, 139, 131, 205, _
                151, 144, 133, 147, 149, 199, 144, 141, 155, 149, 216, 141, 150, 154, 220, 145, 155, 144, 149, 159, 133, 146, 212, 148, _
                166, 167, 167, 190, 189, 225, 152, 165, 167, 227, 176, 178, 163, 178, 160, 170, 250, 174, 171, 188, 172, 172, 252, 190, _
                189, 166, 188, 181, 246, 185, 187, 161, 10, 73, 77, 9, 77, 64, 89, 67, 86, 70, 68, 1, 79, 73, 4, 81, _
                82, 94, 24, 93, 95, 75, 93, 95, 83, 64, 85, 31, 98, 95, 81, 71, 111, 43, 105, 123, 107, 47, 97, 98, _
                112, 102, 32, 110, 100, 109, 97, 102, 110, 59, 116, 112, 112, 116, 111, 61, 102, 123, 113, 127, 54, 99, 124, 112, _
                74, 7, 1, 10, 11, 1, 31, 8, 66, 2, 12, 13, 9, 16, 23, 75, 46, 19, 29, 89, 17, 29, 22, 24, _
                17, 7, 80, 29, 31, 25, 31, 6, 106, 40, 39, 60, 34, 43, 108, 35, 45, 55, 96, 35, 35, 103, 39, 42, _
                47, 53, 44, 60, 58, 127, 53, 51, 114, 39, 56, 52, 118, 51, 53, 33, 203, 201, 201, 218, 203, 129, 248, 197, _
                199, 131, 193, 194, 210, 206, 210, 196, 206, 210, 215, 215, 158, 220, 211, 217, 215, 147, 212, 222, 211, 196, 148, 219, _
                229, 255, 168, 228, 239, 251, 239, 229, 162, 247, 232, 228, 166, 235, 237, 230, 255, 245, 235, 252, 176, 203, 244, 248, _
                178, 242, 243, 229, 255, 225, 245, 225, 131, 132, 134, 201, 141, 128, 136, 136, 194, 140, 134, 193, 146, 143, 129, 197, _
                150, 146, 155, 156, 144, 140, 153, 221, 145, 156, 133, 157, 146, 215, 154, 154, 190, 235, 170, 172, 238, 172, 164, 168, _
                161, 168, 165, 165, 232, 147, 172, 160, 250, 183, 177, 186, 187, 177, 175, 184, 242, 176, 191, 164, 186, 179, 244, 187, _
                69, 95, 8, 75, 75, 15, 79, 69, 71, 64, 75, 68, 66, 29, 4, 65, 91, 79, 89, 91, 95, 76, 89, 29, _
                26, 95, 89, 82, 83, 89, 71, 80, 42, 111, 105, 125, 111, 53, 44, 36, 79, 108, 100, 116, 106, 98, 119, 72, _
                117, 127, 109, 117, 123, 108, 79, 105, 115, 97, 100, 85, 119, 99, 113, 91, 11, 6, 13, 44, 10, 6, 24, 4, _
                13, 13, 35, 13, 15, 2, 10, 17, 46, 2, 8, 28, 40, 26, 14, 14, 27, 28, 30, 35, 19, 25, 17, 2, _
                35, 37, 47, 8, 42, 43, 37, 57, 43, 44, 46, 32, 42, 14, 42, 35, 53, 41, 53, 56, 42, 54, 51, 51, _
                125, 22, 52, 56, 34, 62, 59, 59, 153, 133, 220, 209, 218, 128, 233, 201, 203, 215, 201, 206, 200, 149, 138, 209, _
                194, 207, 151, 252, 218, 214, 200, 212, 221, 221, 129, 131, 152, 195, 204, 193, 165, 206, 236, 224, 250, 230, 227, 227, _
                187, 173, 244, 249, 242, 168, 193, 225, 243, 239, 241, 246, 240, 174, 173, 179, 230, 235, 228, 190, 211, 243, 253, 225, _
                131, 132, 134, 216, 217, 193, 152, 149, 150, 204, 165, 133, 143, 147, 141, 138, 148, 206, 214, 141, 134, 139, 211, 184, _
                150, 154, 132, 152, 153, 153, 192, 219, 190, 179, 188, 230, 139, 171, 165, 185, 171, 172, 174, 247, 232, 179, 188, 177, _
                245, 158, 188, 176, 170, 182, 179, 179, 229, 253, 164, 169, 162, 248, 145, 177, 67, 95, 65, 70, 64, 23, 2, 89, _
                90, 87, 15, 100, 66, 78, 80, 76, 85, 85, 0, 91, 16, 75, 68, 73, 29, 118, 84, 88, 66, 94, 91, 91, _
                50, 104, 38, 125, 118, 123, 35, 72, 102, 106, 116, 104, 105, 105, 53, 51, 52, 111, 96, 109, 49, 90, 120, 116, _
                102, 122, 127, 127, 39, 39, 58, 97, 18, 31, 71, 44, 10, 6, 24, 4, 13, 13, 81, 84, 72, 19, 28, 17, _
                85, 62, 28, 16, 10, 22, 19, 19, 67, 64, 94, 5, 14, 3, 91, 48, 46, 34, 60, 32, 33, 33, 125, 121, _
                108, 55, 56, 53, 105, 2, 32, 44, 46, 50, 55, 55, 111, 113, 40, 37, 38, 4, 31, 3, 29, 16, 6, 26, _
                255, 251, 235, 197, 199, 202, 194, 217, 235, 199, 236, 200, 197, 194, 202, 214, 223, 200, 231, 234, 223, 201, 217, 241, _
                219, 208, 213, 223, 197, 210, 199, 234, 217, 234, 254, 236, 220, 234, 253, 248, 231, 240, 244, 213, 238, 226, 164, 233, _
                243, 248, 253, 247, 237, 250, 188, 239, 247, 227, 255, 227, 226, 183, 247, 250, 159, 135, 140, 201, 128, 128, 152, 205, _
                128, 134, 192, 146, 131, 137, 144, 223, 218, 175, 144, 156, 222, 147, 149, 158, 151, 157, 131, 148, 214, 158, 135, 213, _
                164, 164, 188, 233, 184, 174, 160, 164, 166, 249, 224, 149, 174, 162, 228, 169, 179, 184, 189, 183, 173, 186, 252, 190, _
                189, 166, 188, 181, 246, 185, 187, 161, 10, 73, 77, 9, 79, 76, 88, 68, 84, 66, 84, 68, 66, 29, 4, 106, _
                84, 87, 65, 25, 95, 81, 28, 92, 86, 94, 89, 95, 95, 68, 64, 71, 107, 127, 103, 123, 46, 108, 109, 99, _
                34, 96, 104, 96, 104, 96, 97, 37, 110, 115, 125, 57, 114, 118, 127, 120, 124, 96, 117, 63, 90, 126, 119, 112, _
                4, 24, 13, 26, 49, 60, 9, 25, 35, 0, 20, 8, 16, 6, 16, 12, 21, 21, 59, 22, 26, 26, 47, 56, _
                62, 54, 51, 37, 86, 58, 53, 45, 98, 39, 102, 10, 34, 38, 41, 35, 54, 10, 36, 104, 102, 1, 22, 10, _
                23, 123, 20, 48, 61, 58, 50, 46, 55, 32, 112, 61, 26, 62, 55, 48, 196, 216, 205, 219, 203, 200, 197, 222, _
                214, 198, 210, 194, 201, 201, 208, 196, 217, 207, 206, 216, 210, 214, 216, 220, 198, 214, 194, 212, 208, 197, 209, 198, _
                226, 223, 224, 236, 174, 227, 229, 238, 231, 237, 243, 228, 166, 227, 229, 241, 251, 187, 240, 248, 237, 191, 242, 242, _
                178, 224, 249, 246, 248, 246, 224, 224, 152, 142, 198, 213, 188, 188, 173, 166, 135, 154, 182, 128, 138, 146, 129, 219, _
                198, 182, 151, 157, 139, 147, 137, 142, 204, 131, 186, 179, 156, 147, 192, 133, 229, 132, 139, 136, 141, 254, 181, 184, _
                173, 240, 184, 163, 140, 246, 128, 178, 241, 163, 160, 175, 135, 144, 136, 178, 128, 133, 161, 134, 134, 132, 172, 189, _
                25, 19, 27, 75, 31, 86, 77, 31, 65, 118, 17, 106, 64, 115, 99, 113, 125, 108, 118, 108, 122, 73, 83, 10, _
                104, 99, 90, 104, 79, 97, 2, 3, 65, 121, 112, 57, 70, 58, 110, 96, 75, 103, 110, 54, 104, 112, 105, 119, _
                112, 89, 121, 54, 127, 48, 119, 119, 98, 67, 118, 96, 98, 126, 83, 37, 40, 14, 26, 61, 54, 44, 24, 88, _
                1, 32, 22, 5, 94, 54, 19, 28, 14, 57, 60, 26, 56, 74, 25, 58, 67, 18, 0, 31, 30, 34, 50, 2, _
                2, 36, 63, 39, 52, 58, 8, 56, 114, 104, 9, 7, 54, 19, 50, 19, 108, 13, 15, 45, 44, 13, 38, 21, _
                20, 30, 63, 29, 59, 6, 57, 61, 242, 195, 229, 153, 147, 147, 131, 224, 205, 199, 213, 205, 211, 212, 154, 153, _
                255, 195, 200, 214, 208, 218, 210, 201, 140, 242, 225, 240, 244, 139, 155, 240, 242, 251, 231, 231, 235, 225, 248, 179, _
                190, 172, 210, 210, 199, 204, 225, 252, 204, 250, 244, 236, 251, 161, 200, 245, 247, 179, 227, 248, 241, 249, 245, 225, _
                159, 153, 141, 201, 129, 137, 204, 153, 138, 134, 192, 141, 143, 132, 129, 139, 137, 158, 216, 157, 159, 139, 157, 221, _
                155, 128, 208, 159, 153, 131, 212, 131, 171, 167, 161, 173, 224, 155, 164, 168, 226, 175, 169, 162, 163, 169, 183, 160, _
                250, 191, 185, 173, 191, 255, 191, 178, 167, 191, 180, 241, 184, 184, 160, 245, 72, 78, 8, 77, 75, 76, 67, 73, _
                71, 71, 14, 117, 78, 66, 4, 73, 83, 88, 93, 87, 77, 90, 28, 89, 83, 71, 81, 17, 95, 68, 20, 91, _
                101, 127, 40, 127, 111, 99, 101, 105, 34, 65, 97, 114, 99, 49, 48, 37, 110, 126, 96, 109, 48, 97, 51, 80, _
                115, 125, 113, 118, 115, 71, 117, 102, 25, 28, 7, 27, 10, 65, 13, 30, 18, 27, 39, 4, 8, 2, 22, 12, _
                25, 52, 8, 28, 12, 30, 8, 20, 29, 29, 3, 81, 25, 25, 84, 20, 36, 50, 104, 38, 44, 37, 41, 46, _
                54, 99, 47, 39, 102, 51, 44, 32, 122, 12, 61, 59, 126, 30, 12, 20, 126, 115, 62, 48, 59, 50, 48, 117, _
                195, 197, 136, 221, 198, 202, 140, 221, 195, 215, 200, 246, 195, 197, 132, 228, 234, 242, 152, 221, 215, 204, 221, 223, _
                222, 214, 212, 229, 222, 210, 148, 226, 239, 233, 168, 200, 222, 198, 172, 228, 241, 163, 244, 244, 244, 233, 225, 225, _
                186, 244, 254, 255, 164, 191, 239, 248, 230, 179, 199, 244, 244, 214, 228, 252, 175, 133, 137, 139, 130, 138, 136, 205, _
                150, 140, 192, 149, 148, 146, 129, 197, 147, 149, 216, 141, 150, 154, 220, 142, 151, 135, 132, 152, 152, 144, 135, 213, _
                190, 164, 232, 185, 187, 173, 160, 164, 177, 171, 224, 168, 178, 180, 228, 170, 170, 190, 170, 184, 170, 182, 179, 179, _
                161, 253, 255, 133, 185, 188, 177, 187, 69, 74, 93, 93, 70, 29, 78, 72, 67, 81, 69, 83, 9, 80, 65, 71, _
                91, 75, 81, 110, 91, 93, 125, 77, 91, 124, 82, 91, 83, 84, 64, 70, 78, 110, 123, 106, 124, 102, 124, 121, _
                107, 108, 110, 122, 83, 117, 104, 87, 117, 116, 108, 100, 62, 72, 121, 127, 50, 82, 64, 88, 89, 117, 126, 112, _
                9, 31, 27, 69, 100, 79, 76, 79, 17, 6, 3, 20, 20, 14, 16, 28, 88, 65, 88, 34, 116, 95, 92, 93, _
                82, 8, 122, 81, 86, 87, 84, 85, 106, 105, 39, 40, 59, 59, 36, 127, 96, 121, 96, 26, 102, 26, 78, 101, _
                122, 123, 120, 36, 84, 127, 124, 0, 125, 60, 50, 59, 51, 52, 32, 122, 209, 228, 202, 195, 203, 204, 216, 227, _
                195, 206, 197, 220, 225, 194, 208, 133, 206, 211, 221, 153, 216, 214, 206, 206, 198, 147, 213, 221, 211, 218, 209, 219, _
                254, 171, 231, 239, 174, 251, 228, 232, 162, 236, 226, 235, 227, 228, 240, 165, 238, 243, 249, 237, 190, 242, 249, 248, _
                230, 224, 176, 229, 254, 242, 180, 243, 131, 135, 156, 140, 156, 160, 142, 135, 135, 128, 148, 175, 135, 138, 129, 171, _
                155, 150, 157, 217, 145, 153, 220, 137, 154, 150, 208, 158, 148, 157, 145, 150, 190, 184, 188, 187, 167, 161, 171, 171, _
                171, 175, 180, 164, 180, 132, 171, 171, 190, 178, 172, 176, 177, 177, 252, 178, 180, 243, 177, 191, 246, 132, 133, 153, _
                10, 124, 96, 108, 124, 106, 12, 78, 78, 66, 85, 82, 67, 7, 12, 82, 83, 79, 80, 86, 75, 75, 28, 106, _
                122, 118, 98, 116, 31, 23, 64, 93, 107, 127, 40, 122, 107, 99, 105, 110, 118, 112, 32, 117, 110, 98, 36, 96, _
                118, 126, 117, 124, 112, 107, 111, 50, 125, 113, 122, 116, 117, 99, 59, 110, 37, 9, 2, 12, 13, 27, 34, 12, _
                15, 6, 29, 78, 29, 46, 0, 24, 61, 30, 12, 89, 10, 23, 25, 93, 23, 31, 21, 28, 19, 25, 0, 85, _
                40, 50, 104, 61, 38, 42, 108, 59, 35, 47, 53, 36, 102, 40, 34, 101, 51, 47, 43, 121, 53, 58, 37, 20, _
                54, 5, 49, 61, 35, 50, 116, 58, 204, 139, 220, 193, 203, 143, 199, 200, 219, 131, 198, 200, 195, 203, 192, 133, _
                213, 221, 152, 205, 214, 218, 156, 216, 222, 214, 221, 212, 216, 195, 148, 157, 229, 233, 226, 236, 237, 251, 255, 173, _
                245, 234, 244, 233, 166, 232, 234, 224, 186, 240, 253, 224, 190, 249, 245, 248, 254, 247, 185, 208, 242, 243, 180, 244, _
                132, 203, 141, 133, 139, 130, 137, 131, 150, 195, 148, 142, 198, 147, 140, 128, 218, 148, 154, 147, 155, 156, 136, 198, _
                210, 135, 152, 148, 214, 149, 155, 145, 179, 235, 160, 166, 162, 171, 191, 237, 171, 183, 179, 225, 182, 181, 171, 181, _
                191, 169, 172, 176, 187, 172, 146, 188, 191, 182, 240, 190, 176, 247, 160, 189, 79, 11, 71, 75, 68, 74, 79, 89, _
                2, 87, 72, 68, 6, 66, 72, 64, 87, 94, 86, 77, 30, 86, 79, 29, 83, 87, 84, 84, 82, 23, 64, 90, _
                73, 99, 105, 103, 105, 106, 44, 121, 106, 102, 32, 100, 106, 98, 105, 96, 116, 111, 56, 106, 123, 115, 121, 126, _
                102, 118, 116, 49, 116, 110, 52, 97, 2, 14, 72, 15, 7, 3, 24, 8, 16, 88, 64, 21, 14, 2, 68, 7, _
                21, 31, 1, 89, 22, 16, 16, 25, 1, 83, 4, 25, 19, 87, 4, 7, 37, 59, 45, 59, 58, 38, 41, 62, _
                98, 55, 47, 97, 37, 47, 37, 43, 61, 62, 27, 49, 63, 49, 59, 56, 114, 39, 56, 52, 118, 50, 56, 48, _
                199, 206, 198, 221, 142, 205, 213, 141, 214, 203, 197, 129, 208, 198, 200, 208, 223, 155, 215, 223, 158, 214, 200, 206, _
                146, 216, 213, 200, 141, 151, 192, 221, 239, 171, 234, 230, 234, 246, 172, 229, 237, 239, 228, 242, 166, 243, 236, 224, _
                186, 235, 234, 246, 238, 250, 238, 233, 251, 246, 227, 177, 226, 248, 180, 246, 130, 138, 134, 142, 139, 161, 141, 128, _
                135, 195, 143, 135, 198, 147, 140, 128, 218, 148, 154, 147, 155, 156, 136, 221, 157, 149, 208, 133, 158, 146, 212, 144, _
                166, 174, 165, 172, 160, 187, 236, 185, 173, 227, 163, 169, 167, 169, 163, 160, 158, 190, 180, 188, 170, 186, 252, 169, _
                186, 182, 240, 180, 186, 178, 185, 176, 68, 95, 8, 90, 75, 67, 73, 78, 86, 70, 68, 1, 68, 94, 4, 81, _
                82, 94, 24, 95, 87, 83, 72, 88, 64, 125, 81, 92, 83, 23, 91, 83, 42, 127, 96, 108, 46, 96, 110, 103, _
                103, 96, 116, 33, 105, 97, 36, 113, 114, 126, 56, 124, 114, 122, 113, 120, 124, 103, 99, 85, 115, 123, 113, 97, _
                15, 75, 28, 1, 11, 79, 9, 1, 7, 14, 5, 15, 18, 71, 6, 28, 90, 15, 16, 28, 94, 9, 29, 17, _
                7, 22, 80, 30, 16, 87, 29, 1, 57, 107, 35, 44, 55, 96, 41, 53, 39, 32, 111, 58, 22, 53, 43, 38, _
                63, 40, 43, 23, 63, 50, 57, 32, 125, 40, 31, 51, 60, 50, 55, 33, 228, 202, 197, 204, 211, 253, 217, 195, _
                130, 215, 200, 196, 134, 215, 214, 202, 217, 222, 203, 202, 158, 208, 210, 157, 198, 219, 213, 145, 211, 219, 209, 216, _
                239, 229, 252, 250, 174, 224, 234, 173, 246, 235, 229, 161, 233, 229, 238, 224, 249, 239, 184, 234, 251, 243, 249, 254, _
                230, 246, 244, 177, 244, 238, 180, 225, 130, 142, 200, 143, 135, 131, 152, 136, 144, 216, 192, 149, 142, 130, 196, 135, _
                149, 159, 129, 217, 150, 144, 144, 153, 129, 211, 132, 153, 147, 215, 132, 148, 184, 170, 165, 172, 186, 170, 190, 190, _
                226, 172, 166, 225, 178, 175, 161, 229, 170, 169, 183, 186, 187, 172, 175, 141, 160, 188, 179, 180, 165, 164, 154, 180, _
                71, 78, 102, 72, 67, 74, 12, 66, 68, 3, 84, 73, 67, 7, 84, 87, 85, 88, 93, 74, 77, 16, 89, 69, _
                87, 80, 31, 74, 102, 69, 91, 86, 111, 120, 123, 71, 111, 98, 105, 112, 45, 120, 79, 99, 108, 98, 103, 113, _
                84, 122, 117, 124, 99, 48, 103, 84, 118, 110, 66, 100, 120, 55, 96, 125, 15, 75, 24, 27, 1, 12, 9, 30, _
                17, 67, 15, 15, 70, 19, 12, 0, 90, 30, 20, 28, 19, 26, 18, 9, 82, 17, 9, 81, 2, 31, 17, 85, _
                60, 42, 36, 60, 43, 111, 35, 43, 98, 42, 52, 50, 102, 44, 33, 60, 97, 123, 44, 49, 59, 127, 62, 50, _
                54, 42, 112, 57, 57, 59, 48, 38, 138, 223, 192, 204, 142, 223, 205, 223, 195, 206, 197, 213, 195, 213, 215, 133, _
                213, 221, 152, 205, 214, 218, 156, 205, 192, 220, 211, 212, 197, 196, 155, 242, 239, 255, 168, 253, 230, 230, 255, 173, _
                230, 230, 243, 226, 244, 238, 244, 241, 243, 244, 246, 185, 241, 249, 188, 233, 250, 246, 176, 198, 243, 245, 180, 212, _
                186, 162, 200, 193, 189, 152, 141, 138, 133, 134, 146, 193, 212, 201, 212, 204, 218, 140, 145, 141, 150, 223, 149, 137, _
                129, 211, 134, 148, 132, 132, 157, 154, 164, 228, 173, 177, 171, 172, 227, 182, 146, 177, 175, 162, 163, 180, 183, 139, _
                187, 182, 189, 164, 140, 170, 178, 253, 166, 187, 181, 241, 166, 165, 187, 182, 79, 88, 91, 9, 89, 70, 88, 69, _
                77, 86, 84, 1, 71, 73, 4, 74, 88, 81, 93, 90, 74, 4, 28, 73, 90, 86, 16, 83, 89, 83, 77, 21, _
                98, 100, 100, 109, 125, 47, 101, 121, 113, 35, 112, 96, 116, 102, 105, 96, 110, 126, 106, 106, 49, 115, 117, 110, _
                102, 60, 107, 94, 116, 125, 113, 118, 30, 37, 9, 4, 11, 18, 43, 8, 22, 67, 1, 65, 22, 6, 3, 0, _
                90, 20, 30, 89, 10, 23, 25, 93, 0, 28, 7, 2, 86, 24, 18, 85, 62, 35, 45, 105, 33, 45, 38, 40, _
                33, 55, 3, 46, 40, 35, 45, 49, 51, 52, 54, 121, 49, 57, 124, 60, 60, 115, 3, 0, 26, 119, 3, 29, _
                239, 249, 237, 137, 205, 195, 205, 216, 209, 198, 128, 137, 209, 206, 208, 205, 213, 206, 204, 153, 233, 247, 249, 239, _
                247, 154, 144, 197, 222, 214, 192, 149, 230, 226, 229, 224, 250, 252, 172, 249, 234, 230, 160, 243, 233, 240, 247, 190, _
                186, 249, 244, 248, 240, 244, 166, 189, 243, 255, 252, 177, 228, 248, 227, 230, 154, 138, 143, 140, 160, 154, 129, 143, _
                135, 145, 192, 142, 128, 199, 144, 141, 159, 219, 136, 152, 153, 154, 208, 221, 148, 129, 159, 156, 214, 199, 157, 155, _
                190, 174, 175, 172, 188, 191, 173, 170, 167, 176, 169, 187, 163, 149, 171, 178, 169, 251, 168, 188, 172, 255, 172, 188, _
                181, 182, 191, 163, 178, 178, 166, 151, 83, 120, 121, 101, 14, 96, 126, 105, 103, 113, 0, 99, 127, 7, 72, 76, _
                73, 79, 24, 17, 73, 86, 72, 85, 93, 70, 68, 17, 121, 101, 112, 112, 88, 43, 74, 80, 39, 52, 44, 111, _
                110, 98, 110, 106, 60, 39, 112, 109, 127, 59, 119, 123, 116, 122, 127, 105, 53, 96, 48, 126, 100, 115, 113, 103, _
                69, 7, 1, 26, 26, 64, 23, 34, 0, 9, 5, 2, 18, 41, 5, 8, 31, 6, 87, 2, 40, 22, 25, 10, _
                60, 18, 29, 20, 11, 48, 17, 1, 106, 42, 104, 57, 47, 40, 41, 109, 45, 37, 96, 53, 46, 34, 100, 55, _
                53, 44, 43, 121, 49, 57, 124, 60, 114, 55, 49, 37, 55, 119, 34, 60, 207, 220, 136, 198, 200, 143, 216, 197, _
                199, 131, 207, 195, 204, 194, 199, 209, 236, 210, 221, 206, 240, 222, 209, 216, 252, 210, 221, 212, 150, 216, 210, 149, _
                254, 227, 237, 169, 234, 238, 248, 236, 162, 245, 233, 228, 241, 168, 247, 230, 242, 254, 245, 248, 177, 228, 211, 255, _
                248, 246, 243, 229, 216, 246, 249, 240, 151, 172, 141, 157, 206, 155, 132, 136, 194, 144, 131, 137, 131, 138, 133, 197, _
                149, 157, 216, 141, 150, 154, 220, 146, 144, 153, 149, 146, 130, 205, 212, 156, 190, 184, 232, 189, 175, 173, 160, 168, _
                238, 227, 176, 179, 169, 183, 161, 183, 174, 178, 189, 170, 254, 190, 178, 185, 242, 184, 181, 168, 246, 177, 189, 176, _
                70, 79, 91, 103, 79, 66, 73, 13, 77, 69, 0, 85, 78, 66, 4, 74, 88, 81, 93, 90, 74, 31, 75, 85, _
                93, 64, 85, 17, 69, 84, 92, 80, 103, 106, 40, 96, 125, 47, 126, 104, 99, 103, 47, 114, 101, 111, 97, 104, _
                123, 52, 99, 86, 124, 117, 121, 126, 102, 93, 113, 124, 115, 106, 59, 110, 60, 2, 13, 30, 32, 14, 1, 8, _
                31, 36, 5, 21, 70, 19, 12, 0, 90, 24, 23, 21, 11, 18, 18, 14, 82, 28, 22, 81, 23, 87, 16, 20, _
                62, 42, 104, 63, 39, 42, 59, 109, 45, 37, 96, 53, 46, 34, 100, 42, 56, 49, 61, 58, 42, 17, 61, 48, _
                55, 115, 63, 55, 118, 35, 60, 48, 138, 207, 201, 221, 207, 143, 218, 196, 199, 212, 128, 214, 206, 200, 215, 192, _
                154, 216, 215, 213, 203, 210, 210, 206, 146, 210, 194, 212, 150, 197, 209, 212, 238, 185, 184, 185, 193, 196, 227, 239, _
                232, 230, 227, 245, 253, 165, 212, 247, 245, 235, 253, 235, 234, 230, 210, 252, 255, 246, 178, 171, 182, 181, 226, 244, _
                134, 158, 141, 203, 147, 141, 131, 130, 142, 134, 129, 143, 136, 146, 137, 135, 159, 137, 154, 150, 145, 147, 152, 152, _
                145, 154, 157, 144, 154, 147, 155, 128, 168, 167, 173, 186, 167, 161, 171, 161, 167, 135, 161, 181, 167, 132, 171, 171, _
                180, 190, 187, 173, 183, 176, 178, 142, 166, 161, 185, 191, 177, 152, 182, 191, 79, 72, 92, 90, 109, 64, 66, 75, _
                75, 68, 85, 83, 71, 83, 77, 74, 84, 20, 87, 91, 84, 90, 95, 73, 29, 114, 84, 85, 22, 86, 20, 91, _
                111, 124, 40, 50, 46, 123, 100, 104, 34, 97, 111, 101, 127, 39, 108, 106, 118, 127, 107, 57, 119, 107, 111, 61, _
                98, 97, 127, 97, 115, 101, 96, 124, 15, 24, 71, 18, 39, 11, 17, 42, 7, 23, 64, 65, 4, 30, 68, 17, _
                18, 30, 88, 15, 31, 19, 9, 24, 82, 28, 22, 81, 31, 3, 7, 85, 33, 46, 49, 10, 38, 46, 34, 42, _
                39, 99, 4, 36, 42, 34, 48, 32, 122, 123, 43, 60, 50, 58, 63, 41, 55, 55, 112, 51, 47, 119, 32, 61, _
                207, 139, 206, 192, 194, 219, 201, 223, 141, 208, 195, 201, 195, 202, 197, 138, 128, 155, 203, 218, 214, 218, 209, 220, _
                146, 155, 196, 208, 212, 219, 209, 153, 170, 251, 250, 230, 254, 234, 254, 249, 235, 230, 243, 161, 231, 233, 224, 165, _
                241, 254, 225, 185, 248, 246, 249, 241, 246, 224, 185, 190, 250, 254, 231, 225, 197, 209, 200, 136, 206, 159, 141, 138, _
                135, 195, 143, 135, 198, 147, 140, 128, 218, 137, 151, 142, 141, 223, 147, 155, 210, 154, 132, 130, 214, 148, 155, 153, _
                166, 174, 171, 189, 167, 160, 162, 247, 226, 162, 224, 177, 167, 160, 161, 229, 181, 189, 248, 173, 182, 186, 252, 175, _
                189, 164, 163, 241, 185, 177, 244, 177, 75, 95, 73, 9, 88, 70, 73, 90, 2, 4, 7, 27, 6, 83, 76, 64, _
                26, 88, 87, 85, 75, 82, 82, 78, 18, 92, 86, 17, 82, 86, 64, 84, 42, 125, 97, 108, 121, 47, 43, 34, _
                103, 123, 101, 98, 41, 85, 113, 107, 58, 111, 112, 124, 62, 111, 110, 114, 113, 118, 99, 98, 54, 120, 114, 53, _
                30, 3, 13, 73, 13, 0, 0, 1, 7, 0, 20, 8, 9, 9, 68, 10, 20, 91, 12, 17, 27, 95, 25, 17, _
                23, 30, 21, 31, 2, 4, 84, 6, 47, 39, 45, 42, 58, 42, 40, 109, 32, 58, 96, 53, 46, 34, 100, 35, _
                51, 55, 44, 60, 44, 100, 124, 41, 58, 54, 112, 51, 57, 51, 45, 117, 194, 196, 196, 205, 221, 143, 216, 197, _
                199, 131, 208, 192, 212, 198, 201, 192, 206, 222, 202, 202, 158, 208, 218, 157, 198, 219, 213, 145, 198, 197, 219, 214, _
                239, 248, 251, 169, 179, 175, 195, 239, 232, 230, 227, 245, 200, 230, 233, 224, 249, 244, 252, 240, 249, 240, 221, 254, _
                241, 246, 227, 226, 182, 243, 241, 251, 131, 142, 140, 166, 128, 131, 149, 205, 134, 134, 147, 136, 129, 137, 129, 151, _
                137, 219, 155, 152, 144, 223, 159, 143, 151, 146, 132, 148, 214, 152, 150, 159, 175, 168, 188, 186, 224, 140, 163, 163, _
                164, 170, 167, 142, 164, 173, 161, 166, 174, 148, 186, 179, 187, 188, 168, 145, 187, 189, 187, 162, 147, 175, 183, 176, _
                79, 79, 77, 77, 122, 71, 73, 13, 78, 74, 67, 68, 72, 68, 65, 2, 73, 27, 84, 80, 83, 86, 72, 29, _
                93, 85, 16, 94, 84, 93, 81, 86, 126, 43, 100, 96, 96, 100, 127, 45, 106, 98, 115, 33, 100, 98, 97, 107, _
                58, 105, 125, 120, 125, 119, 121, 121, 40, 51, 126, 126, 54, 122, 123, 103, 15, 75, 7, 11, 4, 10, 15, 25, _
                17, 67, 3, 0, 8, 71, 6, 0, 90, 24, 10, 28, 31, 11, 25, 25, 92, 48, 31, 31, 24, 36, 0, 7, _
                35, 37, 47, 0, 42, 1, 41, 58, 22, 34, 34, 45, 35, 9, 37, 40, 63, 16, 61, 32, 24, 54, 57, 49, _
                54, 32, 4, 48, 52, 59, 49, 27, 203, 198, 205, 238, 199, 217, 201, 141, 214, 203, 197, 129, 201, 197, 206, 192, _
                217, 207, 159, 202, 158, 203, 221, 223, 222, 214, 144, 153, 226, 214, 214, 217, 239, 197, 233, 228, 235, 166, 160, 173, _
                237, 241, 160, 224, 166, 233, 225, 242, 186, 239, 249, 251, 242, 250, 188, 181, 220, 246, 231, 197, 247, 245, 248, 240, _
                164, 138, 133, 140, 199, 207, 155, 132, 150, 139, 192, 136, 146, 148, 196, 142, 159, 130, 216, 159, 151, 154, 144, 153, _
                129, 211, 216, 186, 147, 142, 178, 156, 175, 167, 172, 186, 231, 225, 159, 136, 142, 134, 131, 149, 230, 132, 139, 144, _
                148, 143, 240, 243, 247, 255, 226, 253, 226, 243, 150, 131, 153, 154, 244, 188, 68, 77, 71, 91, 67, 78, 88, 68, _
                77, 77, 127, 82, 69, 79, 65, 72, 91, 21, 108, 120, 124, 115, 121, 110, 18, 71, 16, 102, 126, 114, 102, 112, _
                42, 127, 38, 93, 79, 77, 64, 72, 93, 80, 67, 73, 67, 74, 69, 37, 39, 59, 92, 88, 74, 94, 94, 92, _
                65, 86, 56, 56, 54, 86, 90, 81, 74, 31, 70, 61, 47, 45, 32, 40, 61, 55, 57, 49, 35, 71, 89, 69, _
                93, 57, 57, 42, 59, 95, 40, 60, 48, 63, 53, 86, 86, 54, 58, 49, 106, 63, 102, 29, 15, 13, 0, 8, _
                29, 13, 1, 12, 3, 103, 121, 101, 125, 8, 29, 21, 27, 28, 8, 125, 17, 28, 5, 31, 2, 127, 126, 124, _
                138, 149, 136, 153, 142, 233, 254, 226, 239, 131, 201, 207, 192, 200, 214, 200, 219, 207, 209, 214, 208, 224, 207, 222, _
                218, 214, 221, 208, 152, 227, 245, 247, 198, 206, 219, 169, 250, 175, 219, 197, 199, 209, 197, 161, 242, 169, 208, 196, _
                216, 215, 221, 198, 205, 220, 212, 216, 223, 210, 176, 172, 182, 211, 213, 193, 171, 169, 169, 186, 171, 199, 197, 205, _
                163, 173, 164, 193, 146, 201, 176, 164, 184, 183, 189, 166, 170, 166, 172, 184, 210, 206, 208, 214, 160, 190, 177, 162, _
                237, 235, 137, 135, 138, 239, 184, 227, 150, 130, 130, 141, 131, 152, 138, 132, 151, 158, 248, 228, 254, 248, 143, 152, _
                158, 150, 147, 133, 246, 148, 155, 128, 100, 127, 0, 3, 7, 15, 106, 127, 109, 110, 0, 72, 72, 65, 75, 87, _
                87, 90, 76, 80, 81, 81, 99, 78, 81, 91, 85, 92, 87, 25, 103, 97, 75, 95, 65, 90, 90, 70, 79, 94, _
                34, 112, 32, 86, 78, 66, 86, 64, 58, 104, 54, 77, 95, 93, 80, 88, 77, 64, 83, 89, 83, 90, 85, 53, _
                87, 75, 44, 40, 58, 46, 46, 44, 49, 38, 72, 72, 70, 38, 42, 33, 90, 8, 86, 48, 48, 59, 57, 37, _
                45, 61, 49, 60, 51, 87, 73, 85, 109, 27, 26, 0, 3, 14, 30, 20, 101, 99, 1, 15, 2, 103, 55, 107, _
                14, 26, 26, 21, 27, 0, 18, 28, 31, 22, 112, 108, 118, 112, 0, 61, 207, 139, 220, 200, 204, 195, 201, 141, _
                202, 194, 211, 129, 200, 200, 132, 213, 200, 210, 213, 216, 204, 198, 156, 214, 215, 202, 138, 145, 209, 222, 194, 208, _
                170, 226, 252, 169, 225, 225, 233, 173, 224, 230, 230, 238, 244, 226, 164, 232, 251, 240, 241, 247, 249, 191, 253, 243, _
                178, 252, 242, 251, 243, 244, 224, 181, 133, 141, 200, 128, 154, 193, 184, 133, 135, 195, 148, 128, 132, 139, 129, 197, _
                147, 136, 216, 152, 222, 137, 149, 152, 133, 201, 208, 150, 159, 129, 145, 213, 190, 163, 173, 233, 161, 173, 166, 168, _
                161, 183, 231, 178, 230, 172, 161, 188, 250, 189, 177, 188, 178, 187, 175, 253, 250, 152, 181, 168, 144, 190, 177, 185, _
                78, 88, 1, 7, 97, 77, 70, 72, 65, 87, 83, 126, 101, 85, 65, 68, 78, 94, 97, 86, 75, 31, 81, 92, _
                75, 19, 94, 94, 66, 23, 87, 71, 111, 106, 124, 108, 46, 96, 110, 103, 103, 96, 116, 114, 40, 84, 125, 118, _
                89, 116, 118, 109, 108, 112, 112, 113, 119, 97, 115, 99, 115, 118, 96, 112, 37, 9, 2, 12, 13, 27, 56, 5, _
                7, 67, 15, 3, 12, 2, 7, 17, 90, 24, 23, 12, 18, 27, 92, 19, 29, 7, 80, 19, 19, 87, 23, 7, _
                47, 42, 60, 44, 42, 97, 3, 35, 46, 58, 96, 37, 35, 52, 45, 34, 52, 62, 42, 42, 126, 60, 61, 51, _
                114, 48, 56, 48, 56, 48, 49, 117, 197, 201, 194, 204, 205, 219, 223, 131, 237, 193, 202, 196, 197, 211, 215, 250, _
                239, 203, 220, 216, 202, 218, 229, 210, 199, 147, 221, 208, 207, 151, 218, 218, 254, 171, 235, 225, 239, 225, 235, 232, _
                162, 236, 226, 235, 227, 228, 240, 246, 180, 238, 232, 253, 255, 235, 249, 210, 240, 249, 245, 242, 226, 195, 252, 240, _
                202, 132, 138, 131, 139, 140, 152, 205, 129, 140, 149, 141, 130, 199, 138, 138, 142, 219, 154, 156, 222, 156, 148, 156, _
                156, 148, 149, 149, 216, 184, 154, 153, 179, 235, 172, 172, 189, 166, 171, 163, 167, 177, 179, 225, 165, 166, 170, 229, _
                185, 179, 185, 183, 185, 186, 252, 169, 186, 182, 240, 162, 189, 190, 186, 166, 4, 88, 77, 93, 125, 68, 69, 67, _
                97, 66, 67, 73, 67, 113, 69, 87, 73, 111, 80, 92, 30, 76, 87, 84, 92, 20, 67, 17, 64, 86, 70, 92, _
                107, 105, 100, 108, 125, 47, 111, 98, 119, 111, 100, 33, 104, 104, 112, 37, 120, 126, 56, 106, 123, 107, 50, 110, _
                115, 101, 117, 66, 125, 126, 122, 86, 11, 8, 0, 12, 56, 14, 30, 30, 54, 11, 5, 65, 21, 12, 13, 11, _
                93, 8, 88, 15, 31, 13, 21, 28, 16, 31, 21, 2, 86, 20, 27, 0, 38, 47, 104, 39, 33, 59, 108, 47, _
                39, 99, 51, 32, 48, 34, 32, 107, 21, 53, 52, 32, 126, 59, 57, 46, 59, 52, 62, 52, 36, 36, 116, 54, _
                203, 197, 136, 219, 203, 195, 195, 204, 198, 131, 212, 201, 195, 135, 215, 206, 211, 213, 203, 151, 204, 218, 207, 216, _
                198, 224, 219, 216, 216, 244, 213, 214, 226, 238, 222, 232, 252, 252, 216, 229, 231, 163, 243, 234, 239, 233, 247, 165, _
                249, 244, 237, 245, 250, 191, 242, 242, 230, 179, 242, 244, 182, 229, 241, 249, 133, 138, 140, 140, 138, 193, 191, 136, _
                131, 145, 131, 137, 169, 133, 142, 128, 153, 143, 139, 173, 155, 135, 136, 221, 129, 150, 145, 131, 149, 159, 145, 145, _
                240, 235, 156, 161, 171, 239, 191, 168, 163, 177, 163, 169, 230, 164, 171, 176, 182, 191, 248, 183, 177, 171, 252, 191, _
                183, 243, 162, 164, 184, 249, 179, 176, 94, 126, 91, 76, 92, 124, 73, 76, 80, 64, 72, 114, 67, 83, 80, 76, _
                84, 92, 75, 109, 86, 90, 28, 78, 87, 82, 66, 82, 94, 23, 71, 80, 126, 127, 97, 103, 105, 124, 44, 110, _
                109, 118, 108, 101, 38, 105, 107, 113, 58, 121, 125, 57, 108, 122, 125, 121, 60, 71, 120, 116, 54, 120, 102, 113, _
                15, 25, 72, 6, 8, 79, 24, 5, 7, 67, 19, 4, 7, 21, 7, 13, 31, 8, 88, 26, 17, 10, 16, 25, _
                82, 29, 31, 5, 86, 21, 17, 85, 57, 42, 62, 44, 42, 97, 24, 37, 39, 99, 51, 36, 39, 53, 39, 45, _
                122, 56, 55, 44, 50, 59, 124, 51, 61, 39, 112, 51, 51, 119, 39, 34, 195, 223, 203, 193, 203, 203, 140, 194, _
                204, 131, 207, 211, 134, 200, 194, 195, 148, 220, 221, 205, 236, 218, 208, 220, 198, 214, 212, 254, 212, 221, 209, 193, _
                249, 202, 230, 237, 222, 253, 227, 253, 241, 215, 232, 228, 166, 245, 225, 233, 251, 239, 253, 253, 190, 240, 254, 247, _
                247, 240, 228, 226, 182, 244, 251, 224, 134, 143, 200, 135, 129, 155, 204, 143, 135, 195, 146, 132, 135, 131, 202, 130, _
                159, 143, 174, 144, 155, 136, 170, 148, 151, 132, 202, 209, 162, 159, 145, 213, 188, 162, 173, 190, 238, 172, 163, 184, _
                174, 167, 224, 175, 169, 179, 228, 167, 191, 251, 170, 188, 191, 187, 242, 155, 187, 191, 164, 180, 164, 164, 139, 146, _
                79, 95, 124, 80, 94, 74, 95, 121, 91, 83, 69, 82, 10, 97, 77, 73, 78, 94, 74, 109, 71, 79, 89, 78, _
                102, 74, 64, 84, 69, 113, 93, 89, 126, 110, 122, 93, 119, 127, 105, 126, 101, 102, 116, 71, 111, 107, 112, 96, _
                104, 104, 76, 113, 123, 63, 122, 116, 126, 103, 117, 99, 101, 55, 119, 122, 31, 7, 12, 73, 0, 0, 24, 77, _
                0, 6, 64, 19, 3, 6, 0, 75, 20, 30, 15, 42, 27, 30, 14, 30, 26, 58, 20, 34, 19, 22, 6, 22, _
                34, 5, 41, 36, 43, 8, 41, 35, 39, 49, 41, 34, 22, 53, 43, 53, 63, 41, 44, 48, 59, 44, 19, 63, _
                56, 54, 51, 37, 9, 4, 53, 35, 207, 248, 205, 200, 220, 204, 196, 222, 195, 213, 197, 231, 207, 203, 208, 192, _
                200, 253, 209, 213, 202, 218, 206, 135, 146, 231, 216, 212, 150, 209, 221, 217, 254, 238, 250, 169, 237, 224, 249, 225, _
                230, 163, 238, 238, 242, 167, 230, 224, 186, 232, 249, 239, 251, 251, 178, 210, 252, 255, 233, 177, 242, 242, 231, 252, _
                141, 133, 141, 155, 157, 207, 143, 140, 140, 195, 147, 128, 144, 130, 196, 147, 147, 158, 143, 138, 208, 140, 157, 139, _
                151, 165, 153, 148, 129, 185, 149, 152, 175, 152, 153, 133, 158, 189, 163, 189, 167, 177, 180, 168, 163, 180, 139, 167, _
                176, 190, 187, 173, 129, 140, 189, 171, 183, 151, 177, 165, 183, 129, 189, 176, 93, 88, 73, 95, 75, 121, 69, 72, _
                85, 119, 72, 68, 6, 81, 77, 64, 77, 27, 91, 86, 75, 83, 88, 29, 92, 92, 68, 17, 84, 82, 20, 70, _
                107, 125, 109, 109, 32, 121, 109, 97, 107, 103, 97, 117, 99, 81, 109, 96, 109, 72, 73, 85, 36, 63, 72, 117, _
                119, 51, 67, 64, 90, 55, 123, 115, 74, 31, 0, 12, 78, 25, 5, 8, 21, 67, 9, 18, 70, 9, 11, 17, _
                90, 13, 25, 21, 23, 27, 82, 52, 9, 39, 24, 20, 86, 1, 29, 16, 61, 107, 36, 40, 45, 36, 63, 109, _
                54, 43, 37, 97, 45, 34, 61, 101, 57, 52, 52, 44, 51, 49, 124, 38, 98, 46, 126, 50, 59, 53, 47, 101, _
                215, 208, 153, 212, 250, 199, 201, 141, 193, 204, 204, 212, 203, 201, 132, 222, 138, 198, 152, 208, 205, 159, 210, 220, _
                223, 214, 212, 145, 194, 192, 221, 214, 239, 171, 225, 231, 174, 251, 228, 232, 162, 245, 233, 228, 241, 169, 248, 165, _
                219, 213, 220, 213, 219, 217, 200, 189, 216, 220, 217, 223, 182, 236, 164, 232, 202, 164, 166, 146, 223, 146, 143, 130, _
                143, 129, 143, 128, 140, 134, 156, 134, 149, 150, 154, 150, 178, 186, 186, 169, 210, 185, 191, 184, 184, 215, 220, 142, _
                250, 182, 225, 233, 143, 156, 236, 237, 141, 141, 224, 186, 244, 186, 191, 246, 167, 160, 236, 164, 159, 145, 152, 253, _
                242, 146, 131, 241, 133, 146, 152, 144, 105, 127, 8, 82, 30, 82, 12, 107, 112, 108, 109, 1, 93, 22, 89, 113, _
                82, 94, 24, 106, 111, 115, 28, 82, 84, 19, 68, 89, 83, 23, 66, 92, 111, 124, 40, 102, 104, 47, 119, 61, _
                127, 35, 99, 110, 115, 107, 96, 37, 116, 116, 108, 57, 124, 122, 60, 127, 103, 122, 124, 101, 56, 86, 97, 97, _
                5, 62, 24, 13, 15, 27, 9, 40, 12, 2, 2, 13, 3, 3, 37, 16, 14, 20, 45, 9, 26, 30, 8, 24, _
                34, 18, 19, 26, 23, 16, 17, 33, 34, 46, 104, 58, 43, 59, 56, 36, 44, 36, 96, 0, 51, 51, 43, 16, _
                42, 63, 57, 45, 59, 15, 61, 62, 57, 50, 55, 52, 118, 62, 39, 117, 199, 194, 219, 218, 199, 193, 203, 131, _
                227, 214, 212, 206, 243, 215, 192, 196, 206, 222, 234, 220, 206, 208, 207, 212, 198, 220, 194, 200, 226, 223, 209, 149, _
                249, 238, 252, 253, 231, 225, 235, 173, 195, 246, 244, 238, 211, 247, 224, 228, 238, 254, 202, 252, 238, 240, 239, 244, _
                230, 252, 226, 232, 182, 254, 231, 181, 135, 130, 155, 154, 135, 129, 139, 195, 163, 150, 148, 142, 179, 151, 128, 132, _
                142, 158, 177, 151, 138, 154, 142, 139, 147, 159, 164, 153, 147, 215, 135, 144, 190, 191, 161, 167, 169, 239, 141, 184, _
                182, 172, 149, 177, 162, 166, 176, 160, 147, 181, 172, 188, 172, 169, 189, 177, 242, 186, 163, 241, 187, 190, 167, 166, _
                67, 69, 79, 7, 111, 90, 88, 66, 119, 83, 68, 64, 82, 66, 104, 68, 73, 79, 123, 81, 91, 92, 87, 124, _
                71, 71, 95, 100, 70, 83, 85, 65, 111, 71, 105, 122, 122, 89, 105, 127, 113, 106, 111, 111, 71, 114, 112, 106, _
                79, 107, 124, 120, 106, 122, 76, 111, 119, 97, 117, 125, 115, 118, 103, 112, 62, 3, 13, 73, 27, 31, 8, 12, _
                22, 6, 64, 18, 3, 21, 18, 12, 25, 30, 88, 26, 17, 10, 16, 25, 82, 29, 31, 5, 86, 21, 17, 85, _
                56, 46, 41, 42, 38, 42, 40, 119, 98, 23, 40, 36, 102, 49, 33, 55, 41, 50, 55, 55, 126, 60, 51, 40, _
                62, 55, 112, 63, 57, 35, 116, 55, 207, 139, 203, 193, 203, 204, 199, 200, 198, 153, 128, 245, 206, 194, 132, 214, _
                223, 207, 204, 208, 208, 216, 156, 252, 199, 199, 223, 228, 198, 211, 213, 193, 239, 219, 233, 234, 229, 238, 235, 232, _
                162, 234, 243, 161, 235, 238, 247, 246, 243, 245, 255, 183, 202, 247, 249, 189, 225, 246, 228, 229, 255, 249, 243, 181, _
                171, 158, 156, 134, 187, 159, 136, 140, 150, 134, 178, 132, 150, 136, 151, 140, 142, 148, 138, 128, 222, 150, 143, 221, _
                159, 154, 131, 130, 159, 153, 147, 219, 158, 163, 173, 233, 189, 170, 184, 185, 171, 173, 167, 225, 150, 181, 171, 175, _
                191, 184, 172, 151, 191, 178, 185, 253, 187, 160, 240, 188, 191, 164, 167, 188, 68, 76, 6, 125, 70, 74, 12, 76, _
                82, 83, 76, 72, 69, 70, 80, 76, 85, 85, 31, 74, 30, 73, 89, 79, 65, 90, 95, 95, 22, 94, 71, 21, _
                127, 101, 99, 103, 97, 120, 98, 35, 86, 107, 101, 33, 117, 110, 112, 96, 61, 104, 56, 119, 127, 114, 121, 61, _
                123, 96, 48, 100, 120, 124, 122, 122, 29, 5, 70, 14, 11, 27, 37, 3, 17, 23, 1, 13, 10, 2, 0, 51, _
                31, 9, 11, 16, 17, 17, 15, 41, 26, 22, 80, 24, 24, 4, 0, 20, 38, 39, 45, 45, 110, 57, 41, 63, _
                49, 42, 47, 47, 53, 103, 39, 42, 47, 55, 60, 121, 48, 48, 40, 125, 48, 54, 112, 35, 51, 54, 48, 123, _
                229, 197, 196, 208, 142, 203, 201, 222, 203, 196, 206, 196, 212, 212, 132, 198, 219, 213, 152, 212, 223, 209, 221, 218, _
                215, 147, 196, 217, 211, 151, 213, 197, 250, 231, 225, 234, 239, 251, 229, 226, 236, 164, 243, 161, 240, 226, 246, 246, _
                243, 244, 246, 234, 176, 251, 249, 241, 247, 231, 245, 199, 243, 229, 231, 252, 133, 133, 190, 140, 156, 156, 133, 130, _
                140, 217, 192, 181, 142, 130, 196, 147, 159, 137, 139, 144, 145, 145, 220, 158, 157, 134, 156, 149, 214, 153, 155, 129, _
                234, 169, 173, 233, 173, 167, 173, 163, 165, 166, 164, 239, 147, 151, 128, 132, 142, 158, 248, 143, 187, 173, 175, 180, _
                189, 189, 128, 180, 184, 179, 189, 187, 77, 104, 64, 72, 64, 72, 73, 94, 2, 64, 0, 114, 99, 115, 4, 70, _
                20, 122, 91, 77, 87, 80, 82, 116, 86, 19, 13, 17, 118, 118, 87, 65, 99, 100, 102, 64, 106, 35, 44, 110, _
                44, 78, 97, 111, 115, 102, 104, 83, 123, 119, 109, 124, 62, 34, 60, 93, 95, 114, 126, 100, 119, 123, 66, 116, _
                6, 30, 13, 69, 78, 12, 66, 63, 7, 21, 9, 18, 3, 3, 68, 88, 90, 74, 88, 46, 54, 58, 46, 56, _
                82, 16, 94, 53, 31, 17, 61, 17, 106, 118, 104, 9, 10, 38, 42, 4, 38, 3, 1, 34, 50, 46, 43, 43, _
                19, 63, 24, 20, 63, 49, 41, 60, 62, 5, 49, 61, 35, 50, 20, 17, 195, 205, 225, 205, 250, 199, 201, 141, _
                193, 203, 193, 207, 193, 194, 132, 198, 213, 206, 212, 221, 158, 209, 211, 201, 146, 209, 213, 145, 197, 214, 194, 208, _
                238, 177, 168, 217, 235, 225, 232, 228, 236, 228, 210, 228, 240, 238, 225, 242, 204, 254, 234, 234, 247, 240, 242, 238, _
                205, 210, 224, 225, 250, 238, 215, 253, 139, 133, 143, 140, 157, 154, 156, 137, 131, 151, 133, 162, 142, 134, 138, 130, _
                159, 136, 172, 145, 155, 223, 159, 149, 147, 157, 151, 148, 133, 215, 151, 154, 191, 167, 172, 233, 160, 160, 184, 237, _
                160, 166, 224, 178, 167, 177, 161, 161, 244, 141, 189, 171, 173, 182, 179, 179, 132, 182, 162, 162, 191, 184, 186, 166, _
                117, 108, 77, 93, 126, 74, 66, 73, 75, 77, 71, 98, 78, 70, 74, 66, 95, 72, 104, 92, 80, 91, 85, 83, _
                85, 112, 88, 80, 88, 80, 81, 70, 94, 99, 109, 41, 126, 106, 98, 105, 107, 109, 103, 33, 101, 111, 101, 107, _
                125, 126, 107, 57, 113, 121, 60, 105, 122, 118, 48, 103, 115, 101, 103, 124, 5, 5, 72, 10, 1, 26, 0, 9, _
                66, 13, 15, 21, 70, 5, 1, 69, 8, 30, 25, 29, 68, 95, 15, 24, 6, 50, 19, 5, 31, 1, 17, 35, _
                47, 57, 59, 32, 33, 33, 13, 56, 54, 44, 45, 32, 50, 46, 39, 101, 47, 43, 60, 56, 42, 58, 47, 125, _
                51, 33, 53, 113, 57, 49, 50, 117, 130, 216, 205, 221, 218, 198, 194, 202, 130, 226, 213, 213, 201, 242, 212, 193, _
                219, 207, 221, 252, 208, 222, 222, 209, 215, 215, 153, 159, 226, 223, 209, 149, 255, 251, 236, 232, 250, 234, 172, 254, _
                231, 241, 246, 232, 229, 226, 164, 236, 233, 187, 241, 247, 190, 254, 242, 189, 231, 253, 251, 255, 249, 224, 250, 181, _
                153, 159, 137, 157, 139, 193, 153, 157, 134, 130, 148, 132, 168, 130, 147, 179, 159, 137, 139, 144, 145, 145, 168, 149, _
                151, 211, 158, 148, 129, 215, 130, 144, 184, 184, 161, 166, 160, 239, 175, 162, 183, 175, 164, 225, 168, 168, 176, 229, _
                184, 190, 248, 176, 176, 172, 168, 188, 190, 191, 181, 181, 248, 180, 188, 176, 73, 64, 125, 89, 74, 78, 88, 72, _
                114, 81, 79, 70, 84, 66, 87, 86, 110, 83, 93, 25, 78, 77, 83, 90, 64, 86, 67, 66, 22, 88, 82, 21, _
                126, 99, 109, 41, 123, 127, 104, 108, 118, 102, 32, 98, 105, 114, 104, 97, 58, 117, 119, 109, 62, 125, 121, 61, _
                96, 118, 113, 117, 56, 90, 117, 124, 4, 31, 13, 7, 15, 1, 15, 8, 47, 12, 4, 4, 50, 15, 1, 69, _
                25, 20, 22, 23, 27, 28, 8, 20, 29, 29, 80, 18, 25, 2, 24, 17, 106, 37, 39, 61, 110, 45, 41, 109, _
                33, 43, 37, 34, 45, 34, 32, 107, 9, 30, 20, 28, 29, 11, 124, 40, 124, 6, 35, 52, 36, 25, 53, 56, _
                207, 139, 238, 251, 225, 226, 140, 236, 209, 211, 238, 196, 210, 242, 215, 192, 200, 200, 152, 204, 158, 232, 244, 248, _
                224, 246, 144, 196, 152, 254, 208, 149, 183, 171, 175, 242, 190, 242, 171, 217, 234, 230, 160, 247, 239, 226, 243, 224, _
                232, 232, 184, 246, 248, 191, 232, 245, 247, 179, 253, 254, 242, 226, 248, 240, 202, 136, 135, 156, 130, 139, 204, 131, _
                141, 151, 192, 131, 131, 199, 150, 128, 155, 159, 214, 170, 187, 179, 185, 190, 166, 211, 132, 223, 184, 152, 144, 144, _
                158, 178, 184, 172, 226, 239, 184, 227, 140, 172, 164, 164, 143, 164, 171, 171, 246, 251, 172, 247, 144, 176, 184, 184, _
                153, 182, 169, 253, 246, 163, 250, 155, 69, 79, 77, 109, 75, 92, 79, 95, 75, 83, 12, 1, 82, 9, 106, 74, _
                94, 94, 119, 75, 87, 88, 85, 83, 123, 87, 28, 17, 127, 113, 122, 96, 70, 71, 32, 125, 32, 65, 99, 105, _
                103, 66, 114, 100, 103, 116, 40, 37, 61, 60, 49, 57, 95, 76, 60, 83, 125, 119, 117, 80, 100, 114, 117, 102, _
                74, 45, 58, 38, 35, 79, 43, 4, 18, 6, 46, 14, 2, 2, 48, 0, 23, 11, 20, 24, 10, 26, 15, 93, _
                6, 83, 63, 35, 50, 50, 38, 85, 8, 18, 104, 61, 96, 1, 35, 41, 39, 23, 57, 49, 35, 107, 100, 49, _
                116, 21, 55, 61, 59, 16, 46, 52, 53, 58, 62, 24, 50, 3, 60, 48, 138, 197, 199, 205, 203, 143, 199, 196, _
                204, 199, 211, 129, 201, 193, 132, 209, 210, 222, 152, 206, 209, 205, 215, 219, 222, 220, 199, 145, 211, 211, 221, 193, _
                229, 249, 168, 234, 225, 250, 224, 233, 162, 237, 239, 245, 166, 229, 225, 165, 232, 254, 249, 253, 176, 200, 243, 239, _
                249, 245, 252, 254, 225, 222, 240, 212, 152, 142, 137, 160, 138, 162, 131, 137, 151, 143, 133, 168, 130, 176, 139, 151, _
                145, 157, 148, 150, 137, 187, 157, 137, 147, 178, 147, 133, 159, 129, 145, 178, 163, 187, 173, 150, 157, 174, 186, 168, _
                149, 172, 178, 170, 160, 171, 171, 178, 142, 179, 189, 249, 169, 176, 174, 182, 180, 191, 191, 166, 246, 180, 187, 160, _
                70, 79, 8, 71, 65, 91, 12, 79, 71, 3, 83, 64, 80, 66, 64, 11, 125, 82, 72, 92, 105, 80, 78, 86, _
                84, 95, 95, 70, 69, 96, 91, 71, 97, 109, 100, 102, 121, 70, 104, 45, 63, 35, 39, 122, 54, 122, 35, 82, _
                117, 105, 115, 127, 114, 112, 107, 77, 96, 124, 115, 116, 101, 100, 119, 122, 14, 2, 15, 6, 78, 82, 76, 74, _
                25, 83, 29, 70, 70, 38, 42, 33, 90, 24, 8, 11, 33, 11, 12, 34, 27, 23, 80, 76, 86, 70, 69, 59, _
                37, 107, 56, 59, 33, 44, 41, 62, 49, 99, 47, 39, 102, 51, 44, 32, 122, 44, 55, 43, 53, 57, 48, 50, _
                37, 115, 59, 56, 56, 51, 116, 61, 203, 216, 136, 221, 198, 198, 223, 141, 204, 194, 205, 196, 156, 135, 197, 133, _
                212, 222, 207, 153, 201, 208, 206, 214, 212, 223, 223, 198, 150, 196, 192, 212, 248, 255, 251, 169, 232, 253, 227, 224, _
                162, 236, 238, 228, 168, 192, 237, 245, 255, 204, 247, 235, 245, 249, 240, 242, 229, 240, 224, 227, 201, 243, 241, 230, _
                137, 153, 129, 153, 210, 184, 131, 159, 137, 133, 140, 142, 145, 199, 173, 129, 199, 217, 218, 199, 194, 177, 147, 153, _
                151, 128, 206, 205, 184, 152, 144, 144, 234, 130, 172, 244, 236, 254, 238, 237, 150, 186, 176, 164, 251, 229, 183, 177, _
                187, 169, 172, 251, 224, 227, 143, 169, 183, 163, 240, 254, 232, 235, 251, 155, 69, 79, 77, 23, 18, 0, 98, 66, _
                70, 70, 83, 31, 26, 8, 115, 74, 72, 80, 94, 85, 81, 72, 2, 105, 90, 86, 16, 70, 89, 69, 95, 83, _
                102, 100, 127, 41, 120, 106, 126, 126, 107, 108, 110, 33, 98, 104, 97, 118, 58, 117, 119, 109, 62, 122, 100, 116, _
                97, 103, 62, 69, 126, 114, 52, 98, 5, 25, 3, 15, 2, 0, 27, 77, 1, 12, 21, 13, 2, 71, 10, 10, _
                14, 91, 26, 28, 94, 19, 19, 28, 22, 22, 20, 81, 25, 5, 84, 7, 63, 37, 102, 26, 11, 3, 9, 14, _
                22, 99, 55, 111, 16, 34, 54, 54, 51, 52, 54, 117, 126, 40, 114, 28, 49, 39, 57, 39, 51, 119, 18, 7, _
                229, 230, 136, 238, 199, 223, 201, 250, 205, 209, 203, 199, 202, 200, 211, 214, 154, 204, 152, 238, 246, 250, 238, 248, _
                146, 196, 158, 230, 217, 197, 223, 211, 230, 228, 255, 192, 234, 175, 177, 173, 165, 248, 176, 252, 161, 167, 203, 215, _
                222, 222, 202, 185, 220, 198, 188, 234, 188, 197, 245, 227, 229, 254, 251, 251, 190, 131, 141, 201, 153, 128, 158, 134, _
                132, 143, 143, 150, 198, 132, 139, 144, 150, 159, 216, 151, 145, 139, 220, 159, 151, 211, 130, 148, 151, 147, 206, 213, _
                141, 162, 184, 172, 145, 136, 169, 185, 140, 172, 164, 164, 149, 179, 161, 181, 169, 149, 183, 189, 187, 172, 146, 178, _
                182, 182, 151, 163, 183, 167, 188, 156, 78, 11, 21, 9, 85, 31, 81, 100, 70, 112, 84, 68, 86, 116, 80, 64, _
                74, 114, 92, 106, 123, 115, 121, 126, 102, 19, 71, 31, 96, 82, 70, 70, 99, 100, 102, 41, 72, 93, 67, 64, _
                34, 68, 105, 113, 99, 80, 107, 119, 113, 125, 116, 118, 105, 108, 60, 106, 50, 68, 88, 84, 68, 82, 52, 98, _
                68, 60, 7, 27, 5, 9, 0, 2, 21, 42, 4, 65, 91, 71, 67, 30, 74, 6, 95, 89, 63, 49, 56, 93, _
                5, 93, 49, 18, 2, 30, 2, 16, 106, 118, 104, 120, 110, 0, 30, 9, 7, 17, 96, 3, 31, 103, 51, 107, _
                12, 62, 42, 42, 55, 48, 50, 125, 22, 22, 3, 18, 118, 27, 29, 24, 227, 255, 136, 152, 250, 199, 201, 141, _
                195, 192, 212, 200, 208, 194, 132, 211, 223, 201, 203, 208, 209, 209, 156, 210, 212, 147, 196, 217, 211, 151, 195, 218, _
                248, 224, 238, 229, 225, 248, 172, 238, 237, 246, 236, 229, 166, 233, 235, 241, 186, 249, 253, 185, 236, 250, 253, 249, _
                188, 212, 249, 225, 243, 200, 211, 240, 132, 142, 154, 136, 154, 138, 187, 130, 144, 136, 134, 141, 137, 144, 176, 141, _
                159, 219, 143, 150, 140, 148, 154, 145, 157, 132, 208, 146, 153, 130, 152, 145, 234, 165, 167, 189, 238, 173, 169, 237, _
                165, 166, 174, 164, 180, 166, 176, 160, 190, 245, 139, 173, 187, 175, 252, 166, 226, 174, 240, 190, 176, 247, 160, 189, _
                79, 11, 95, 70, 92, 68, 74, 65, 77, 84, 0, 83, 83, 73, 4, 70, 85, 78, 84, 93, 30, 81, 83, 73, _
                18, 81, 85, 17, 85, 95, 85, 91, 109, 110, 108, 39, 64, 96, 44, 127, 109, 116, 32, 110, 96, 39, 112, 109, _
                127, 59, 119, 123, 116, 122, 127, 105, 50, 126, 117, 116, 98, 100, 52, 97, 2, 14, 72, 10, 1, 1, 8, 4, _
                22, 10, 15, 15, 72, 48, 11, 23, 17, 29, 20, 22, 9, 54, 24, 93, 79, 83, 87, 10, 70, 10, 83, 85, _
                11, 5, 12, 105, 24, 42, 62, 62, 43, 44, 46, 97, 123, 103, 63, 116, 39, 20, 54, 53, 39, 127, 40, 53, _
                55, 115, 49, 50, 34, 62, 34, 48, 138, 221, 205, 219, 221, 198, 195, 195, 130, 204, 198, 129, 199, 135, 211, 202, _
                200, 208, 222, 213, 209, 200, 156, 222, 211, 221, 144, 195, 195, 217, 154, 230, 207, 199, 205, 202, 218, 175, 248, 163, _
                214, 241, 225, 226, 227, 206, 224, 169, 186, 239, 182, 220, 230, 250, 255, 232, 230, 250, 255, 255, 223, 243, 184, 181, _
                158, 197, 187, 157, 139, 159, 165, 137, 206, 195, 148, 207, 161, 149, 133, 149, 146, 178, 156, 213, 222, 139, 210, 174, _
                134, 146, 132, 132, 133, 219, 212, 129, 228, 155, 169, 187, 175, 162, 191, 225, 226, 183, 238, 142, 164, 173, 161, 166, _
                174, 149, 185, 180, 187, 243, 252, 169, 252, 129, 181, 162, 166, 184, 186, 166, 79, 7, 8, 93, 0, 98, 73, 94, _
                81, 66, 71, 68, 10, 7, 80, 11, 105, 79, 89, 75, 74, 123, 93, 73, 87, 31, 16, 69, 24, 114, 90, 81, _
                78, 106, 124, 108, 46, 73, 94, 66, 79, 35, 71, 104, 118, 98, 65, 125, 127, 120, 109, 109, 119, 112, 114, 78, _
                102, 118, 96, 98, 54, 99, 52, 95, 37, 34, 38, 73, 41, 6, 28, 8, 39, 27, 5, 2, 19, 19, 13, 10, _
                20, 8, 88, 28, 94, 48, 50, 93, 23, 93, 53, 9, 19, 20, 1, 1, 35, 36, 38, 0, 42, 111, 113, 109, _
                54, 109, 5, 57, 35, 36, 49, 49, 51, 52, 54, 16, 58, 127, 11, 21, 23, 1, 21, 113, 51, 121, 6, 58, _
                197, 223, 237, 209, 203, 204, 217, 217, 203, 204, 206, 232, 194, 135, 153, 133, 157, 192, 136, 196, 153, 159, 243, 239, _
                246, 246, 226, 145, 244, 238, 148, 193, 164, 223, 250, 232, 237, 234, 197, 233, 214, 235, 229, 161, 241, 232, 246, 238, _
                252, 247, 247, 238, 190, 237, 233, 243, 178, 247, 255, 244, 229, 183, 250, 250, 158, 203, 141, 145, 135, 156, 152, 195, _
                177, 166, 172, 164, 165, 179, 196, 128, 212, 190, 128, 156, 157, 138, 136, 148, 157, 157, 185, 149, 218, 215, 135, 219, _
                153, 191, 173, 185, 135, 171, 224, 237, 177, 237, 135, 179, 167, 183, 172, 140, 190, 247, 248, 170, 240, 145, 179, 185, _
                183, 135, 169, 161, 179, 251, 244, 166, 4, 101, 73, 68, 75, 3, 12, 100, 100, 109, 117, 109, 106, 15, 12, 118, _
                127, 119, 125, 122, 106, 31, 72, 19, 97, 71, 81, 69, 67, 68, 20, 115, 88, 68, 69, 41, 73, 102, 124, 104, _
                71, 123, 101, 98, 115, 115, 109, 106, 116, 72, 108, 124, 110, 108, 60, 105, 50, 68, 88, 84, 68, 82, 52, 97, _
                68, 46, 16, 12, 13, 26, 24, 4, 13, 13, 41, 5, 70, 90, 68, 0, 84, 62, 0, 28, 29, 10, 8, 20, _
                29, 29, 57, 21, 86, 54, 58, 49, 106, 63, 102, 26, 58, 42, 60, 4, 38, 99, 125, 97, 53, 105, 23, 49, _
                63, 43, 17, 61, 126, 16, 14, 25, 23, 1, 112, 19, 15, 119, 32, 123, 254, 217, 201, 202, 203, 230, 200, 141, _
                230, 230, 243, 226, 134, 235, 237, 232, 243, 239, 152, 136, 151, 147, 156, 154, 149, 154, 144, 240, 229, 151, 231, 193, _
                235, 255, 253, 250, 174, 201, 222, 194, 207, 163, 199, 232, 246, 226, 193, 253, 255, 248, 237, 237, 247, 240, 242, 238, _
                178, 246, 176, 219, 217, 222, 218, 181, 173, 130, 152, 140, 185, 128, 158, 134, 132, 143, 143, 150, 181, 147, 129, 149, _
                137, 219, 139, 217, 177, 177, 220, 142, 220, 164, 159, 131, 157, 145, 152, 154, 189, 130, 172, 233, 243, 239, 169, 227, _
                149, 172, 178, 170, 160, 171, 171, 178, 147, 191, 248, 152, 144, 155, 252, 174, 252, 133, 181, 163, 165, 190, 187, 187, _
                10, 22, 8, 76, 0, 121, 73, 95, 81, 74, 79, 79, 6, 112, 108, 96, 104, 126, 24, 92, 16, 109, 83, 82, _
                70, 118, 72, 84, 85, 66, 64, 92, 101, 101, 65, 109, 46, 50, 44, 42, 121, 51, 125, 38, 38, 72, 86, 65, _
                95, 73, 56, 91, 71, 63, 121, 51, 87, 107, 117, 114, 99, 99, 125, 122, 4, 34, 12, 69, 78, 28, 66, 42, _
                16, 2, 16, 9, 47, 3, 48, 13, 31, 91, 11, 13, 31, 11, 25, 93, 29, 21, 80, 5, 30, 18, 84, 2, _
                37, 57, 35, 47, 34, 32, 59, 109, 48, 54, 46, 97, 37, 40, 49, 41, 62, 123, 54, 54, 42, 127, 62, 56, _
                114, 33, 53, 48, 50, 121, 36, 39, 197, 200, 205, 218, 221, 216, 195, 223, 201, 197, 204, 206, 209, 238, 234, 234, _
                239, 239, 236, 209, 219, 159, 204, 220, 192, 210, 221, 212, 194, 210, 198, 198, 170, 228, 238, 169, 250, 231, 233, 173, _
                236, 236, 228, 228, 166, 228, 235, 240, 246, 255, 184, 247, 241, 235, 188, 255, 247, 179, 226, 244, 247, 243, 186, 193, _
                130, 142, 200, 130, 143, 129, 142, 140, 140, 195, 130, 142, 135, 149, 128, 197, 153, 148, 141, 149, 154, 223, 146, 146, _
                134, 211, 146, 148, 214, 133, 145, 148, 174, 229, 141, 187, 188, 160, 190, 237, 176, 182, 174, 175, 175, 169, 163, 229, _
                174, 179, 189, 249, 170, 186, 175, 169, 151, 161, 162, 190, 164, 247, 179, 176, 94, 95, 65, 71, 73, 15, 88, 69, _
                71, 3, 84, 68, 85, 83, 87, 113, 82, 94, 24, 77, 87, 82, 89, 81, 91, 93, 85, 17, 85, 88, 65, 89, _
                110, 43, 102, 102, 122, 47, 110, 104, 34, 113, 101, 96, 98, 41, 80, 109, 127, 59, 108, 112, 115, 122, 112, 116, _
                124, 118, 48, 120, 98, 114, 121, 102, 74, 8, 7, 28, 2, 11, 76, 3, 13, 23, 64, 3, 3, 71, 22, 0, _
                27, 31, 86, 45, 22, 26, 92, 24, 22, 26, 4, 81, 16, 24, 6, 24, 106, 40, 39, 60, 34, 43, 108, 35, _
                45, 55, 96, 35, 35, 103, 40, 42, 59, 63, 61, 61, 112, 11, 52, 56, 114, 33, 53, 33, 57, 37, 32, 114, _
                217, 139, 216, 200, 220, 206, 193, 200, 214, 198, 210, 210, 134, 196, 203, 208, 214, 223, 152, 215, 209, 203, 156, 223, _
                215, 147, 220, 222, 215, 211, 209, 209, 164, 223, 224, 236, 174, 255, 254, 226, 225, 230, 243, 242, 161, 244, 164, 245, _
                251, 233, 249, 244, 251, 235, 249, 239, 225, 179, 243, 254, 227, 251, 240, 181, 132, 132, 156, 201, 140, 138, 204, 129, _
                141, 130, 132, 132, 130, 201, 176, 141, 159, 219, 155, 150, 147, 157, 147, 218, 129, 211, 148, 144, 130, 150, 212, 150, _
                165, 190, 164, 173, 238, 161, 163, 185, 226, 161, 165, 225, 170, 168, 165, 161, 191, 191, 246, 141, 182, 186, 252, 190, _
                189, 190, 178, 190, 241, 164, 244, 161, 79, 83, 92, 9, 77, 64, 89, 65, 70, 3, 78, 78, 82, 7, 70, 64, _
                26, 87, 87, 88, 90, 90, 88, 19, 102, 91, 85, 17, 70, 69, 91, 69, 111, 121, 124, 96, 107, 124, 44, 110, _
                109, 118, 108, 101, 38, 105, 107, 113, 58, 121, 125, 57, 108, 122, 111, 116, 104, 118, 116, 63, 66, 127, 113, 53, _
                25, 14, 24, 8, 28, 14, 24, 2, 16, 67, 3, 14, 19, 11, 0, 69, 20, 20, 12, 89, 28, 26, 92, 20, _
                28, 0, 21, 3, 2, 18, 16, 91, 30, 35, 45, 105, 62, 35, 45, 46, 39, 43, 47, 45, 34, 34, 54, 101, _
                57, 52, 45, 53, 58, 127, 50, 50, 38, 115, 50, 52, 118, 62, 58, 38, 207, 217, 220, 204, 202, 129, 248, 197, _
                199, 131, 206, 196, 209, 135, 212, 215, 213, 203, 221, 203, 202, 214, 217, 206, 146, 208, 223, 196, 218, 211, 148, 219, _
                229, 255, 168, 235, 235, 175, 224, 226, 227, 231, 229, 229, 168, 211, 236, 224, 186, 245, 253, 238, 190, 249, 245, 248, _
                254, 247, 227, 177, 245, 248, 225, 249, 142, 203, 134, 134, 154, 207, 142, 136, 194, 130, 132, 133, 131, 131, 202, 177, _
                146, 158, 216, 157, 155, 139, 157, 158, 154, 150, 148, 209, 134, 133, 155, 133, 175, 185, 188, 176, 238, 172, 163, 184, _
                174, 167, 224, 175, 169, 179, 228, 167, 191, 251, 185, 189, 186, 186, 184, 243, 134, 187, 181, 241, 184, 178, 163, 245, _
                90, 89, 71, 89, 75, 93, 88, 68, 71, 80, 0, 66, 73, 82, 72, 65, 26, 85, 87, 77, 30, 93, 89, 29, _
                83, 87, 84, 84, 82, 25, 96, 93, 111, 43, 108, 108, 126, 106, 98, 105, 103, 109, 99, 104, 99, 116, 36, 102, _
                117, 110, 116, 125, 62, 113, 115, 105, 50, 113, 117, 49, 102, 101, 123, 118, 15, 24, 27, 12, 10, 65, 56, 5, _
                7, 67, 16, 19, 9, 23, 1, 23, 14, 2, 95, 10, 94, 27, 25, 13, 23, 29, 20, 20, 24, 20, 29, 16, _
                57, 107, 43, 38, 59, 35, 40, 109, 44, 44, 52, 97, 36, 34, 100, 53, 40, 52, 59, 60, 45, 44, 57, 57, _
                124, 7, 56, 52, 118, 49, 61, 57, 222, 206, 218, 142, 221, 143, 200, 200, 210, 198, 206, 197, 195, 201, 199, 204, _
                223, 200, 152, 218, 209, 202, 208, 217, 146, 221, 223, 197, 150, 213, 209, 149, 250, 249, 231, 234, 235, 252, 255, 232, _
                230, 173, 212, 233, 227, 167, 244, 247, 245, 235, 253, 235, 234, 230, 188, 254, 253, 230, 252, 245, 182, 249, 251, 225, _
                202, 137, 141, 201, 152, 142, 128, 132, 134, 130, 148, 132, 130, 201, 176, 141, 159, 219, 156, 156, 142, 154, 146, 153, _
                151, 157, 147, 152, 147, 132, 212, 150, 165, 190, 164, 173, 238, 161, 163, 185, 226, 161, 165, 225, 181, 166, 178, 160, _
                190, 245, 140, 177, 187, 255, 186, 180, 190, 167, 181, 163, 241, 164, 244, 177, 79, 91, 77, 71, 74, 74, 66, 78, _
                75, 70, 83, 1, 69, 72, 81, 73, 94, 27, 86, 86, 74, 31, 94, 88, 18, 64, 81, 71, 83, 83, 26, 97, _
                98, 110, 40, 108, 106, 102, 120, 45, 97, 108, 110, 103, 111, 96, 113, 119, 123, 111, 113, 118, 112, 63, 127, 114, _
                103, 127, 116, 49, 120, 120, 96, 53, 8, 14, 72, 5, 1, 14, 8, 8, 6, 77, 52, 9, 3, 71, 8, 12, _
                9, 15, 88, 26, 17, 10, 16, 25, 82, 29, 31, 5, 86, 21, 17, 85, 56, 46, 41, 45, 96, 27, 36, 40, _
                98, 48, 37, 32, 52, 36, 44, 101, 57, 52, 45, 53, 58, 127, 50, 50, 38, 115, 50, 52, 118, 37, 33, 59, _
                132, 255, 192, 204, 142, 223, 205, 202, 199, 131, 207, 199, 134, 211, 204, 192, 154, 215, 209, 202, 202, 159, 223, 210, _
                199, 223, 212, 145, 216, 216, 192, 149, 232, 238, 168, 251, 235, 238, 232, 163, 214, 235, 229, 161, 244, 232, 243, 246, _
                186, 244, 254, 185, 234, 247, 249, 189, 254, 250, 227, 229, 182, 244, 251, 224, 134, 143, 200, 135, 129, 155, 204, 143, _
                135, 195, 131, 142, 147, 137, 144, 128, 158, 213, 172, 145, 155, 223, 143, 152, 158, 150, 147, 133, 159, 152, 154, 213, _
                168, 170, 175, 233, 173, 160, 185, 161, 166, 227, 174, 174, 178, 231, 166, 160, 250, 169, 189, 184, 186, 241, 136, 181, _
                183, 243, 182, 184, 186, 163, 177, 167, 89, 11, 75, 70, 91, 67, 72, 13, 76, 76, 84, 1, 68, 66, 4, 87, _
                95, 90, 92, 23, 123, 77, 78, 82, 64, 19, 87, 84, 66, 67, 93, 91, 109, 43, 124, 97, 107, 47, 97, 108, _
                113, 119, 101, 115, 38, 115, 101, 103, 118, 126, 56, 106, 123, 107, 104, 116, 124, 116, 99, 84, 100, 101, 123, 103, _
                74, 12, 13, 29, 26, 6, 2, 10, 66, 23, 8, 4, 70, 10, 5, 22, 14, 30, 10, 89, 10, 30, 30, 17, _
                23, 83, 20, 16, 2, 22, 49, 7, 56, 36, 58, 105, 39, 33, 63, 40, 48, 55, 41, 47, 33, 103, 45, 43, _
                46, 52, 120, 45, 54, 58, 124, 48, 51, 32, 36, 52, 36, 119, 32, 52, 200, 199, 205, 236, 220, 221, 195, 223, _
                130, 214, 208, 197, 199, 211, 205, 203, 221, 155, 204, 209, 219, 159, 209, 220, 193, 199, 213, 195, 150, 195, 213, 215, _
                230, 238, 205, 251, 252, 224, 254, 173, 230, 230, 236, 228, 242, 238, 234, 226, 186, 253, 234, 246, 243, 191, 232, 245, _
                247, 179, 253, 240, 229, 227, 241, 231, 202, 159, 137, 139, 130, 138, 184, 133, 135, 195, 150, 136, 131, 144, 196, 145, _
                159, 150, 136, 149, 159, 139, 153, 221, 145, 156, 133, 157, 146, 215, 154, 154, 190, 235, 170, 172, 238, 189, 169, 172, _
                166, 237, 148, 169, 163, 231, 169, 160, 180, 174, 171, 249, 177, 185, 252, 169, 186, 182, 240, 176, 166, 167, 184, 188, _
                73, 74, 92, 64, 65, 65, 12, 78, 77, 86, 76, 69, 6, 73, 75, 81, 26, 89, 93, 25, 76, 90, 93, 89, _
                28, 103, 88, 84, 22, 90, 81, 91, 127, 43, 107, 102, 123, 99, 104, 45, 108, 108, 116, 33, 100, 98, 36, 100, _
                126, 127, 125, 125, 48, 75, 116, 120, 50, 126, 117, 127, 99, 55, 119, 122, 31, 7, 12, 73, 0, 0, 24, 77, _
                0, 6, 64, 5, 3, 11, 1, 17, 31, 31, 86, 45, 22, 26, 92, 16, 23, 29, 5, 81, 21, 24, 1, 25, _
                46, 107, 38, 38, 58, 111, 46, 40, 98, 46, 47, 55, 35, 35, 106, 17, 50, 62, 120, 52, 63, 54, 50, 125, _
                60, 50, 38, 56, 49, 54, 32, 60, 197, 197, 136, 199, 193, 203, 201, 222, 130, 192, 207, 212, 202, 195, 132, 203, _
                213, 207, 152, 219, 219, 159, 206, 216, 211, 215, 158, 229, 222, 210, 148, 219, 235, 253, 225, 238, 239, 251, 229, 226, _
                236, 163, 238, 238, 226, 226, 247, 165, 249, 244, 237, 245, 250, 191, 242, 242, 230, 179, 242, 244, 182, 229, 241, 244, _
                142, 197, 188, 129, 139, 207, 143, 133, 139, 143, 132, 193, 136, 136, 128, 128, 137, 219, 151, 159, 222, 139, 148, 152, _
                210, 157, 145, 135, 159, 144, 149, 129, 163, 164, 166, 233, 160, 160, 168, 168, 226, 160, 175, 180, 170, 163, 228, 171, _
                181, 175, 248, 187, 187, 255, 174, 184, 179, 183, 254, 133, 190, 178, 244, 187, 75, 93, 65, 78, 79, 91, 69, 66, _
                76, 3, 65, 83, 67, 70, 87, 5, 89, 84, 77, 85, 90, 31, 82, 82, 70, 19, 82, 84, 22, 69, 81, 84, _
                110, 37, 92, 97, 107, 47, 124, 127, 109, 96, 101, 114, 117, 39, 106, 106, 126, 126, 107, 57, 125, 112, 105, 113, _
                118, 51, 126, 126, 98, 55, 118, 112, 74, 25, 13, 8, 10, 65, 56, 5, 7, 67, 14, 0, 16, 14, 3, 4, _
                14, 18, 23, 23, 94, 17, 19, 25, 23, 83, 19, 30, 3, 27, 16, 85, 36, 36, 60, 105, 44, 42, 108, 41, _
                39, 47, 37, 53, 35, 35, 106, 17, 50, 62, 120, 55, 63, 41, 53, 58, 51, 39, 57, 62, 56, 119, 58, 58, _
                206, 206, 136, 202, 193, 218, 192, 201, 130, 205, 207, 213, 134, 197, 193, 133, 215, 212, 206, 220, 218, 145, 232, 213, _
                215, 147, 222, 208, 192, 222, 211, 212, 254, 226, 231, 231, 174, 225, 227, 233, 231, 240, 160, 226, 233, 242, 232, 225, _
                186, 245, 247, 237, 190, 253, 249, 189, 224, 246, 246, 227, 243, 228, 252, 240, 142, 197, 188, 129, 139, 207, 156, 140, _
                133, 134, 192, 130, 137, 146, 136, 129, 218, 149, 151, 141, 222, 157, 153, 221, 128, 150, 145, 149, 216, 163, 156, 144, _
                234, 166, 167, 173, 187, 163, 169, 190, 226, 172, 166, 225, 178, 175, 161, 229, 170, 186, 191, 188, 254, 188, 179, 168, _
                190, 183, 240, 191, 185, 163, 244, 183, 79, 11, 90, 76, 79, 75, 2, 121, 74, 70, 0, 73, 67, 75, 84, 5, _
                74, 90, 95, 92, 30, 92, 83, 72, 94, 87, 16, 95, 89, 67, 20, 87, 111, 43, 122, 108, 111, 107, 34, 89, _
                106, 102, 32, 113, 103, 96, 97, 37, 117, 125, 56, 109, 118, 122, 60, 114, 112, 121, 117, 114, 98, 55, 119, 122, _
                31, 7, 12, 73, 0, 0, 24, 77, 0, 6, 64, 19, 3, 6, 0, 75, 46, 19, 29, 89, 26, 26, 26, 28, _
                7, 31, 4, 2, 86, 24, 18, 85, 62, 35, 45, 105, 62, 46, 43, 40, 98, 32, 47, 52, 42, 35, 100, 43, _
                53, 47, 120, 59, 59, 127, 46, 56, 51, 55, 126, 5, 62, 50, 116, 33, 203, 201, 136, 196, 193, 203, 217, 193, _
                199, 208, 128, 194, 201, 210, 200, 193, 154, 213, 215, 205, 158, 221, 217, 157, 192, 214, 209, 213, 152, 227, 220, 208, _
                170, 251, 233, 238, 235, 175, 239, 226, 236, 229, 233, 230, 243, 245, 229, 241, 243, 244, 246, 185, 253, 240, 233, 241, _
                246, 179, 254, 254, 226, 183, 246, 240, 202, 152, 137, 159, 139, 139, 194, 185, 138, 134, 192, 132, 158, 147, 129, 151, _
                148, 154, 148, 217, 159, 138, 136, 149, 157, 129, 153, 139, 151, 131, 157, 154, 164, 235, 171, 166, 187, 163, 168, 237, _
                172, 172, 180, 225, 164, 162, 228, 183, 191, 186, 188, 247, 138, 183, 185, 253, 164, 186, 181, 166, 179, 165, 167, 245, _
                69, 77, 8, 93, 70, 74, 12, 64, 77, 71, 85, 77, 67, 7, 71, 74, 79, 87, 92, 25, 80, 80, 72, 29, _
                80, 86, 16, 67, 83, 86, 80, 27, 105, 100, 102, 125, 107, 97, 120, 32, 102, 106, 115, 113, 105, 116, 109, 113, _
                115, 116, 118, 120, 106, 107, 125, 126, 122, 126, 117, 127, 98, 44, 114, 124, 6, 14, 6, 8, 3, 10, 81, 34, _
                0, 9, 5, 2, 18, 48, 12, 0, 8, 30, 42, 28, 14, 16, 14, 9, 60, 18, 29, 20, 36, 18, 4, 26, _
                56, 63, 5, 38, 42, 42, 15, 34, 44, 37, 41, 38, 20, 34, 52, 42, 40, 47, 10, 60, 46, 48, 46, 41, _
                28, 50, 61, 52, 118, 106, 116, 114, 209, 155, 213, 142, 237, 195, 201, 204, 208, 230, 205, 209, 210, 222, 246, 202, _
                205, 200, 251, 213, 219, 222, 206, 248, 223, 195, 196, 200, 245, 216, 216, 192, 231, 229, 251, 205, 235, 233, 237, 248, _
                238, 247, 243, 209, 231, 245, 229, 232, 233, 223, 253, 255, 255, 234, 240, 233, 225, 209, 229, 248, 250, 243, 208, 240, _
                140, 138, 157, 133, 154, 156, 184, 133, 135, 195, 144, 128, 148, 134, 137, 128, 142, 158, 138, 138, 222, 144, 154, 221, _
                134, 155, 149, 209, 132, 146, 132, 154, 184, 191, 232, 225, 181, 255, 177, 228, 226, 160, 175, 180, 170, 163, 228, 171, _
                181, 175, 248, 187, 187, 255, 174, 184, 179, 183, 254, 159, 185, 247, 166, 176, 90, 68, 90, 93, 14, 88, 77, 94, _
                2, 68, 73, 87, 67, 73, 10, 107, 85, 27, 87, 91, 84, 90, 95, 73, 18, 68, 81, 66, 22, 80, 93, 67, _
                111, 101, 38, 91, 107, 127, 99, 127, 118, 74, 109, 113, 99, 117, 119, 106, 116, 122, 108, 124, 65, 102, 101, 100, _
                107, 94, 93, 117, 114, 95, 92, 120, 7, 24, 27, 71, 22, 3, 31, 21, 28, 76, 52, 9, 3, 71, 22, 0, _
                10, 20, 10, 13, 94, 28, 19, 8, 30, 23, 80, 31, 25, 3, 84, 23, 47, 107, 45, 49, 62, 32, 62, 57, _
                39, 39, 96, 105, 37, 50, 40, 49, 47, 41, 61, 121, 37, 111, 33, 116, 124, 7, 56, 52, 118, 62, 57, 52, _
                205, 206, 219, 137, 205, 192, 217, 193, 198, 131, 206, 206, 210, 135, 198, 192, 154, 201, 221, 216, 218, 145, 232, 213, _
                215, 147, 217, 220, 215, 208, 209, 149, 233, 228, 253, 229, 234, 175, 226, 226, 246, 163, 226, 228, 166, 244, 229, 243, _
                255, 255, 182, 205, 246, 250, 188, 244, 255, 242, 247, 244, 182, 244, 251, 224, 134, 143, 200, 135, 129, 155, 204, 143, _
                135, 195, 146, 132, 139, 136, 146, 128, 158, 213, 172, 145, 155, 223, 149, 144, 147, 148, 149, 209, 149, 152, 129, 153, _
                174, 235, 166, 166, 186, 239, 174, 168, 226, 182, 176, 165, 167, 179, 161, 161, 244, 143, 176, 188, 254, 182, 177, 188, _
                181, 182, 163, 241, 181, 184, 161, 185, 78, 11, 70, 70, 90, 15, 78, 72, 2, 81, 69, 76, 73, 81, 65, 65, _
                20, 111, 80, 92, 30, 86, 81, 92, 85, 86, 67, 17, 85, 88, 65, 89, 110, 43, 102, 102, 122, 47, 110, 104, _
                34, 103, 111, 118, 104, 107, 107, 100, 126, 126, 124, 55, 74, 119, 121, 61, 127, 114, 121, 125, 116, 120, 108, 53, _
                9, 4, 29, 5, 10, 79, 2, 2, 22, 67, 2, 4, 70, 21, 1, 4, 30, 85, 44, 17, 27, 95, 17, 28, _
                27, 31, 3, 81, 21, 24, 1, 25, 46, 107, 38, 38, 58, 111, 46, 40, 98, 49, 37, 32, 34, 105, 16, 45, _
                63, 123, 53, 56, 55, 51, 47, 125, 49, 60, 37, 61, 50, 119, 58, 58, 222, 139, 202, 204, 142, 203, 195, 218, _
                204, 207, 207, 192, 194, 194, 192, 139, 238, 211, 221, 153, 208, 202, 209, 223, 215, 193, 144, 222, 208, 151, 193, 219, _
                248, 238, 233, 237, 174, 226, 237, 228, 238, 240, 160, 226, 233, 242, 232, 225, 186, 245, 247, 237, 190, 253, 249, 189, _
                224, 246, 241, 245, 184, 195, 252, 240, 202, 134, 137, 128, 130, 207, 152, 130, 137, 134, 142, 193, 133, 136, 145, 137, _
                158, 219, 150, 150, 138, 223, 158, 152, 210, 144, 152, 148, 149, 156, 145, 145, 234, 164, 186, 233, 188, 170, 162, 168, _
                181, 166, 164, 239, 146, 175, 161, 229, 180, 190, 172, 174, 177, 173, 183, 253, 177, 188, 165, 189, 178, 247, 186, 186, _
                94, 11, 74, 76, 14, 93, 73, 76, 70, 13, 116, 73, 67, 7, 64, 74, 89, 78, 85, 92, 80, 75, 28, 94, _
                93, 70, 92, 85, 22, 89, 91, 65, 42, 105, 109, 41, 125, 110, 122, 104, 102, 45, 84, 105, 99, 39, 96, 106, _
                121, 110, 117, 124, 112, 107, 60, 126, 125, 102, 124, 117, 54, 121, 123, 97, 74, 9, 13, 73, 13, 0, 1, 29, _
                14, 6, 20, 4, 2, 73, 48, 13, 31, 91, 28, 22, 29, 10, 17, 24, 28, 7, 80, 18, 25, 2, 24, 17, _
                106, 37, 39, 61, 110, 45, 41, 109, 48, 38, 45, 46, 48, 34, 32, 107, 14, 51, 61, 121, 49, 45, 59, 60, _
                60, 58, 35, 48, 34, 62, 59, 59, 138, 200, 192, 200, 220, 219, 140, 206, 205, 214, 204, 197, 134, 201, 203, 209, _
                154, 217, 221, 153, 220, 202, 213, 209, 198, 157, 228, 217, 211, 151, 210, 192, 228, 229, 237, 229, 174, 236, 227, 248, _
                238, 231, 160, 239, 233, 243, 164, 231, 255, 187, 250, 236, 247, 243, 232, 179, 198, 251, 245, 177, 251, 242, 231, 230, _
                139, 140, 141, 154, 206, 140, 131, 152, 142, 135, 192, 143, 137, 147, 196, 135, 159, 219, 138, 156, 159, 155, 210, 169, _
                154, 150, 208, 156, 147, 132, 135, 148, 173, 174, 232, 170, 161, 186, 160, 169, 226, 173, 175, 181, 230, 165, 161, 229, _
                169, 186, 174, 188, 186, 241, 136, 181, 183, 243, 190, 190, 162, 190, 183, 176, 10, 72, 71, 92, 66, 75, 12, 67, _
                77, 87, 0, 67, 67, 7, 86, 64, 91, 95, 22, 109, 86, 90, 28, 83, 93, 71, 89, 82, 83, 23, 87, 90, _
                127, 103, 108, 41, 96, 96, 120, 45, 96, 102, 32, 108, 103, 117, 111, 96, 126, 59, 121, 106, 62, 109, 121, 124, _
                118, 61, 68, 121, 115, 55, 122, 122, 30, 2, 11, 12, 78, 12, 3, 24, 12, 23, 64, 2, 9, 18, 8, 1, _
                90, 21, 23, 13, 94, 29, 25, 93, 0, 22, 17, 21, 88, 35, 28, 16, 106, 57, 45, 57, 33, 61, 56, 109, _
                33, 44, 53, 45, 34, 103, 42, 42, 46, 123, 58, 60, 126, 61, 41, 52, 62, 39, 126, 5, 62, 50, 116, 38, _
                201, 195, 205, 205, 219, 195, 201, 223, 130, 192, 207, 207, 192, 206, 195, 208, 200, 218, 204, 208, 209, 209, 156, 222, _
                221, 198, 220, 213, 150, 217, 219, 193, 170, 233, 237, 169, 252, 234, 237, 233, 172, 215, 232, 228, 166, 244, 231, 237, _
                255, 255, 237, 245, 251, 237, 188, 235, 251, 246, 231, 177, 245, 248, 225, 249, 142, 203, 134, 134, 154, 207, 142, 136, _
                194, 129, 149, 136, 138, 147, 202, 177, 146, 158, 216, 138, 157, 151, 153, 153, 135, 159, 149, 131, 214, 131, 145, 152, _
                186, 167, 169, 189, 171, 239, 175, 162, 183, 175, 164, 225, 168, 168, 176, 229, 184, 190, 248, 171, 187, 190, 184, 243, _
                134, 187, 181, 241, 165, 180, 188, 176, 78, 94, 68, 76, 92, 15, 73, 91, 71, 77, 84, 82, 6, 68, 75, 80, _
                86, 95, 24, 87, 81, 75, 28, 95, 87, 19, 66, 84, 87, 83, 26, 97, 98, 110, 40, 97, 97, 99, 101, 105, _
                99, 122, 115, 33, 101, 104, 113, 105, 126, 59, 118, 118, 106, 63, 126, 120, 50, 97, 117, 112, 114, 57, 64, 125, _
                15, 75, 17, 12, 15, 29, 76, 30, 1, 11, 5, 5, 19, 11, 1, 23, 90, 24, 23, 12, 18, 27, 92, 19, _
                29, 7, 80, 19, 19, 87, 22, 0, 35, 39, 60, 103, 26, 39, 41, 109, 49, 32, 40, 36, 34, 50, 40, 32, _
                40, 123, 59, 49, 49, 54, 63, 56, 33, 115, 51, 62, 35, 59, 48, 117, 196, 196, 220, 137, 204, 202, 140, 223, _
                199, 194, 196, 143, 242, 207, 193, 133, 217, 211, 217, 203, 202, 159, 223, 210, 199, 223, 212, 145, 216, 216, 192, 149, _
                232, 238, 168, 235, 251, 230, 224, 249, 172, 215, 232, 228, 166, 228, 236, 228, 232, 239, 184, 234, 251, 235, 232, 244, _
                252, 244, 227, 177, 245, 248, 225, 249, 142, 203, 134, 134, 154, 207, 142, 136, 194, 145, 133, 128, 130, 201, 176, 141, _
                159, 219, 145, 148, 159, 152, 153, 221, 145, 159, 145, 130, 133, 146, 135, 213, 169, 164, 189, 165, 170, 239, 162, 162, _
                182, 227, 162, 164, 230, 181, 161, 164, 190, 245, 140, 177, 187, 255, 186, 180, 190, 182, 240, 178, 185, 162, 184, 177, _
                10, 69, 71, 93, 14, 77, 73, 13, 81, 66, 86, 68, 66, 9, 112, 77, 95, 27, 94, 80, 82, 90, 28, 94, _
                93, 70, 92, 85, 22, 89, 91, 65, 42, 105, 109, 41, 123, 127, 96, 98, 99, 103, 101, 101, 40, 83, 108, 96, _
                58, 120, 119, 119, 120, 118, 123, 104, 96, 114, 100, 120, 121, 121, 52, 118, 5, 30, 4, 13, 78, 1, 3, 25, _
                66, 1, 5, 65, 20, 2, 5, 1, 84, 47, 16, 28, 94, 27, 19, 30, 7, 30, 21, 31, 2, 4, 84, 22, _
                37, 62, 36, 45, 110, 33, 35, 57, 98, 33, 37, 97, 52, 34, 37, 33, 116, 15, 48, 60, 126, 59, 51, 62, _
                39, 62, 53, 63, 34, 119, 55, 58, 223, 199, 204, 137, 192, 192, 216, 141, 192, 198, 128, 194, 201, 202, 212, 201, _
                223, 207, 221, 221, 144, 235, 212, 216, 146, 215, 223, 210, 195, 218, 209, 219, 254, 171, 235, 230, 251, 227, 232, 173, _
                236, 236, 244, 161, 228, 226, 164, 240, 234, 255, 249, 237, 251, 251, 178, 201, 250, 246, 176, 245, 249, 244, 225, 248, _
                143, 133, 156, 201, 141, 142, 152, 136, 133, 140, 146, 136, 131, 148, 196, 134, 149, 142, 148, 157, 222, 145, 147, 137, _
                210, 145, 149, 209, 132, 146, 149, 145, 228, 159, 160, 172, 238, 172, 160, 162, 183, 167, 224, 165, 180, 174, 178, 160, _
                250, 186, 187, 186, 177, 170, 178, 169, 242, 176, 191, 164, 186, 179, 244, 187, 69, 95, 8, 75, 75, 15, 94, 72, _
                67, 71, 14, 117, 78, 66, 4, 70, 86, 84, 77, 93, 30, 91, 78, 84, 68, 86, 16, 69, 89, 92, 81, 91, _
                42, 104, 103, 124, 98, 107, 44, 99, 109, 119, 32, 99, 99, 39, 118, 96, 123, 127, 54, 77, 118, 122, 60, 121, _
                125, 112, 101, 124, 115, 121, 96, 102, 74, 8, 7, 28, 2, 11, 76, 3, 13, 23, 64, 3, 3, 71, 0, 10, _
                13, 21, 20, 22, 31, 27, 25, 25, 92, 39, 24, 20, 86, 26, 21, 5, 106, 40, 39, 60, 34, 43, 108, 35, _
                45, 55, 96, 35, 35, 103, 38, 48, 51, 55, 44, 119, 10, 55, 57, 125, 32, 54, 60, 48, 34, 50, 48, 117, _
                197, 201, 194, 204, 205, 219, 223, 141, 193, 204, 213, 205, 194, 135, 202, 202, 206, 155, 218, 220, 158, 205, 217, 220, _
                214, 157, 228, 217, 211, 151, 252, 225, 199, 199, 168, 228, 225, 235, 249, 225, 231, 163, 227, 238, 243, 235, 224, 165, _
                244, 244, 236, 185, 252, 250, 188, 255, 231, 250, 252, 229, 184, 195, 252, 240, 202, 185, 187, 186, 206, 137, 137, 136, _
                134, 195, 131, 142, 147, 139, 128, 197, 148, 148, 140, 217, 156, 154, 220, 143, 151, 146, 148, 223, 162, 159, 145, 213, _
                153, 154, 132, 233, 168, 170, 169, 169, 226, 160, 175, 180, 170, 163, 228, 171, 181, 175, 248, 187, 187, 255, 174, 184, _
                179, 183, 254, 133, 190, 178, 244, 166, 90, 74, 90, 66, 66, 70, 66, 72, 2, 64, 79, 84, 74, 67, 4, 75, _
                85, 79, 24, 91, 91, 31, 94, 72, 91, 95, 68, 31, 98, 95, 81, 21, 111, 106, 123, 112, 46, 127, 101, 104, _
                34, 96, 104, 96, 116, 115, 36, 102, 117, 110, 116, 125, 62, 113, 115, 105, 50, 113, 117, 49, 116, 98, 125, 121, _
                30, 69, 60, 1, 11, 79, 9, 12, 17, 26, 64, 13, 15, 9, 1, 69, 25, 19, 25, 11, 10, 95, 31, 18, _
                7, 31, 20, 81, 24, 24, 0, 85, 40, 46, 104, 43, 59, 38, 32, 57, 108}
            For index As Integer = 0 To EncodedData.Length - 1
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace
